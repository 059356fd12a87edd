Imports System.IO
Imports AppClassHelper
Imports Newtonsoft.Json
Imports QBSDKHelperV2.QBSDKHelper

''' <summary>
''' The main form's posting jobs (receipts, bills, process selected, with the location's
''' single date and cutoff date) and the Delete Transactions form, each driven from its own
''' handler with the Meadow stand-in serving the data below and a copy of the sample company file,
''' read back through the stand-in's queries. Day 1 is two days ago, day 2 yesterday.
''' </summary>
Public Class PostingTests
    Implements IDisposable

    Private Const ClientKey As String = "posting-key"
    ''' <summary>
    ''' Both days are relative to today. The last-processed dates of day1 - 1 make a receipts or
    ''' bills run start at day1, and order 4, dated today, stays outside runs that end at day2.
    ''' </summary>
    Private ReadOnly day1 As Date = Date.Today.AddDays(-2)
    Private ReadOnly day2 As Date = Date.Today.AddDays(-1)
    ''' <summary>
    ''' The folder from SetModuleState. It holds the company file copy, meadow.json and the
    ''' Meadow2QBD.XML settings that AppSettings(folder) reads.
    ''' </summary>
    Private ReadOnly folder As String
    Private ReadOnly dataFile As String
    Private ReadOnly companyFile As String
    Private ReadOnly server As MeadowServer.Server

    Public Sub New()
        folder = TestSupport.SetModuleState()
        ' CodeBase is a file URI, so it goes through Uri.LocalPath to reach the folder holding
        ' SampleCompany.xml. Each test then posts into its own copy of the company file.
        Dim binFolder As String = Path.GetDirectoryName(New Uri(GetType(PostingTests).Assembly.CodeBase).LocalPath)
        companyFile = Path.Combine(folder, "Company.xml")
        File.Copy(Path.Combine(binFolder, "SampleCompany.xml"), companyFile)
        dataFile = Path.Combine(folder, "meadow.json")
        WriteData()
        server = TestSupport.StartMeadowServer(dataFile)
        ' Shared with MeadowTests, which sets -2. Here the data's local times must stay on their
        ' own day.
        AppMethodHelper.adjustLocalTime = 0

        Dim stored As New AppSettings
        stored.QBFileInfoList.Add(New QBFileInfo With {.Id = Guid.NewGuid, .QBCompanyname = "Meadow Sample Dispensary", .QBPathOrRealm = companyFile, .Active = True})
        ' Main Street is fully mapped. "8000000" & "BCDE"(i) gives Flower 8000000B, Edibles
        ' 8000000C, Vapes 8000000D and Pre-Rolls 8000000E, each with the same asset and COGS
        ' accounts.
        stored.MeadowEntitySettings.Add(New MeadowEntity With {.Id = Guid.NewGuid, .EntityName = "Main Street", .PartialEntityData = False, .MeadowID = "MDW-1",
            .MeadowAPIClientKey = ClientKey, .QBFullFileName = companyFile, .QBClassID = "80000007-1609459200", .QBReceiptCustomerItemID = "80000008-1609459200",
            .QbFeesItemID = "80000012-1609459200", .QbCreditItemID = "80000013-1609459200", .QbAdjustmentItemID = "80000014-1609459200",
            .QBLoyaltyItemID = "80000015-1609459200", .QBTotalSalesOffsetItemID = "80000016-1609459200", .QBReturnItemID = "80000018-1609459200",
            .QBSubtotalItemID = "8000001B-1609459200", .QBDiscountItemID = "8000001C-1609459200",
            .QBInvAdjustInvAssetAccountID = "80000001-1609459200", .QBInvAdjustCOGSAccountID = "80000002-1609459200", .QBBillAPAccountID = "80000003-1609459200",
            .QBBillExciseCOGSAccountID = "80000004-1609459200", .QBBillShipHandleAccountID = "80000005-1609459200", .BillUseVendorMap = True, .ShowDiscount = False, .ShowReturn = False, .ExciseInCOGS = False,
            .ReceiptLastProcessed = day1.AddDays(-1), .BillLastProcessed = day1.AddDays(-1),
            .ProductXref = {"Flower", "Edibles", "Vapes", "Pre-Rolls"}.Select(Function(p, i) New ProductXref With {.MeadowValue = p,
                .QBItemListID = "8000000" & "BCDE"(i) & "-1609459200", .QBInventoryAssetListID = "80000001-1609459200", .QBCostOfGoodsSoldListID = "80000002-1609459200"}).ToList,
            .PaymentItemXref = New List(Of PaymentXref) From {
                New PaymentXref With {.MeadowValue = "Cash", .QBCMPaymentItemListID = "80000019-1609459200", .QBCMPaymentOffsetListID = "80000017-1609459200"},
                New PaymentXref With {.MeadowValue = "Debit", .QBCMPaymentItemListID = "8000001A-1609459200", .QBCMPaymentOffsetListID = "80000017-1609459200"}},
            .TaxItemXref = New List(Of MeadowXref) From {New MeadowXref With {.MeadowValue = "Excise Tax-15-excise-False", .QBListID = "80000010-1609459200"},
                                                         New MeadowXref With {.MeadowValue = "Sales Tax-7.25-sales-False", .QBListID = "80000011-1609459200"}},
            .VendorXref = New List(Of MeadowXref) From {New MeadowXref With {.MeadowValue = "Green Valley Farms", .QBListID = "80000009-1609459200"}}})
        ' A second location with only a Meadow ID and no mappings.
        stored.MeadowEntitySettings.Add(New MeadowEntity With {.Id = Guid.NewGuid, .EntityName = "Uptown", .PartialEntityData = False, .MeadowID = "MDW-2"})
        ' Saved, then loaded back into the shared AppMethodHelper.appSettings, the same file round
        ' trip that EditSettings and StoredEntity use.
        stored.Save(Path.Combine(folder, "Meadow2QBD.XML"))
        AppMethodHelper.appSettings = New AppSettings(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Stop()
    End Sub

    <Fact>
    Public Sub ReceiptsPostEachDayOnceWithCreditMemoAndCOGS()
        Dim mainForm = OpenMain()
        ' Run gives the texts of the boxes shown, so empty means the run showed none.
        Assert.Empty(Run(mainForm, "btnProcessReceipts_Click"))

        Dim receipts = InFile(New SalesReceiptQuery)
        Assert.Equal({day1, day2}, receipts.Select(Function(r) r.TxnDate.Value))
        Assert.All(receipts, Sub(r) Assert.Equal({"Meadow Sales", "Main Street"}, {r.CustomerRef.FullName, r.ClassRef.FullName}))
        ' Day-1 figures: Flower 2 × 25.00 = 50.00, and Vapes 40.00 less order 2's 4.00 discount =
        ' 36.00. Fees 0.50 is order 2's Debit fee, Excise 9.75 + 5.40 = 15.15 and Sales Tax 4.71 +
        ' 2.61 = 7.32. Debit 44.51 is the finalAmount with that fee.
        Assert.Equal({"Edibles 15.00", "Flower 50.00", "Vapes 36.00", "Subtotal ", "Fees 0.50", "Excise Tax 15.15", "Sales Tax 7.32", "Cash 79.46", "Debit 44.51"},
                     receipts(0).LineItemList.Select(Function(l) $"{l.ItemOrGroupRef.FullName} {l.SalesReceiptNonGroup.Amount:0.00}"))
        ' Day 2 nets a Cash refund of one Flower (-25.00 and its taxes) against a Debit sale; the
        ' negative Cash tender goes to the offset item and into the credit memo.
        Assert.Equal({"Edibles 20.00", "Flower -25.00", "Subtotal ", "Excise Tax -3.75", "Sales Tax -1.81", "Payment Offset 30.56", "Debit 20.00"},
                     receipts(1).LineItemList.Select(Function(l) $"{l.ItemOrGroupRef.FullName} {l.SalesReceiptNonGroup.Amount:0.00}"))
        ' On day 2, Flower -25.00 and the taxes -3.75 and -1.81 are return 9's refundInitial and
        ' taxes, adding to its refundTotal of -30.56. Payment Offset takes 30.56, so with Edibles
        ' 20.00 the lines come to 20 - 25 - 3.75 - 1.81 + 30.56 = 20.00, the Debit tender.
        Dim memo = Assert.Single(InFile(New CreditMemoQuery))
        Assert.Equal(day2, memo.TxnDate.Value)
        Assert.Equal({"Payment Offset 30.56", "Cash -30.56"}, memo.LineItemList.Select(Function(l) $"{l.ItemOrGroupRef.FullName} {l.CreditMemoNonGroup.Rate.Rate:0.00}"))
        Dim cogs = InFile(New JournalEntryQuery)
        ' Day-1 COGS is 18.40 (Flower package) + 6.25 (Edibles unit cost) + 16.00 (Vapes package)
        ' = 40.65. Day 2 is order 3's Edibles 2 × 4.00 = 8.00 less 9.20, half of the Flower
        ' package taken back by return 9, so -1.20. That entry's debit and credit accounts are
        ' therefore swapped.
        Assert.Equal({"Sales COGS Credit Cost of Goods Sold 40.65 Main Street", "Sales COGS Debit Inventory Asset 40.65 Main Street",
                      "Sales COGS Credit Inventory Asset 1.20 Main Street", "Sales COGS Debit Cost of Goods Sold 1.20 Main Street"},
                     cogs.SelectMany(Function(j) j.DebitCreditList.Select(Function(l) $"{j.RefNumber} {l.LineType} {l.AccountRef.FullName} {l.Amount:0.00} {l.ClassRef.FullName}")))
        ' StoredEntity reads the settings file again, so this checks the date the run saved.
        Assert.Equal(day2, StoredEntity.ReceiptLastProcessed)

        ' Day 1 again, up to the cutoff date, adds nothing but counts as processed.
        EditSettings(Sub(e) e.ReceiptLastProcessed = day1.AddDays(-1))
        SelectLocation(mainForm)
        mainForm.cbCutoffDate.Checked = True
        mainForm.dtCutoffDate.Value = day1
        Assert.Empty(Run(mainForm, "btnProcessReceipts_Click"))
        Assert.Equal(2, InFile(New SalesReceiptQuery).Count)
        Assert.Single(InFile(New CreditMemoQuery))
        Assert.Equal(2, InFile(New JournalEntryQuery).Count)
        Assert.Contains("already exists for " & day1.ToShortDateString, File.ReadAllText(AppMethodHelper.logFile))
        ' The cutoff also decides the saved date: it moves back from day2 to day1 although nothing
        ' was added.
        Assert.Equal(day1, StoredEntity.ReceiptLastProcessed)
    End Sub

    <Fact>
    Public Sub UnmappedCategoryPaymentAndTaxPostNoReceiptAndAreLogged()
        EditSettings(Sub(e)
                         ' Vapes appears only in order 2 on day 1, while Debit and the sales tax
                         ' appear on both days. So each day has something unmapped and neither
                         ' posts a receipt.
                         e.ProductXref.RemoveAll(Function(p) p.MeadowValue = "Vapes")
                         e.PaymentItemXref.RemoveAll(Function(p) p.MeadowValue = "Debit")
                         e.TaxItemXref.RemoveAll(Function(t) t.MeadowValue.StartsWith("Sales Tax"))
                     End Sub)
        ' All three messages come in one box, and each is also written to the error log.
        Dim shown = Assert.Single(Run(OpenMain(), "btnProcessReceipts_Click"))

        For Each message As String In {"Meadow Payment Type ""Debit"" is not mapped. Update Payments mapping in Settings and reprocess.",
                                       "Meadow Product Type ""Vapes"" is not mapped. Update Products mapping in Settings and reprocess.",
                                       "Meadow Tax Item ""Sales Tax-7.25-sales-False"" is not mapped. Update Taxes mapping in Settings and reprocess."}
            Assert.Contains(message, shown)
            Assert.Contains(message, File.ReadAllText(AppMethodHelper.logErrorFile))
        Next
        Assert.Empty(InFile(New SalesReceiptQuery))
        Assert.Empty(InFile(New JournalEntryQuery))
        ' Nothing was posted, so the date stays at day1 - 1.
        Assert.Equal(day1.AddDays(-1), StoredEntity.ReceiptLastProcessed)
    End Sub

    <Fact>
    Public Sub DetailedCOGSOfACategoryMappedTwiceIsNotPostedAndAHiddenRunOnlyLogsIt()
        EditSettings(Sub(e)
                         ' The added entry repeats Flower with the same item and no asset or COGS
                         ' accounts. With DetailSalesCOGS on, Flower then has two settings
                         ' entries.
                         e.DetailSalesCOGS = True
                         e.ProductXref.Add(New ProductXref With {.MeadowValue = "Flower", .QBItemListID = "8000000B-1609459200"})
                     End Sub)
        ' Under the hideGUI that OpenMain sets, this error shows no box; it reaches only the error
        ' log checked below.
        Assert.Empty(Run(OpenMain(), "btnProcessReceipts_Click"))

        ' No journal entry is posted for either day, not only for the Flower lines.
        Assert.Empty(InFile(New JournalEntryQuery))
        Assert.Contains("Multiple Inventory Asset and COGS Account settings entries for 'Flower'.", File.ReadAllText(AppMethodHelper.logErrorFile))
    End Sub

    <Fact>
    Public Sub BillsUseTheVendorMapAndAddAnUnknownVendor()
        ' QuickBooks refuses a bill with an unknown AP account: the day stays unprocessed.
        EditSettings(Sub(e) e.QBBillAPAccountID = "80000099-1609459200")
        Dim mainForm = OpenMain()
        ' No box comes up even though no bill is posted.
        Assert.Empty(Run(mainForm, "btnProcessBills_Click"))
        Assert.Empty(InFile(New BillQuery))
        Assert.Equal(day1.AddDays(-1), StoredEntity.BillLastProcessed)

        EditSettings(Sub(e) e.QBBillAPAccountID = "80000003-1609459200")
        ' The corrected AP account is saved to disk and the location chosen again on the same form
        ' before the second run.
        SelectLocation(mainForm)
        Assert.Empty(Run(mainForm, "btnProcessBills_Click"))

        ' Day 1: PO 7001 of Green Valley Farms, mapped to Green Farms. Day 2: Sunset Edibles Co is
        ' not mapped, so it gets a map entry to fill in, no bill, and day 2 stays unprocessed.
        Dim bill = Assert.Single(InFile(New BillQuery))
        ' RefNumber is the PO id, and the memo carries its externalInvoiceNumber.
        Assert.Equal({"Green Farms", "7001", "Vendor Invoice: GVF-1182", day1.ToShortDateString, "Accounts Payable"},
                     {bill.VendorRef.FullName, bill.RefNumber, bill.Memo, bill.TxnDate.Value.ToShortDateString, bill.APAccountRef.FullName})
        ' Flower's two PO lines, 60 and 40 units at 8.00, give one 800.00 line, and Pre-Rolls is
        ' 50 × 3.50 = 175.00. The excise 40.50 and shipping 25.00 are the PO's caExciseTotal 4050
        ' and shippingHandlingFee 2500 in cents, each on its own account.
        Assert.Equal({"Inventory Asset 800.00 Main Street", "Inventory Asset 175.00 Main Street", "Excise Tax Expense 40.50 Main Street", "Shipping Expense 25.00 Main Street"},
                     bill.LineExpenseList.Select(Function(l) $"{l.AccountRef.FullName} {l.Amount:0.00} {l.ClassRef.FullName}"))
        Assert.Equal(day1, StoredEntity.BillLastProcessed)
        ' The new map entry is saved into the settings file under its Meadow name, after the
        ' existing one.
        Assert.Equal({"Green Valley Farms", "Sunset Edibles Co"}, StoredEntity.VendorXref.Select(Function(x) x.MeadowValue))
        Assert.Contains("reprocess Bills." & vbLf & vbLf & "Sunset Edibles Co", File.ReadAllText(AppMethodHelper.logFile))

        ' Without the map the Meadow name is the QuickBooks vendor, added when it is missing.
        EditSettings(Sub(e) e.BillUseVendorMap = False)
        SelectLocation(mainForm)
        Assert.Empty(Run(mainForm, "btnProcessBills_Click"))
        Dim vendorQuery As New VendorQuery
        vendorQuery.FullNameList.Add("Sunset Edibles Co")
        ' The vendor query reads the company file directly, showing that the run added "Sunset
        ' Edibles Co" as a vendor.
        Assert.Equal("Sunset Edibles Co", vendorQuery.QuerySingle(Connection(), Nothing).Name)
        ' InFile keeps the order of adding, so Last is the bill from this run.
        Dim newBill = InFile(New BillQuery).Last
        Assert.Equal({"Sunset Edibles Co", "7002", day2.ToShortDateString}, {newBill.VendorRef.FullName, newBill.RefNumber, newBill.TxnDate.Value.ToShortDateString})
        ' Edibles 40 × 5.00 = 200.00 and excise 1200 cents = 12.00. With a shippingHandlingFee of
        ' 0, no shipping line is added.
        Assert.Equal({"Inventory Asset 200.00", "Excise Tax Expense 12.00"}, newBill.LineExpenseList.Select(Function(l) $"{l.AccountRef.FullName} {l.Amount:0.00}"))
        Assert.Equal(day2, StoredEntity.BillLastProcessed)
    End Sub

    <Fact>
    Public Sub BillsGoToTheLocationsFileAfterSettingsQBFilesWasVisited()
        ' The QB Files page connects to the file named by QBConnection.OpenCompanyVariable, here
        ' Open.xml. The bills must still go to the location's own Company.xml.
        Dim openFile As String = Path.Combine(folder, "Open.xml")
        File.Copy(companyFile, openFile)
        Environment.SetEnvironmentVariable(QBConnection.OpenCompanyVariable, openFile)
        Dim mainForm = OpenMain()
        Try
            ' File > Settings, QB Files (which connects to the file open in QuickBooks), Exit.
            Assert.Empty(TestSupport.CloseMessageBoxes(
                Sub() TestSupport.HandleForms(Of AppSettingsTree)(
                    Sub() TestSupport.CallPrivate(mainForm, "menuFileSettingsTree_Click", mainForm, EventArgs.Empty),
                    Sub(dialog)
                        ' QB Files is a child of the settings tree's first root node, and
                        ' selecting it is what makes the dialog connect.
                        dialog.tvSettings.SelectedNode = dialog.tvSettings.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "QB Files")
                        dialog.btnExit.PerformClick()
                    End Sub)))
            mainForm.cmbSelectLocation.SelectedIndex = 1
            Assert.Empty(Run(mainForm, "btnProcessBills_Click"))
        Finally
            ' The environment variable is process-wide, so the Finally clears it even if the run
            ' fails.
            Environment.SetEnvironmentVariable(QBConnection.OpenCompanyVariable, Nothing)
        End Try

        ' Only PO 7001 posts, as Sunset Edibles Co is unmapped while the vendor map is on. The
        ' file that was open gets no bill.
        Assert.Equal({"7001"}, InFile(New BillQuery).Select(Function(b) b.RefNumber))
        Dim openConn As New QBConnection
        openConn.Open(New QBConnectionInfo With {.QbFileAndPath = openFile})
        Assert.Empty(New BillQuery().QueryList(openConn, Nothing))
    End Sub

    <Fact>
    Public Sub ProcessSelectedRunsTheTickedTypesOnASingleDate()
        ' Shown, so that the pickers the single date option shows are visible, as SalesReceipts and
        ' Bills require.
        Dim mainForm As Main = TestSupport.ShowMainWithoutLoad()
        SelectLocation(mainForm)
        ' Both pickers are ticked and set to day1, so each posting type runs for that day only.
        mainForm.cbSingleDate.Checked = True
        For Each picker In {mainForm.dtReceipts, mainForm.dtBills}
            picker.Checked = True
            picker.Value = day1
        Next
        mainForm.cbProcessSelected.Checked = True
        ' The real button is clicked instead of calling a handler by name, and no box may come up.
        Assert.Empty(TestSupport.CloseMessageBoxes(AddressOf mainForm.btnProcessSelected.PerformClick))
        mainForm.Dispose()

        Assert.Equal({day1}, InFile(New SalesReceiptQuery).Select(Function(r) r.TxnDate.Value))
        Assert.Equal({"7001"}, InFile(New BillQuery).Select(Function(b) b.RefNumber))
        ' A single date leaves the last processed dates as they were.
        Assert.Equal({day1.AddDays(-1), day1.AddDays(-1)}, {StoredEntity.ReceiptLastProcessed, StoredEntity.BillLastProcessed})
    End Sub

    <Fact>
    Public Sub DeleteTransactionsRemovesTheLocationsDayAndRefusesAClosedPeriod()
        ' Posts both days' receipts, the credit memo and the two COGS entries that the delete
        ' works on.
        Run(OpenMain(), "btnProcessReceipts_Click")
        Dim form As New DeleteTransactions
        form.LoadSettings()

        ' The sample file's books are closed through 12/31/2020: a start date in that period is
        ' moved out of it, whether it was chosen before the location or after.
        Const closedPeriodBox As String = "Start Date is in a closed period. Setting the date outside of the closed period date."
        form.dtStartDelete.Value = New Date(2020, 12, 15)
        ' Choosing the location checks the start date already set and moves it to 1/1/2021, the
        ' day after the closed period.
        Assert.Equal({closedPeriodBox}, TestSupport.CloseMessageBoxes(Sub() form.cmbSelectLocation.SelectedIndex = 1))
        Assert.Equal(New Date(2021, 1, 1), form.dtStartDelete.Value.Date)
        ' Changing the date itself triggers the same check and the same box.
        Assert.Equal({closedPeriodBox}, TestSupport.CloseMessageBoxes(Sub() form.dtStartDelete.Value = New Date(2020, 12, 15)))
        Assert.Equal(New Date(2021, 1, 1), form.dtStartDelete.Value.Date)

        ' Day1 lies after the closed period, so no box comes up. Sales and COGS are the ticked
        ' types.
        form.dtStartDelete.Value = day1
        form.cbSales.Checked = True
        form.cbCOGS.Checked = True
        Assert.Equal({"Processing is completed."}, TestSupport.CloseMessageBoxes(Sub() TestSupport.CallPrivate(form, "btnProcess_Click", form.btnProcess, EventArgs.Empty)))
        form.Dispose()

        ' Day 1's receipt and journal entry are gone and day 2's remain. The credit memo, dated
        ' day2, remains as well.
        Assert.Equal({day2}, InFile(New SalesReceiptQuery).Select(Function(r) r.TxnDate.Value))
        Assert.Equal({day2}, InFile(New JournalEntryQuery).Select(Function(j) j.TxnDate.Value))
        Assert.Single(InFile(New CreditMemoQuery))
        ' The log names each deleted entry by its RefNumber 'Sales COGS' and its date.
        Assert.Contains("Sales COGS Journal Entry Ref Number 'Sales COGS' with Journal Date " & day1.ToShortDateString & " is deleted.", File.ReadAllText(AppMethodHelper.logFile))
    End Sub

    ''' <summary>
    ''' A new main form with the settings loaded and the location chosen, as after Main_Load.
    ''' </summary>
    Private Function OpenMain() As Main
        Dim mainForm As New Main
        ' hideGUI is set through reflection before the location is chosen.
        TestSupport.SetPrivate(mainForm, "hideGUI", True)
        SelectLocation(mainForm)
        Return mainForm
    End Function

    ''' <summary>
    ''' Runs ResetForm, then picks index 1 of the location box, which posts for Main Street in these
    ''' tests. Any box shown fails the test.
    ''' </summary>
    Private Shared Sub SelectLocation(mainForm As Main)
        Assert.Empty(TestSupport.CloseMessageBoxes(Sub()
                                                       TestSupport.CallPrivate(mainForm, "ResetForm")
                                                       mainForm.cmbSelectLocation.SelectedIndex = 1
                                                   End Sub))
    End Sub

    ''' <summary>
    ''' Runs a handler of the main form and returns the texts of the boxes it showed.
    ''' </summary>
    Private Shared Function Run(mainForm As Main, handler As String) As List(Of String)
        ' The form passes itself as sender, with EventArgs.Empty.
        Return TestSupport.CloseMessageBoxes(Sub() TestSupport.CallPrivate(mainForm, handler, mainForm, EventArgs.Empty))
    End Function

    Private ReadOnly Property StoredEntity As MeadowEntity
        Get
            ' A fresh AppSettings is built on each call, so the getter reflects the file as last
            ' saved.
            Return New AppSettings(folder).MeadowEntitySettings(0)
        End Get
    End Property

    ''' <summary>
    ''' Loads the file, edits Main Street (the first entity) and saves it back where
    ''' AppSettings(folder) reads it. Tests that reuse an open form choose the location again after
    ''' an edit.
    ''' </summary>
    Private Sub EditSettings(edit As Action(Of MeadowEntity))
        Dim stored As New AppSettings(folder)
        edit(stored.MeadowEntitySettings(0))
        stored.Save(Path.Combine(folder, "Meadow2QBD.XML"))
    End Sub

    Private Function Connection() As QBConnection
        ' A new connection to Company.xml on each call, so reads see what the forms saved there.
        Dim conn As New QBConnection
        conn.Open(New QBConnectionInfo With {.QbFileAndPath = companyFile})
        Return conn
    End Function

    ''' <summary>
    ''' The transactions in the company file, with their lines, in the order they were added.
    ''' </summary>
    Private Function InFile(Of T As QBTransaction)(query As QBTransactionQuery(Of T)) As List(Of T)
        ' Without IncludeLineItems the query returns the transactions with empty line lists.
        query.IncludeLineItems = True
        Return query.QueryList(Connection(), Nothing)
    End Function

    ''' <summary>
    ''' The local time on a day as the UTC text the API carries.
    ''' </summary>
    Private Shared Function At(day As Date, hour As Integer) As String
        ' The day plus the hour, as local time, converted to UTC text with a literal Z. For
        ' example, At(day1, 10) is 10:00 local on day1.
        Return Date.SpecifyKind(day.AddHours(hour), DateTimeKind.Local).ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ssZ")
    End Function

    Private Shared Function Order(id As Integer, day As Date, hour As Integer, totalPrice As Integer, netPrice As Integer, orderDiscount As Integer, lines As Object(), taxAmounts As Integer(), payment As String, amount As Integer, Optional fee As Integer = 0) As Object
        ' One payment per order. customerGrandTotal and the payment's amount are both amount, and
        ' finalAmount adds the fee, e.g. 4401 + 50 = 4451.
        Return New With {.id = id, .createdAt = At(day, hour), .fulfilledAt = At(day, hour), .isMedical = False, .totalPrice = totalPrice, .netPrice = netPrice,
                         .customerGrandTotal = amount, .discounts = {New With {.amountUsed = orderDiscount}}, .lineItems = lines, .taxes = Taxes(taxAmounts),
                         .payments = {New With {.name = payment, .amount = amount, .finalAmount = amount + fee, .fee = fee, .feePercent = 0, .feeAmount = fee}}}
    End Function

    ''' <summary>
    ''' No discounts: finalPrice is quantity × unitPrice in cents, e.g. 2 × 2500 = 5000, the 50.00
    ''' Flower line.
    ''' </summary>
    Private Shared Function Line(id As Integer, category As String, quantity As Integer, unitPrice As Integer, Optional packageLineCost As String = Nothing, Optional unitCost As String = Nothing) As Object
        Return New With {.id = id, .primaryCategory = New With {.name = category}, .quantity = quantity, .unitPrice = unitPrice, .finalPrice = quantity * unitPrice,
                         .packageLineCost = packageLineCost, .productMovingAverageCostPerUnit = unitCost}
    End Function

    Private Shared Function Taxes(amounts As Integer()) As Object()
        ' An empty array gives no taxes, as orders 3 and 4 use. Otherwise element 0 is the excise
        ' and element 1 the sales tax.
        If amounts.Length = 0 Then Return {}
        Return {New With {.description = "Excise Tax", .rate = 15, .type = "excise", .included = False, .amount = amounts(0)},
                New With {.description = "Sales Tax", .rate = 7.25, .type = "sales", .included = False, .amount = amounts(1)}}
    End Function

    Private Shared Function POLine(day As Date, category As String, units As Integer, costPerUnit As Integer, excisePerUnit As Decimal) As Object
        ' caExciseTotal is units × excisePerUnit × 100, e.g. 40 × 0.3 × 100 = 1200, which is PO
        ' 7002's own caExciseTotal.
        Return New With {.createdAt = At(day, 9), .product = New With {.primaryCategory = New With {.name = category}}, .subtotal = units * costPerUnit,
                         .amount = units, .amountReceived = units, .costPerUnit = costPerUnit, .caExcisePerUnit = excisePerUnit, .caExciseTotal = CInt(units * excisePerUnit * 100)}
    End Function

    ''' <summary>
    ''' Day 1: a Cash and a Debit order (with fee and order discount), PO 7001. Day 2: a Cash refund
    ''' of one Flower from order 1, a Debit order, PO 7002. Today: an order left for tomorrow's run.
    ''' </summary>
    Private Sub WriteData()
        ' Return 9's refundTotal -3056 is its refundInitial -2500 plus taxes -375 and -181. Each
        ' PO is due at 13:00 on its creation day, and PO 7002's externalInvoiceNumber is empty.
        File.WriteAllText(dataFile, JsonConvert.SerializeObject(New With {
            .clientKey = ClientKey, .locations = {"MDW-1"},
            .orders = {
                Order(1, day1, 10, 6500, 6500, 0, {Line(11, "Flower", 2, 2500, packageLineCost:="18.40"), Line(12, "Edibles", 1, 1500, unitCost:="6.25")}, {975, 471}, "Cash", 7946),
                Order(2, day1, 14, 4000, 3600, 400, {Line(21, "Vapes", 1, 4000, packageLineCost:="16.00")}, {540, 261}, "Debit", 4401, 50),
                Order(3, day2, 12, 2000, 2000, 0, {Line(31, "Edibles", 2, 1000, unitCost:="4.00")}, {}, "Debit", 2000),
                Order(4, Date.Today, 9, 1000, 1000, 0, {Line(41, "Edibles", 1, 1000)}, {}, "Cash", 1000)},
            .returns = {New With {.id = 9, .orderId = 1, .createdAt = At(day2, 11), .refundType = "PAYMENT", .paymentTypeName = "Cash",
                                  .refundInitial = -2500, .refundTotal = -3056, .creditsTotal = 0, .adjustmentAmount = 0, .loyaltyTotal = 0,
                                  .lineItems = {New With {.orderLineItemId = 11, .quantity = 1}}, .taxes = Taxes({-375, -181})}},
            .purchaseOrders = {
                New With {.id = 7001, .locationId = "MDW-1", .createdAt = At(day1, 9), .estimatedDeliveryDate = At(day1, 13), .vendor = New With {.name = "Green Valley Farms"},
                          .caExciseTotal = 4050, .shippingHandlingFee = 2500, .externalInvoiceNumber = "GVF-1182",
                          .lineItems = {POLine(day1, "Flower", 60, 800, 0.3D), POLine(day1, "Pre-Rolls", 50, 350, 0.21D), POLine(day1, "Flower", 40, 800, 0.3D)}},
                New With {.id = 7002, .locationId = "MDW-1", .createdAt = At(day2, 9), .estimatedDeliveryDate = At(day2, 13), .vendor = New With {.name = "Sunset Edibles Co"},
                          .caExciseTotal = 1200, .shippingHandlingFee = 0, .externalInvoiceNumber = "",
                          .lineItems = {POLine(day2, "Edibles", 40, 500, 0.3D)}}}}))
    End Sub

End Class
