Imports System.IO
Imports AppClassHelper
Imports Newtonsoft.Json

''' <summary>
''' The Meadow client (MeadowAPIHelper.MeadowAPI) against the Meadow API stand-in, driven
''' through MeadowData as SalesReceipts and Bills call it, and through the settings form's
''' Test Meadow Connection button. Times are local times shifted by adjustLocalTime -2 hours.
''' </summary>
Public Class MeadowTests
    Implements IDisposable

    Private Const ClientKey As String = "test-key-1001"
    ''' <summary>
    ''' Started in the constructor over the freshly written JSON file and stopped in Dispose. xUnit
    ''' builds a new instance for each Fact, so every test gets its own server and data.
    ''' </summary>
    Private ReadOnly server As MeadowServer.Server

    Public Sub New()
        Dim dataFile = Path.Combine(TestSupport.SetModuleState(), "meadow.json")
        File.WriteAllText(dataFile, JsonConvert.SerializeObject(TestData()))
        server = TestSupport.StartMeadowServer(dataFile)
        ' The shift is shared state. With -2, a local 01:00 on Dec 1 counts as Nov 30, which
        ' decides the day of orders 3 and 4 and of PO 7001. Dispose puts it back to 0 so other
        ' test classes see no shift.
        AppMethodHelper.adjustLocalTime = -2
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Stop()
        AppMethodHelper.adjustLocalTime = 0
    End Sub

    <Fact>
    Public Sub UnpaidUnfulfilledAndShiftedOrdersFollowTheirRules()
        ' Worked figures for the assertions below. The day-1 Debit 44.01 is order 2's payment
        ' amount, not its 44.51 finalAmount with the 0.50 fee. On day 2, Cash -47.64 and Debit
        ' -1.00 are the refundTotal of returns 9 and 10. Missing Payment 33.01 is order 3's
        ' customerGrandTotal. Excise -1.95 is return 9's -6.00 plus order 3's 4.05.
        Dim md = RunSales(MappedEntity())

        ' Order 4 (01:00 on Dec 1) falls on Nov 30 with the 2-hour shift and order 5 is not fulfilled:
        ' neither counts. Order 3 (01:30 on Dec 3) falls on Dec 2 and, having no payment, is paid by a
        ' "Missing Payment" of its total. Return 9's refund and taxes count once for its two lines,
        ' and return 10 is of order 6, whose total price is 0.
        Assert.Equal({"12-01 Cash 79.46, Debit 44.01", "12-02 Cash -47.64, Debit -1.00, Missing Payment 33.01 Excise -1.95"},
                     md.PaymentSummaryList.OrderBy(Function(p) p.TxnDate).
                        Select(Function(p) $"{p.TxnDate:MM-dd} " & String.Join(", ", p.PaymentList.Select(Function(x) $"{x.MeadowValue} {x.Amount:0.00}")) &
                                           If(p.TxnDate.Value.Day = 2, $" Excise {p.TaxList(0).Amount:0.00}", "")))
        ' Return 9 takes back one of the two Flower of order 1, so half its package line cost,
        ' which order 3's Flower (9.20) offsets, and one Edibles at 6.25.
        Assert.Equal({"Flower 0.00", "Edibles -6.25", "Vapes 0.00"},
                     md.SalesSummaryList.Where(Function(s) s.TxnDate.Value.Day = 2).Select(Function(s) $"{s.ProductType} {s.TxnLineCOGS:0.00}"))
    End Sub

    <Fact>
    Public Sub PurchaseOrdersForTheDayCarryLocationAndDelivery()
        Dim entity = MappedEntity()
        Dim md As New MeadowData
        ' The data call below runs against the shared AppMethodHelper.MeadowAPI, so it is set
        ' first with the entity's key, as RunSales does.
        AppMethodHelper.MeadowAPI = New MeadowAPIHelper.MeadowAPI(entity.MeadowAPIClientKey, False)
        md.PurchaseOrderData(entity, New Date(2026, 12, 2), New Date(2026, 12, 2))

        ' PO 7001 is due 01:00 on Dec 3, which the 2-hour shift puts on Dec 2; PO 7002 is due on Dec 3.
        ' Its last line's product has no category.
        Dim po = Assert.Single(md.POList)
        ' Amounts arrive in cents, so PO 7001's caExciseTotal 4050 and shippingHandlingFee 2500
        ' give 40.50 and 25.00. Its two Flower lines (60 and 40 units at 800) come back as one
        ' detail of 100 units and 800.00. Pre-Rolls is 50 × 3.50 = 175.00. The line with only a
        ' product id gives an empty product type, hence the leading space.
        Assert.Equal({"7001 MDW-1001 12-02 Green Valley Farms excise 40.50 ship 25.00 GVF-1182",
                      "Flower 800.00 units 100 unit price 8.00", "Pre-Rolls 175.00 units 50 unit price 3.50", " 10.00 units 1 unit price 10.00"},
                     {$"{po.POId} {po.Alembic} {po.EstDeliveryDate:MM-dd} {po.Vendor} excise {po.ExciseTaxAmount:0.00} ship {po.ShipHandleAmount:0.00} {po.ExternalInvoice}"}.
                        Concat(po.PODetail.Select(Function(d) $"{d.ProductType} {d.SubtotalAmount:0.00} units {d.Units} unit price {d.UnitPrice:0.00}")))
    End Sub

    <Fact>
    Public Sub WrongClientKeyIsShownAndTheRunGoesOnEmpty()
        Dim entity = MappedEntity()
        ' Only the entity's key changes; the server keeps ClientKey as its clientKey, so each call
        ' is refused with 401.
        entity.MeadowAPIClientKey = "wrong-key"
        Dim md As MeadowData = Nothing

        ' CloseMessageBoxes returns the text of each box the action brings up: three boxes for the
        ' three data calls. The lists stay empty instead of the run ending in an exception.
        Dim shown = TestSupport.CloseMessageBoxes(
            Sub()
                md = RunSales(entity)
                md.PurchaseOrderData(entity, New Date(2026, 12, 2), New Date(2026, 12, 2))
            End Sub)

        Assert.Equal(3, shown.Count)
        Assert.All(shown, Sub(text) Assert.Contains("refused the client key (401 Unauthorized)", text))
        Assert.Empty(md.SalesSummaryList)
        Assert.Empty(md.PaymentSummaryList)
        Assert.Empty(md.POList)
    End Sub

    <Fact>
    Public Sub TestMeadowConnectionNeedsTheKeyAndAKnownMeadowIDAndMayUseTheSandbox()
        Dim form As New AppSettingsTree With {.currentEntity = New MeadowEntity}
        ' Fills the key and Meadow ID boxes, calls the private click handler and returns the one
        ' box it shows. Single fails the test if there is none or more than one.
        Dim test = Function(key As String, meadowId As String)
                       form.txtAPIClientKey.Text = key
                       form.txtMeadowID.Text = meadowId
                       Return TestSupport.CloseMessageBoxes(
                           Sub() TestSupport.CallPrivate(form, "btnTestAPIConnection_Click", form.btnTestAPIConnection, EventArgs.Empty)).Single
                   End Function

        Assert.StartsWith("Connection to Meadow failed.", test(ClientKey, "MDW-9999"))
        Assert.StartsWith("Connection to Meadow failed.", test("wrong-key", "MDW-1001"))

        ' The MeadowSandbox switch sends the calls to the sandbox URL.
        Dim settings = Global.Meadow2QBD.My.MySettings.Default
        settings.MeadowSandboxAPIURL = settings.MeadowAPIURL
        settings.MeadowAPIURL = "http://127.0.0.1:1/"
        ' isMeadowSandbox is shared, so the Finally resets it even when the assertion fails.
        AppMethodHelper.isMeadowSandbox = True
        Try
            Assert.StartsWith("Connection to Meadow was successful.", test(ClientKey, "MDW-1001"))
        Finally
            AppMethodHelper.isMeadowSandbox = False
        End Try
        form.Dispose()
    End Sub

    ''' <summary>
    ''' ReturnsData then SalesData for Dec 1-2, as SalesReceipts calls them (end date with a time of day).
    ''' </summary>
    Private Shared Function RunSales(entity As MeadowEntity) As MeadowData
        Dim md As New MeadowData
        ' The client is built from the entity's key, so the wrong-key test gets refused calls from
        ' both data methods.
        AppMethodHelper.MeadowAPI = New MeadowAPIHelper.MeadowAPI(entity.MeadowAPIClientKey, False)
        md.ReturnsData(entity, New Date(2026, 12, 1), New Date(2026, 12, 2, 15, 30, 0))
        md.SalesData(entity, New Date(2026, 12, 1), New Date(2026, 12, 2, 15, 30, 0))
        Return md
    End Function

    ''' <summary>
    ''' Maps each category and payment name that TestData uses. The tax keys join description, rate,
    ''' type and included flag with dashes, matching the fields Taxes writes ("Excise Tax", 15,
    ''' "excise", False). Only the tax entries carry a QBListID.
    ''' </summary>
    Private Shared Function MappedEntity() As MeadowEntity
        Return New MeadowEntity With {
            .EntityName = "Test Store", .MeadowID = "MDW-1001", .MeadowAPIClientKey = ClientKey, .ShowReturn = False,
            .ProductXref = {"Flower", "Edibles", "Vapes", "Pre-Rolls"}.Select(Function(c) New ProductXref With {.MeadowValue = c}).ToList,
            .PaymentItemXref = {"Cash", "Debit", "Missing Payment"}.Select(Function(c) New PaymentXref With {.MeadowValue = c}).ToList,
            .TaxItemXref = New List(Of MeadowXref) From {
                New MeadowXref With {.MeadowValue = "Excise Tax-15-excise-False", .QBListID = "TAX-EXCISE"},
                New MeadowXref With {.MeadowValue = "Sales Tax-7.25-sales-False", .QBListID = "TAX-SALES"}}}
    End Function

    ''' <summary>
    ''' A local time in Dec 2026 as the UTC text the API carries.
    ''' </summary>
    Private Shared Function At(day As Integer, hour As Integer, Optional minute As Integer = 0) As String
        ' Builds the time as local and converts it to UTC with a literal Z. For example, At(3, 1,
        ' 30) is 01:30 local on Dec 3, which the -2 shift places on Dec 2.
        Return New Date(2026, 12, day, hour, minute, 0, DateTimeKind.Local).ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ssZ")
    End Function

    ''' <summary>
    ''' Money is in cents: Line(31, "Flower", 1, 3000, 300, "9.20") gives finalPrice 1 × 3000 - 300
    ''' = 2700, the netPrice of order 3. The costs are strings and stay Nothing unless given, so
    ''' order 1's Flower has only a package line cost and its Edibles only a unit cost.
    ''' </summary>
    Private Shared Function Line(id As Integer, category As String, quantity As Integer, unitPrice As Integer, Optional lineDiscount As Integer = 0, Optional packageLineCost As String = Nothing, Optional unitCost As String = Nothing) As Object
        Return New With {.id = id, .primaryCategory = New With {.name = category}, .quantity = quantity, .unitPrice = unitPrice,
                         .finalPrice = quantity * unitPrice - lineDiscount, .discounts = {New With {.amountUsed = lineDiscount}},
                         .packageLineCost = packageLineCost, .productMovingAverageCostPerUnit = unitCost}
    End Function

    ''' <summary>
    ''' Each call gives one excise and one sales tax whose description, rate, type and included flag
    ''' make up the keys in MappedEntity's TaxItemXref. Amounts are in cents and negative for
    ''' returns.
    ''' </summary>
    Private Shared Function Taxes(excise As Integer, sales As Integer) As Object()
        Return {New With {.description = "Excise Tax", .rate = 15, .type = "excise", .included = False, .amount = excise},
                New With {.description = "Sales Tax", .rate = 7.25, .type = "sales", .included = False, .amount = sales}}
    End Function

    ''' <summary>
    ''' finalAmount is amount plus fee, so Pay("Debit", 4401, 50) gives 4451. The day-1 Debit
    ''' summary above shows the 44.01 amount.
    ''' </summary>
    Private Shared Function Pay(name As String, amount As Integer, Optional fee As Integer = 0) As Object
        Return New With {.name = name, .amount = amount, .finalAmount = amount + fee, .fee = fee, .feePercent = 0, .feeAmount = fee}
    End Function

    ''' <summary>
    ''' fulfilledAt copies createdAt unless fulfilled is False, when it is Nothing, as for order 5.
    ''' There is a single order-level discount whose amountUsed is orderDiscount.
    ''' </summary>
    Private Shared Function Order(id As Integer, createdAt As String, totalPrice As Integer, netPrice As Integer, grandTotal As Integer, orderDiscount As Integer,
                                  lines As Object(), taxes As Object(), payments As Object(), Optional fulfilled As Boolean = True) As Object
        Return New With {.id = id, .createdAt = createdAt, .fulfilledAt = If(fulfilled, createdAt, Nothing), .isMedical = False,
                         .totalPrice = totalPrice, .netPrice = netPrice, .customerGrandTotal = grandTotal,
                         .discounts = {New With {.amountUsed = orderDiscount}}, .lineItems = lines, .taxes = taxes, .payments = payments}
    End Function

    ''' <summary>
    ''' Money is in cents, and caExciseTotal is units × excisePerUnit × 100 rounded by CInt. PO
    ''' 7001's three lines give 1800 + 1050 + 1200 = 4050, matching the PO's own caExciseTotal.
    ''' </summary>
    Private Shared Function POLine(category As String, units As Integer, costPerUnit As Integer, excisePerUnit As Decimal) As Object
        Return New With {.createdAt = At(1, 9), .product = New With {.primaryCategory = New With {.name = category}}, .subtotal = units * costPerUnit,
                         .amount = units, .amountReceived = units, .costPerUnit = costPerUnit, .caExcisePerUnit = excisePerUnit, .caExciseTotal = CInt(units * excisePerUnit * 100)}
    End Function

    ''' <summary>
    ''' Serialized by Json.NET into the file the server reads, so the anonymous properties' names
    ''' become the JSON field names; clientKey and locations set what the server accepts. Order 6
    ''' has a totalPrice of 0 but a grand total and payment of 1.00. PO 7002 is due at 12:00 on Dec
    ''' 3, which stays on Dec 3 after the shift.
    ''' </summary>
    Private Shared Function TestData() As Object
        Return New With {
            .clientKey = ClientKey, .locations = {"MDW-1001"},
            .orders = {
                Order(1, At(1, 10), 6500, 6500, 7946, 0, {Line(11, "Flower", 2, 2500, packageLineCost:="18.40"), Line(12, "Edibles", 1, 1500, unitCost:="6.25")}, Taxes(975, 471), {Pay("Cash", 7946)}),
                Order(2, At(1, 14), 4000, 3600, 4401, 400, {Line(21, "Vapes", 1, 4000, packageLineCost:="16.00")}, Taxes(540, 261), {Pay("Debit", 4401, 50)}),
                Order(3, At(3, 1, 30), 3000, 2700, 3301, 0, {Line(31, "Flower", 1, 3000, 300, "9.20")}, Taxes(405, 196), {}),
                Order(4, At(1, 1), 1000, 1000, 1000, 0, {Line(41, "Edibles", 1, 1000)}, {}, {Pay("Cash", 1000)}),
                Order(5, At(2, 12), 1000, 1000, 1000, 0, {Line(51, "Edibles", 1, 1000)}, {}, {}, fulfilled:=False),
                Order(6, At(5, 10), 0, 0, 100, 0, {Line(61, "Vapes", 1, 0)}, {}, {Pay("Debit", 100)})},
            .returns = {New With {.id = 9, .orderId = 1, .createdAt = At(2, 11), .refundType = "PAYMENT", .paymentTypeName = "Cash",
                                  .refundInitial = -4000, .refundTotal = -4764, .creditsTotal = 0, .adjustmentAmount = 0, .loyaltyTotal = 0,
                                  .lineItems = {New With {.orderLineItemId = 11, .quantity = 1}, New With {.orderLineItemId = 12, .quantity = 1}}, .taxes = Taxes(-600, -290)},
                        New With {.id = 10, .orderId = 6, .createdAt = At(2, 12), .refundType = "PAYMENT", .paymentTypeName = "Debit",
                                  .refundInitial = 0, .refundTotal = -100, .creditsTotal = 0, .adjustmentAmount = 0, .loyaltyTotal = 0,
                                  .lineItems = {New With {.orderLineItemId = 61, .quantity = 1}}, .taxes = New Object() {}}},
            .purchaseOrders = {
                New With {.id = 7001, .locationId = "MDW-1001", .createdAt = At(1, 9), .estimatedDeliveryDate = At(3, 1),
                          .vendor = New With {.name = "Green Valley Farms"}, .caExciseTotal = 4050, .shippingHandlingFee = 2500, .externalInvoiceNumber = "GVF-1182",
                          .lineItems = {POLine("Flower", 60, 800, 0.3D), POLine("Pre-Rolls", 50, 350, 0.21D), POLine("Flower", 40, 800, 0.3D),
                                        New With {.createdAt = At(1, 9), .product = New With {.id = 5}, .subtotal = 1000, .amount = 1, .amountReceived = 1, .costPerUnit = 1000}}},
                New With {.id = 7002, .locationId = "MDW-1001", .createdAt = At(1, 9), .estimatedDeliveryDate = At(3, 12),
                          .vendor = New With {.name = "Sunset Edibles Co"}, .caExciseTotal = 1200, .shippingHandlingFee = 0, .externalInvoiceNumber = "SEC-0457",
                          .lineItems = {POLine("Edibles", 40, 500, 0.3D)}}}}
    End Function

End Class
