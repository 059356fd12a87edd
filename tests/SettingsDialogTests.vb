Imports System.IO
Imports System.Reflection
Imports AppClassHelper
Imports Newtonsoft.Json
Imports QBSDKHelperV2.QBSDKHelper

''' <summary>
''' The settings dialog (AppSettingsTree) driven through its own controls, opened as Main's
''' CallAppSettingsTreeForm opens it, with a copy of the sample company file open in QuickBooks (the
''' stand-in) and the Meadow stand-in serving an order of yesterday.
''' </summary>
Public Class SettingsDialogTests
    Implements IDisposable

    ''' <summary>
    ''' ClientKey is written into the served data as its clientKey and typed into the API key box.
    ''' Both the successful connection check in AddLocation and the stored MeadowAPIClientKey depend
    ''' on these two matching.
    ''' </summary>
    Private Const ClientKey As String = "dialog-key-1001"
    ''' <summary>
    ''' The ID constants below are set as SelectedValue of combo boxes and map cells, then compared
    ''' with what was saved. The assertions rely on each one being offered by the lists loaded from
    ''' the copied sample company file.
    ''' </summary>
    Private Const CustomerID As String = "80000008-1609459200"
    Private Const ClassID As String = "80000007-1609459200"
    Private Const SubtotalID As String = "8000001B-1609459200"
    Private Const CashItemID As String = "80000019-1609459200"
    Private Const PaymentOffsetID As String = "80000017-1609459200"
    Private Const SalesTaxID As String = "80000011-1609459200"
    Private Const FlowerID As String = "8000000B-1609459200"
    Private Const InvAssetID As String = "80000001-1609459200"
    Private Const COGSID As String = "80000002-1609459200"
    Private Const LoyaltyID As String = "80000015-1609459200"
    Private Const FeesID As String = "80000012-1609459200"
    Private Const CreditID As String = "80000013-1609459200"
    Private Const AdjustmentID As String = "80000014-1609459200"
    Private Const SalesOffsetID As String = "80000016-1609459200"
    Private Const APID As String = "80000003-1609459200"
    Private Const ExciseID As String = "80000004-1609459200"
    Private Const ShippingID As String = "80000005-1609459200"
    Private Const DiscountID As String = "8000001C-1609459200"
    Private Const VendorID As String = "80000009-1609459200"

    ''' <summary>
    ''' A per-test folder from TestSupport.SetModuleState. Settings are saved there as
    ''' Meadow2QBD.XML, and Saved reads them back from it.
    ''' </summary>
    Private ReadOnly folder As String
    ''' <summary>
    ''' The path is put into the environment variable named by QBConnection.OpenCompanyVariable. The
    ''' tests expect this same path back as the QB file's QBPathOrRealm and as a location's
    ''' QBFullFileName.
    ''' </summary>
    Private ReadOnly companyFile As String
    Private ReadOnly server As MeadowServer.Server
    ''' <summary>
    ''' Set by OpenDialog or by StartAndSetUp's handler. Dispose closes it only while it is still
    ''' set, which is why StartAndSetUp clears it once its dialog has ended.
    ''' </summary>
    Private form As AppSettingsTree

    Public Sub New()
        folder = TestSupport.SetModuleState()
        companyFile = Path.Combine(folder, "Company.xml")
        ' The sample file is found beside the test assembly, whose CodeBase URI is turned into a
        ' local path. It is copied, so each test changes only its own copy inside its folder.
        File.Copy(Path.Combine(Path.GetDirectoryName(New Uri(GetType(SettingsDialogTests).Assembly.CodeBase).LocalPath), "SampleCompany.xml"), companyFile)
        Environment.SetEnvironmentVariable(QBConnection.OpenCompanyVariable, companyFile)

        ' Both order times are one day before the run, in UTC ISO 8601 form with a Z suffix, so
        ' the data follows the clock instead of being fixed.
        Dim yesterday As String = Date.UtcNow.AddDays(-1).ToString("yyyy-MM-ddTHH:mm:ssZ")
        Dim dataFile As String = Path.Combine(folder, "meadow.json")
        ' The order's figures agree with each other: the 2500 line price plus 181 tax gives the
        ' 2681 grand total, which the single cash payment matches. The tax's description, rate,
        ' type and included flag are what the tax map shows joined as "Sales
        ' Tax-7.25-sales-False".
        File.WriteAllText(dataFile, JsonConvert.SerializeObject(New With {
            .clientKey = ClientKey, .locations = {"1001"},
            .products = {New With {.id = 1, .primaryCategory = New With {.name = "Flower"}}},
            .orders = {New With {.id = 1, .createdAt = yesterday, .fulfilledAt = yesterday, .customerGrandTotal = 2681,
                                 .lineItems = {New With {.id = 11, .primaryCategory = New With {.name = "Flower"}, .quantity = 1, .unitPrice = 2500, .finalPrice = 2500}},
                                 .taxes = {New With {.description = "Sales Tax", .rate = 7.25, .type = "sales", .included = False, .amount = 181}},
                                 .payments = {New With {.name = "Cash", .amount = 2681, .finalAmount = 2681}}}},
            .returns = New Object() {}, .purchaseOrders = New Object() {}}))
        ' The server is started only after the data file is written, because it is given that
        ' file's path.
        server = TestSupport.StartMeadowServer(dataFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing runs inside CloseMessageBoxes, so any box the close raises is answered instead
        ' of blocking teardown.
        If form IsNot Nothing Then TestSupport.CloseMessageBoxes(Sub() form.Close())
        server.Stop()
        ' Clearing the variable keeps this test's company path from being seen by later tests.
        Environment.SetEnvironmentVariable(QBConnection.OpenCompanyVariable, Nothing)
    End Sub

    ''' <summary>
    ''' Opens the dialog as Main does and selects the tree node with the text.
    ''' </summary>
    Private Sub OpenDialog(node As String)
        form = New AppSettingsTree
        form.LoadSettings("", True)
        form.Show()
        SelectNode(node)
    End Sub

    ''' <summary>
    ''' Selects the tree node with the text as a click does: the tree takes the focus first.
    ''' </summary>
    Private Sub SelectNode(node As String)
        ' Focus moves to the tree before the node changes, as a click would do. Any check tied to
        ' leaving the focused box, such as the Meadow ID check in AddLocation, therefore runs
        ' here.
        form.ActiveControl = form.tvSettings
        ' Only the children of the first root node are searched. Single throws when no node, or
        ' more than one, has the text, so a renamed node fails the test at this point.
        form.tvSettings.SelectedNode = form.tvSettings.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = node)
    End Sub

    Private Function Saved() As AppSettings
        ' Builds a new AppSettings from the folder on every call. Assertions therefore see what
        ' was stored there, not the dialog's own copy.
        Return New AppSettings(folder)
    End Function

    ''' <summary>
    ''' Clicks a link as the user does (its LinkClicked event).
    ''' </summary>
    Private Shared Sub ClickLink(link As LinkLabel)
        ' OnLinkClicked is not public, so it is invoked through reflection with the label's first
        ' link. This raises LinkClicked for the dialog's handlers without a mouse or a visible
        ' label.
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
    End Sub

    ''' <summary>
    ''' Clicks Refresh on a map form, puts the ListIDs into the columns of the row of the Meadow value
    ''' and clicks Update.
    ''' </summary>
    Private Shared Sub MapRow(grid As DataGridView, refresh As Button, update As Button, meadowValue As String, ParamArray columnIDs As String())
        ' Refresh comes first so the grid holds rows for the current Meadow values. Single fails
        ' if the value is missing or appears twice in column 0.
        refresh.PerformClick()
        Dim row As DataGridViewRow = grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = meadowValue)
        For index As Integer = 0 To columnIDs.Length - 1
            ' IDs fill columns 1, 2, 3 in order. For the product map that puts FlowerID in column
            ' 1, InvAssetID in column 2 and COGSID in column 3.
            row.Cells(index + 1).Value = columnIDs(index)
        Next
        update.PerformClick()
    End Sub

    ''' <summary>
    ''' Starts as Main_Load goes on after a login (ResetForm): the setup prompt is answered with the
    ''' answers and the settings dialog it opens is driven by the steps, then closed with Exit, which
    ''' must close it. Returns the main form and the boxes of the start.
    ''' </summary>
    Private Function StartAndSetUp(steps As Action, ParamArray answers As DialogResult()) As (mainForm As Main, shown As List(Of String))
        Dim mainForm As New Main
        TestSupport.SetPrivate(mainForm, "hideGUI", True)
        Dim shown As List(Of String) = Nothing
        Dim failure As Exception = Nothing
        Dim closedByExit As Boolean
        ' The first action runs ResetForm with its message boxes answered in turn by the given
        ' answers, collecting their texts in shown. The second action receives the settings dialog
        ' that opens during it.
        TestSupport.HandleForms(Of AppSettingsTree)(
            Sub() shown = TestSupport.CloseMessageBoxes(Sub() TestSupport.CallPrivate(mainForm, "ResetForm"), answers),
            Sub(dialog)
                form = dialog
                ' Errors are caught instead of escaping the handler, so the dialog can still be
                ' closed and the start can finish before the failure is reported.
                Try
                    steps()
                    form.btnExit.PerformClick()
                Catch ex As Exception
                    failure = ex
                End Try
                ' Visibility after Exit is taken as the proof that Exit closed the dialog.
                closedByExit = Not form.Visible
                ' A dialog that refused to close is disposed, so the start goes on and the test fails.
                If form.Visible Then form.Dispose()
                ' Cleared so Dispose does not try to close a dialog that has already ended.
                form = Nothing
            End Sub)
        ' The caught exception is kept as the inner exception, so its message and stack stay
        ' visible.
        If failure IsNot Nothing Then Throw New Exception("In the settings dialog: " & failure.Message, failure)
        Assert.True(closedByExit, "Exit did not close the settings dialog.")
        Return (mainForm, shown)
    End Function

    <Fact>
    Public Sub FirstStartSavesGeneralAndTheQBFileThatANewLocationThenUses()
        ' Yes answers the setup prompt, which opens the settings dialog.
        StartAndSetUp(
            Sub()
                SelectNode("General")
                ' Cancelling Browse keeps the shared folder.
                TestSupport.HandleForms(Of Form)(Sub() form.btnBrowseSharedFolder.PerformClick(), Sub(browser) browser.DialogResult = DialogResult.Cancel)
                Assert.Equal(folder, form.txtSharedFolder.Text)
                ' A non-numeric retention is refused with a box, and no settings file is written.
                form.txtLogRetention.Text = "abc"
                Assert.Contains("Log Retention Days must be a positive integer.", TestSupport.CloseMessageBoxes(Sub() form.btnSave.PerformClick()).Single)
                Assert.False(File.Exists(Path.Combine(folder, "Meadow2QBD.XML")))
                form.txtLogRetention.Text = "45"
                form.btnSave.PerformClick()
                ' After a valid entry, the retention of 45 is read back from disk.
                Assert.Equal(45, Saved.LogFileRetention)

                ' The QB Files node connects to the file open in QuickBooks; Save adds it.
                SelectNode("QB Files")
                ' The company name is read from the copied file opened through the environment
                ' variable.
                Assert.Equal("Meadow Sample Dispensary", form.txtQBCompanyName.Text)
                form.btnSaveQBFiles.PerformClick()
                Dim qbFile As QBFileInfo = Saved.QBFileInfoList.Single
                Assert.Equal({"Meadow Sample Dispensary", companyFile}, {qbFile.QBCompanyname, qbFile.QBPathOrRealm})
                ' Saving the QB file keeps the retention saved earlier.
                Assert.Equal(45, Saved.LogFileRetention)

                ' Selecting it shows it for editing; Delete removes it; a new visit of the node adds it again.
                form.lbQBFiles.SelectedIndex = 0
                Assert.Equal(companyFile, form.txtQBPathOrRealm.Text)
                form.btnDelete.PerformClick()
                Assert.Empty(Saved.QBFileInfoList)
                ' Leaving the node and coming back reconnects to the open file, so Save can add it
                ' again after the delete.
                SelectNode("General")
                SelectNode("QB Files")
                form.btnSaveQBFiles.PerformClick()

                ' A new location can use the file at once: its lists fill the QB boxes.
                SelectNode("Entity")
                ' Choosing the file loads its lists. The payment map link becomes enabled, and its
                ' customers fill the receipt customer box.
                form.cmbEntityQBFile.SelectedValue = companyFile
                Assert.True(form.lnkMapPayments.Enabled)
                Assert.Contains("Meadow Sales", form.cmbSalesRecCustomer.Items.Cast(Of Customer).Select(Function(c) c.Name))
            End Sub, DialogResult.Yes)
        ' After Exit, the settings still hold exactly one QB file: the one added again.
        Assert.Equal(companyFile, Saved.QBFileInfoList.Single.QBPathOrRealm)
    End Sub

    ''' <summary>
    ''' Stores the company file as the settings' QB file, with the locations.
    ''' </summary>
    Private Sub StoreSettings(ParamArray locations As MeadowEntity())
        ' Writes one active QB file under a new Guid and a retention of 30, plus any locations
        ' given.
        Dim stored As New AppSettings With {.LogFileRetention = 30}
        stored.QBFileInfoList.Add(New QBFileInfo With {.Id = Guid.NewGuid, .QBCompanyname = "Meadow Sample Dispensary", .QBPathOrRealm = companyFile, .Active = True})
        stored.MeadowEntitySettings.AddRange(locations)
        stored.Save(Path.Combine(folder, "Meadow2QBD.XML"))
        ' The shared AppMethodHelper.appSettings is replaced by the settings read back from the
        ' folder, not by the object built here.
        AppMethodHelper.appSettings = Saved()
    End Sub

    <Fact>
    Public Sub LocationIsAddedAfterAMistakenMeadowIDAndTheStartListsIt()
        ' With no locations stored, ResetForm asks to complete the setup, which is the single box
        ' asserted below.
        StoreSettings()
        Dim start = StartAndSetUp(AddressOf AddLocation, DialogResult.Yes)

        Assert.Equal({"The setup process is incomplete. Do you want to complete the setup?"}, start.shown)
        ' Once the dialog exits, Main's location list shows the added location and receipt
        ' processing is enabled.
        Assert.Equal({"Main Street"}, start.mainForm.cmbSelectLocation.Items.Cast(Of MeadowEntity).Select(Function(l) l.EntityName))
        Assert.True(start.mainForm.btnProcessReceipts.Enabled)
    End Sub

    ''' <summary>
    ''' Adds a location with its items and maps, after the Meadow ID mistake and the missing item
    ''' are shown.
    ''' </summary>
    Private Sub AddLocation()
        SelectNode("Entity")
        form.txtEntityName.Text = "Main Street"
        ' Focus is placed on the Meadow ID box, so the next focus change runs its check.
        form.ActiveControl = form.txtMeadowID
        form.txtMeadowID.Text = "0"
        ' Moving focus away from an ID of 0 raises the greater-than-0 message.
        Assert.Equal({"The Meadow ID must be greater than 0"}, TestSupport.CloseMessageBoxes(Sub() form.ActiveControl = form.txtAPIClientKey))
        form.txtMeadowID.Text = "1001"
        ' With 1001 entered, the same focus change passes without a box.
        form.ActiveControl = form.txtAPIClientKey
        form.txtAPIClientKey.Text = ClientKey
        ' The connection test succeeds only because the key matches the clientKey in the served
        ' data.
        Assert.Equal("Connection to Meadow was successful.", TestSupport.CloseMessageBoxes(Sub() form.btnTestAPIConnection.PerformClick()).Single)
        form.cmbEntityQBFile.SelectedValue = companyFile
        Assert.True(form.lnkMapPayments.Enabled)
        form.cmbSalesRecCustomer.SelectedValue = CustomerID
        form.cmbLoyaltyItem.SelectedValue = LoyaltyID
        form.cmbFeesItem.SelectedValue = FeesID
        form.cmbCreditItem.SelectedValue = CreditID
        form.cmbAdjustmentItem.SelectedValue = AdjustmentID
        form.cmbTotalSalesOffestItem.SelectedValue = SalesOffsetID
        form.cmbInvAssetAccount.SelectedValue = InvAssetID
        form.cmbCOGSAccount.SelectedValue = COGSID
        form.cmbBillAPAccount.SelectedValue = APID
        form.cmbBillExciseCOGSAccount.SelectedValue = ExciseID
        form.cmbBillShipHandleAccount.SelectedValue = ShippingID

        ' Each map form is opened through its link and given one row. The tax row key combines the
        ' order tax's description, rate, type and included flag.
        TestSupport.HandleForms(Of ProductItemMap)(Sub() ClickLink(form.lnkMapProducts), Sub(map) MapRow(map.dgvProductMap, map.btnRefresh, map.btnUpdate, "Flower", FlowerID, InvAssetID, COGSID))
        TestSupport.HandleForms(Of PaymentItemMap)(Sub() ClickLink(form.lnkMapPayments), Sub(map) MapRow(map.dgvPaymentItemMap, map.btnRefresh, map.btnUpdate, "Cash", CashItemID, PaymentOffsetID))
        TestSupport.HandleForms(Of TaxItemMap)(Sub() ClickLink(form.lnkMapTaxes), Sub(map) MapRow(map.dgvTaxItemMap, map.btnRefresh, map.btnUpdate, "Sales Tax-7.25-sales-False", SalesTaxID))

        ' The subtotal item is still "<Not Selected>": Add shows it and stores nothing.
        Dim shown = TestSupport.CloseMessageBoxes(Sub() form.btnEntityAddUpdate.PerformClick(), DialogResult.Yes)
        Assert.Equal("Please correct the following validation issues:" & vbLf & vbLf & "QB Subtotal Item selection is required.", shown.Last)
        Assert.Empty(Saved.MeadowEntitySettings)

        form.cmbSubtotalItem.SelectedValue = SubtotalID
        ' With the subtotal item set, Add stores exactly one location.
        TestSupport.CloseMessageBoxes(Sub() form.btnEntityAddUpdate.PerformClick(), DialogResult.Yes)
        Dim location As MeadowEntity = Saved.MeadowEntitySettings.Single
        Assert.Equal({"Main Street", "1001", ClientKey, companyFile, CustomerID, SubtotalID, LoyaltyID, FeesID, CreditID,
                      AdjustmentID, SalesOffsetID, InvAssetID, COGSID, APID, ExciseID, ShippingID},
                     {location.EntityName, location.MeadowID, location.MeadowAPIClientKey, location.QBFullFileName, location.QBReceiptCustomerItemID, location.QBSubtotalItemID,
                      location.QBLoyaltyItemID, location.QbFeesItemID, location.QbCreditItemID, location.QbAdjustmentItemID, location.QBTotalSalesOffsetItemID,
                      location.QBInvAdjustInvAssetAccountID, location.QBInvAdjustCOGSAccountID, location.QBBillAPAccountID, location.QBBillExciseCOGSAccountID, location.QBBillShipHandleAccountID})
        ' PartialEntityData is false once every required field is filled.
        Assert.False(location.PartialEntityData)
        Dim product As ProductXref = location.ProductXref.Single
        Assert.Equal({"Flower", FlowerID, InvAssetID, COGSID}, {product.MeadowValue, product.QBItemListID, product.QBInventoryAssetListID, product.QBCostOfGoodsSoldListID})
        Dim payment As PaymentXref = location.PaymentItemXref.Single
        Assert.Equal({"Cash", CashItemID, PaymentOffsetID}, {payment.MeadowValue, payment.QBCMPaymentItemListID, payment.QBCMPaymentOffsetListID})
        Assert.Equal({"Sales Tax-7.25-sales-False", SalesTaxID}, location.TaxItemXref.Select(Function(x) {x.MeadowValue, x.QBListID}).Single)
    End Sub

    <Fact>
    Public Sub StoredLocationIsShownUpdatedResetAndDeleted()
        ' This location also carries a discount item, processing dates and a vendor map. The later
        ' checks show these survive display and Update.
        Dim stored As New MeadowEntity With {.Id = Guid.NewGuid, .EntityName = "Main Street", .PartialEntityData = False, .MeadowID = "1001",
            .MeadowAPIClientKey = ClientKey, .QBFullFileName = companyFile, .QBReceiptCustomerItemID = CustomerID, .QBSubtotalItemID = SubtotalID,
            .QBLoyaltyItemID = LoyaltyID, .QbFeesItemID = FeesID, .QbCreditItemID = CreditID,
            .QbAdjustmentItemID = AdjustmentID, .QBTotalSalesOffsetItemID = SalesOffsetID, .QBInvAdjustInvAssetAccountID = InvAssetID,
            .QBInvAdjustCOGSAccountID = COGSID, .QBBillAPAccountID = APID, .QBBillExciseCOGSAccountID = ExciseID,
            .QBBillShipHandleAccountID = ShippingID, .ShowDiscount = True, .QBDiscountItemID = DiscountID,
            .ReceiptLastProcessed = New Date(2026, 11, 30), .BillLastProcessed = New Date(2026, 11, 28)}
        stored.ProductXref.Add(New ProductXref With {.MeadowValue = "Flower", .QBItemListID = FlowerID, .QBInventoryAssetListID = InvAssetID, .QBCostOfGoodsSoldListID = COGSID})
        stored.PaymentItemXref.Add(New PaymentXref With {.MeadowValue = "Cash", .QBCMPaymentItemListID = CashItemID, .QBCMPaymentOffsetListID = PaymentOffsetID})
        stored.TaxItemXref.Add(New MeadowXref With {.MeadowValue = "Sales Tax-7.25-sales-False", .QBListID = SalesTaxID})
        stored.VendorXref.Add(New MeadowXref With {.MeadowValue = "Green Farms", .QBListID = VendorID})
        ' Downtown is stored first, so Main Street sits at index 1 in the location list.
        StoreSettings(New MeadowEntity With {.Id = Guid.NewGuid, .EntityName = "Downtown", .MeadowID = "2002", .QBFullFileName = companyFile,
                                              .ReceiptLastProcessed = New Date(2026, 11, 30), .BillLastProcessed = New Date(2026, 11, 30)}, stored)
        OpenDialog("Entity")

        ' Selecting the location shows its stored values, items and options.
        form.lbEntity.SelectedIndex = 1
        Assert.Equal({"Main Street", "1001", "Update", "Reset"}, {form.txtEntityName.Text, form.txtMeadowID.Text, form.btnEntityAddUpdate.Text, form.btnEntityClear.Text})
        Assert.Equal({CustomerID, SubtotalID, DiscountID}, {form.cmbSalesRecCustomer.SelectedValue, form.cmbSubtotalItem.SelectedValue, form.cmbDiscountItem.SelectedValue})
        Assert.True(form.cmbDiscountItem.Visible)
        Assert.Equal(New Date(2026, 11, 30), form.dtReceiptLastProcessed.Value)

        ' Map Products shows the mapped account by name, in the cell and in its editor; picking
        ' "<Not Selected>", offered with the company's single asset account, stores its empty
        ' ListID, and Update refuses the row, leaving the form open and the map as stored.
        Dim shownNames As Object() = Nothing, storedValue As Object = Nothing, boxes As List(Of String) = Nothing, stayedOpen As Boolean
        TestSupport.HandleForms(Of ProductItemMap)(Sub() ClickLink(form.lnkMapProducts),
            Sub(map)
                ' Column 2 holds the inventory asset account, as MapRow fills it.
                Dim itemCell As DataGridViewCell = map.dgvProductMap.Rows(0).Cells(2)
                map.dgvProductMap.CurrentCell = itemCell
                map.dgvProductMap.BeginEdit(True)
                Dim editor As ComboBox = map.dgvProductMap.EditingControl
                shownNames = {itemCell.FormattedValue, editor.Text}
                ' Index 0 is the "<Not Selected>" entry, whose stored value is an empty string.
                editor.SelectedIndex = 0
                map.dgvProductMap.EndEdit()
                storedValue = itemCell.Value
                ' Update must refuse the row with a single box and leave the map form open.
                boxes = TestSupport.CloseMessageBoxes(Sub() map.btnUpdate.PerformClick())
                stayedOpen = map.Visible
                map.btnExit.PerformClick()
            End Sub)
        Assert.Equal({"1300 · Inventory Asset", "1300 · Inventory Asset", "", "QuickBooks Item, Inventory Asset, and Cost of Goods Sold accounts must be selected"}, {shownNames(0), shownNames(1), storedValue, boxes.Single})
        Assert.True(stayedOpen)
        ' The refused change leaves the location's stored asset account untouched.
        Assert.Equal(InvAssetID, form.currentEntity.ProductXref.Single.QBInventoryAssetListID)

        ' Reset puts back a changed field; Update stores a change under the same Id.
        form.txtEntityName.Text = "Elm Street"
        ' Reset restores the field from the selected location's stored values.
        form.btnEntityClear.PerformClick()
        Assert.Equal("Main Street", form.txtEntityName.Text)
        form.cmbQBClass.SelectedValue = ClassID
        ' The confirm box is answered Yes, and its text must mention update.
        Assert.Contains("update", TestSupport.CloseMessageBoxes(Sub() form.btnEntityAddUpdate.PerformClick(), DialogResult.Yes).Single)
        ' Update keeps the location's Id, so it is found by that Id and not duplicated.
        Dim updated As MeadowEntity = Saved.MeadowEntitySettings.Single(Function(l) l.Id = stored.Id)
        Assert.Equal({"Main Street", ClassID, CustomerID, SubtotalID}, {updated.EntityName, updated.QBClassID, updated.QBReceiptCustomerItemID, updated.QBSubtotalItemID})
        Assert.Equal({"Cash", CashItemID}, updated.PaymentItemXref.Select(Function(x) {x.MeadowValue, x.QBCMPaymentItemListID}).Single)
        ' The vendor map, not shown in this dialog, survives the update.
        Assert.Equal({"Green Farms", VendorID}, updated.VendorXref.Select(Function(x) {x.MeadowValue, x.QBListID}).Single)
        ' Downtown and Main Street remain the only two locations.
        Assert.Equal(2, Saved.MeadowEntitySettings.Count)

        ' Delete takes it off the list; the General Save stores that.
        form.lbEntity.SelectedIndex = form.lbEntity.Items.Cast(Of MeadowEntity).ToList.FindIndex(Function(l) l.Id = stored.Id)
        form.btnEntityDelete.PerformClick()
        ' The delete reaches disk only through the General node's Save, after which Downtown is
        ' the single location left.
        SelectNode("General")
        form.btnSave.PerformClick()
        Assert.Equal("Downtown", Saved.MeadowEntitySettings.Single.EntityName)
    End Sub

End Class
