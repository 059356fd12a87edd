' Manages the entity entry area of the settings form: it opens and closes the entity's QB file,
' fills the QB list fields, binds the entity's combo boxes and builds entities back from the
' fields. ResetEntity drives the flow. It loads the stored entity into the fields under the
' initializing flag, closes any active file, then calls UpdateQBControls, which empties the lists,
' connects, reads the lists and binds each combo box through BindQBComboBox. SetEntityFromEntry
' then builds the initial and current entities from those controls. The code shares the qbconn,
' connInfo, ActiveQBFileAndPath, currentEntity and list fields and the initializing flag, and
' deleting an entity rebinds the list box before ResetEntity reads the selection.
Imports System.IO
Imports ZALROVIOEncrypt.ClsEncrypt
Imports APIHelper
Imports AppClassHelper
Imports QBDHelper
Imports QBSDKHelperV2
Imports System.Windows.Forms.VisualStyles


Partial Public Class AppSettingsTree
    Inherits System.Windows.Forms.Form



    Private Sub CloseQBFile()
        ' The label is set and repainted before the close, because the close runs on the UI thread
        ' and the label would not repaint until it returns; UpdateQBControls later replaces this
        ' text.
        lblQBFileStatus.ForeColor = Color.Red
        lblQBFileStatus.Text = "Closing Connection to " & Path.GetFileName(ActiveQBFileAndPath)
        lblQBFileStatus.Refresh()
        If Not (qbconn Is Nothing) Then
            ' DoEvents lets the wait cursor show before the blocking close, and again lets the
            ' default cursor show afterwards.
            Me.Cursor = Cursors.WaitCursor
            Me.UseWaitCursor = True
            Application.DoEvents()

            qbconn.Close()

            Me.UseWaitCursor = False
            Me.Cursor = Cursors.Default
            Application.DoEvents()
        End If

        ' These two are cleared even when there was no connection object. ResetEntity tests
        ' ActiveQBFileAndPath to decide whether a close is due, so an empty path means no file is
        ' active.
        qbComp = Nothing
        ActiveQBFileAndPath = ""
    End Sub

    ''' <summary>
    ''' A combo box with a DataSource cannot have its Items changed directly, so a bound box is
    ''' unbound first and its items are then cleared.
    ''' </summary>
    Private Sub ClearComboBox(ByRef comboBox As ComboBox)
        If comboBox.DataSource Is Nothing Then
            comboBox.Items.Clear()
        Else
            comboBox.DataSource = Nothing
            comboBox.Items.Add("")
            comboBox.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Every list field gets a new empty list, so when no file is connected or the reads fail, no
    ''' entries from a previous file remain, and BindQBComboBox shows only its "&lt;Not
    ''' Selected&gt;" entry.
    ''' </summary>
    Private Sub EmptyLists()
        qbCustomerList = New List(Of QBSDKHelper.Customer)
        qbClassList = New List(Of QBSDKHelper.Class)
        qbItemOtherChargeList = New List(Of QBSDKHelper.ItemOtherCharge)
        qbAllAccountList = New List(Of QBSDKHelper.Account)
        qbSalesTaxItemList = New List(Of QBSDKHelper.ItemOtherCharge)
        qbLoyaltyItemList = New List(Of QBSDKHelper.ItemOtherCharge)
        qbFeesItemList = New List(Of QBSDKHelper.ItemOtherCharge)
        qbCreditItemList = New List(Of QBSDKHelper.ItemOtherCharge)
        qbAdjustmentItemList = New List(Of QBSDKHelper.ItemOtherCharge)
        qbTotalSalesOffsetItemList = New List(Of QBSDKHelper.ItemOtherCharge)

        qbPaymentItemList = New List(Of QBSDKHelper.ItemPayment)
        qbDebitPaymentItemList = New List(Of QBSDKHelper.ItemPayment)
        qbCashlessATMItemList = New List(Of QBSDKHelper.ItemPayment)
        qbPaymentOffsetItemList = New List(Of QBSDKHelper.ItemOtherCharge)
        qbDebitOffsetItemList = New List(Of QBSDKHelper.ItemOtherCharge)
        qbCreditPaymentItemList = New List(Of QBSDKHelper.ItemPayment)

        qbSubtotalItemList = New List(Of QBSDKHelper.ItemSubtotal)
        qbDiscountItemList = New List(Of QBSDKHelper.ItemDiscount)
        qbReturnItemList = New List(Of QBSDKHelper.ItemOtherCharge)

        qbBillAPAccountList = New List(Of QBSDKHelper.Account)
        qbBillExciseCOGSAccountList = New List(Of QBSDKHelper.Account)
        qbBillShipHandleAccountList = New List(Of QBSDKHelper.Account)

        qbDropClearingAccountList = New List(Of QBSDKHelper.Account)

        qbNonInventoryItemList = New List(Of QBSDKHelper.ItemNonInventory)
        qbInvAssetAccountList = New List(Of QBSDKHelper.Account)
        qbCOGSAccountList = New List(Of QBSDKHelper.Account)

        qbCashDropAccountList = New List(Of QBSDKHelper.Account)
        qbInvAdjustAccountList = New List(Of QBSDKHelper.Account)
        qbVendorList = New List(Of QBSDKHelper.Vendor)
    End Sub

    ''' <summary>
    ''' Opens the current entity's QB file, fills the QB lists from it and binds the entity's combo
    ''' boxes to them with the entity's stored IDs selected. Without a file, or when the file cannot be
    ''' opened, the lists stay empty, each combo box holds only "&lt;Not Selected&gt;" and the map links
    ''' stay disabled. The connection is left open as the active QB file.
    ''' </summary>
    Private Sub UpdateQBControls()
        EmptyLists()
        ' A new connection object is made on each call, and connInfo, a shared field, is filled
        ' before Open. ResetEntity closes any earlier connection before calling this.
        qbconn = New QBSDKHelper.QBConnection
        lblQBFileStatus.ForeColor = Color.Red
        lblQBFileStatus.Text = "Not Connected"
        Try
            If Not String.IsNullOrEmpty(currentEntity.QBFullFileName) Then
                WaitCursor()
                lblQBFileStatus.Text = "Connecting to " & Path.GetFileName(currentEntity.QBFullFileName)
                lblQBFileStatus.Refresh()
                connInfo.UseCurrentOpenQBFile = useCurrentOpenQBFile
                connInfo.QbFileAndPath = currentEntity.QBFullFileName
                qbconn.Open(connInfo)
                ' The lists are read only when the connection checks as valid; otherwise they keep
                ' the empty lists from EmptyLists.
                If qbconn.isValidQBConnection(connInfo) Then
                    ' The file is marked active before the reads, so if a read fails CloseQBFile
                    ' still closes it on the next reset.
                    ActiveQBFileAndPath = currentEntity.QBFullFileName
                    lblQBFileStatus.ForeColor = Color.Green
                    lblQBFileStatus.Text = Path.GetFileName(ActiveQBFileAndPath)

                    qbCustomerList = GetCustomerList()
                    qbClassList = GetClassList()
                    qbSubtotalItemList = GetItemSubtotalList()
                    qbDiscountItemList = GetItemDiscountList()
                    qbItemOtherChargeList = GetItemOtherChargeList()
                    qbAllAccountList = GetAccountList()
                    qbVendorList = GetVendorList()
                    ' The combo boxes below get copies of these lists, so they can share them.
                    qbLoyaltyItemList = qbItemOtherChargeList
                    qbFeesItemList = qbItemOtherChargeList
                    qbCreditItemList = qbItemOtherChargeList
                    qbAdjustmentItemList = qbItemOtherChargeList
                    qbTotalSalesOffsetItemList = qbItemOtherChargeList
                    qbReturnItemList = qbItemOtherChargeList
                    qbBillExciseCOGSAccountList = qbAllAccountList
                    qbBillShipHandleAccountList = qbAllAccountList
                    qbDropClearingAccountList = qbAllAccountList
                    ' The AP list is read with an account type filter and holds only Accounts
                    ' Payable accounts, unlike the shared full account list.
                    qbBillAPAccountList = GetAccountList(Nothing, New List(Of QBSDKHelper.AccountType) From {QBSDKHelper.AccountType.AccountsPayable})
                    ' The map forms add their own "<Not Selected>" entry to the Friend lists, so each
                    ' of them is read on its own.
                    qbNonInventoryItemList = GetItemNonInventoryList()
                    qbInvAssetAccountList = GetAccountList(Nothing, New List(Of QBSDKHelper.AccountType) From {QBSDKHelper.AccountType.OtherCurrentAsset})
                    qbCOGSAccountList = GetAccountList(Nothing, New List(Of QBSDKHelper.AccountType) From {QBSDKHelper.AccountType.CostOfGoodsSold})
                    qbPaymentItemList = GetItemPaymentList()
                    qbPaymentOffsetItemList = GetItemOtherChargeList()
                    qbSalesTaxItemList = GetItemOtherChargeList()
                End If
            End If
        Catch ex As Exception
            lblQBFileStatus.Text = "Not Connected"
            MessageBox.Show("Error reading the QuickBooks lists of " & currentEntity.QBFullFileName & ":" & vbLf & vbLf & ex.Message, "QuickBooks File Error", MessageBoxButtons.OK)
        Finally
            ' NormalCursor runs on every path, including when no file name was set and WaitCursor
            ' was never called.
            NormalCursor()
        End Try

        ' The flag is saved and restored, so binding does not write the selections back into the
        ' entity.
        Dim saveInit As Boolean = initializing
        initializing = True
        ' Each box is bound to its list with the stored ListID; an ID missing from the new file
        ' selects "<Not Selected>".
        BindQBComboBox(cmbSalesRecCustomer, qbCustomerList, currentEntity.QBReceiptCustomerItemID)
        BindQBComboBox(cmbQBClass, qbClassList, currentEntity.QBClassID)
        BindQBComboBox(cmbSubtotalItem, qbSubtotalItemList, currentEntity.QBSubtotalItemID)
        BindQBComboBox(cmbLoyaltyItem, qbLoyaltyItemList, currentEntity.QBLoyaltyItemID)
        BindQBComboBox(cmbFeesItem, qbFeesItemList, currentEntity.QbFeesItemID)
        BindQBComboBox(cmbCreditItem, qbCreditItemList, currentEntity.QbCreditItemID)
        BindQBComboBox(cmbAdjustmentItem, qbAdjustmentItemList, currentEntity.QbAdjustmentItemID)
        BindQBComboBox(cmbTotalSalesOffestItem, qbTotalSalesOffsetItemList, currentEntity.QBTotalSalesOffsetItemID)
        BindQBComboBox(cmbDiscountItem, qbDiscountItemList, currentEntity.QBDiscountItemID)
        BindQBComboBox(cmbReturnItem, qbReturnItemList, currentEntity.QBReturnItemID)
        BindQBComboBox(cmbInvAssetAccount, qbInvAssetAccountList, currentEntity.QBInvAdjustInvAssetAccountID)
        BindQBComboBox(cmbCOGSAccount, qbCOGSAccountList, currentEntity.QBInvAdjustCOGSAccountID)
        ' The tabs of areas that are not processed are removed from the form, so their controls
        ' cannot be bound.
        If processingBills Then
            BindQBComboBox(cmbBillAPAccount, qbBillAPAccountList, currentEntity.QBBillAPAccountID)
            BindQBComboBox(cmbBillExciseCOGSAccount, qbBillExciseCOGSAccountList, currentEntity.QBBillExciseCOGSAccountID)
            BindQBComboBox(cmbBillShipHandleAccount, qbBillShipHandleAccountList, currentEntity.QBBillShipHandleAccountID)
            SetupVendorXrefGrid()
        End If
        If processingCashDrop Then
            BindQBComboBox(cmbDropClearingAccount, qbDropClearingAccountList, currentEntity.QBDropClearingAccountID)
        End If
        initializing = saveInit

        ' The map forms read the Friend lists, so they open only with a connected file.
        lnkMapProducts.Enabled = qbconn.isValidQBConnection(connInfo)
        lnkMapPayments.Enabled = lnkMapProducts.Enabled
        lnkMapTaxes.Enabled = lnkMapProducts.Enabled
    End Sub

    ''' <summary>
    ''' Binds a combo box to a copy of the QB list with a "&lt;Not Selected&gt;" entry first, the entry
    ''' ValidateEntity rejects, and selects the stored ListID. An ID that is not in the list selects the
    ''' "&lt;Not Selected&gt;" entry.
    ''' </summary>
    Private Sub BindQBComboBox(Of T As New)(comboBox As ComboBox, qbList As List(Of T), selectedID As String)
        ' The entry is held as Object, so ListID and Name are set late bound at run time; any T
        ' without both members fails here with a missing member error.
        Dim notSelected As Object = New T
        notSelected.ListID = ""
        notSelected.Name = "<Not Selected>"
        ' The list is copied before the entry is inserted, because several list fields point to
        ' one shared list and inserting into it would add a "<Not Selected>" entry per box.
        Dim comboList As New List(Of T)(qbList)
        comboList.Insert(0, notSelected)
        ClearComboBox(comboBox)
        ' DataSource is set before DisplayMember and ValueMember, and SelectedValue is set only
        ' after ValueMember names the ListID property.
        comboBox.DataSource = comboList
        comboBox.DisplayMember = "Name"
        comboBox.ValueMember = "ListID"
        ' A Nothing ID becomes "", which matches the "<Not Selected>" entry's ListID.
        comboBox.SelectedValue = If(selectedID, "")
        ' A value not found in the list leaves SelectedIndex at -1; for example a stored ID "X"
        ' missing from the file gives -1, which is then set to 0, the "<Not Selected>" entry.
        If comboBox.SelectedIndex < 0 Then comboBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Builds a new entity from the controls without touching currentEntity. Product, payment and
    ''' tax maps are not set here; ResetEntity copies them in after each call.
    ''' </summary>
    Private Function SetEntityFromEntry() As MeadowEntity
        Dim o As New MeadowEntity
        If String.IsNullOrEmpty(Me.lblEntityID.Text) Then
            o.Id = Nothing
        Else
            ' The label holds the Id as ResetEntity wrote it with ToString, so Parse reads back
            ' that GUID; any other text makes Parse throw.
            o.Id = Guid.Parse(Me.lblEntityID.Text)
        End If
        o.EntityName = Me.txtEntityName.Text.Trim
        o.PartialEntityData = True
        o.MeadowID = Me.txtMeadowID.Text.Trim
        o.MeadowAPIClientKey = Me.txtAPIClientKey.Text.Trim
        o.ExciseInCOGS = Me.cbExciseInCOGS.Checked
        ' SelectedValue is an Object converted to String; a box with no selection gives Nothing.
        o.QBFullFileName = Me.cmbEntityQBFile.SelectedValue
        o.QBClassID = Me.cmbQBClass.SelectedValue

        o.DebitRoundUp = Me.cbDebitRoundUp.Checked
        ' Empty or non-numeric text gives an interval of 0. CInt rounds fractions to the nearest
        ' even number, so "2.5" becomes 2.
        If String.IsNullOrEmpty(txtDebitRoundUpInterval.Text) Then
            o.DebitRoundUpInterval = 0
        Else
            o.DebitRoundUpInterval = CInt(Val(txtDebitRoundUpInterval.Text))
        End If

        o.ShowDiscount = Me.cbShowDiscount.Checked
        o.ShowReturn = Me.cbShowReturn.Checked
        o.DetailSalesCOGS = Me.cbDetailSalesCOGS.Checked

        ' Only the date part of each picker is kept, so a value such as 3:45 PM is stored as
        ' midnight of that day.
        o.ReceiptLastProcessed = Me.dtReceiptLastProcessed.Value.Date
        o.BillLastProcessed = Me.dtBillLastProcessed.Value.Date
        o.DropLastProcessed = Me.dtDropLastProcessed.Value.Date
        o.InvAdjustLastProcessed = Me.dtInvAdjustProcessed.Value.Date
        ' These boxes are bound by BindQBComboBox, so an unchosen box gives "" from the "<Not
        ' Selected>" entry.
        o.QBReceiptCustomerItemID = Me.cmbSalesRecCustomer.SelectedValue
        o.QBSubtotalItemID = Me.cmbSubtotalItem.SelectedValue
        o.QBLoyaltyItemID = Me.cmbLoyaltyItem.SelectedValue
        o.QbFeesItemID = Me.cmbFeesItem.SelectedValue
        o.QbCreditItemID = Me.cmbCreditItem.SelectedValue
        o.QbAdjustmentItemID = Me.cmbAdjustmentItem.SelectedValue
        o.QBTotalSalesOffsetItemID = Me.cmbTotalSalesOffestItem.SelectedValue

        ' With index -1 SelectedValue would be Nothing, so these guarded boxes store "" in that
        ' case.
        If Not (Me.cmbDiscountItem.SelectedIndex < 0) Then
            o.QBDiscountItemID = Me.cmbDiscountItem.SelectedValue
        Else
            o.QBDiscountItemID = ""
        End If

        If Not (Me.cmbReturnItem.SelectedIndex < 0) Then
            o.QBReturnItemID = Me.cmbReturnItem.SelectedValue
        Else
            o.QBReturnItemID = ""
        End If

        o.BreakoutAdultMedical = Me.cbBreakoutAdultMedical.Checked
        If Not (cmbGroupAdultMedicalBy.SelectedIndex < 0) Then
            ' The selected item itself is stored, not a ListID, since this box is not bound by
            ' BindQBComboBox.
            o.GroupAdultMedicalBy = Me.cmbGroupAdultMedicalBy.SelectedItem
        Else
            o.GroupAdultMedicalBy = ""
        End If


        If Not (Me.cmbInvAssetAccount.SelectedIndex < 0) Then
            o.QBInvAdjustInvAssetAccountID = Me.cmbInvAssetAccount.SelectedValue
        Else
            o.QBInvAdjustInvAssetAccountID = ""
        End If
        If Not (Me.cmbCOGSAccount.SelectedIndex < 0) Then
            o.QBInvAdjustCOGSAccountID = Me.cmbCOGSAccount.SelectedValue
        Else
            o.QBInvAdjustCOGSAccountID = ""
        End If

        ' Bill fields are read only when bills are processed, because their tab and controls are
        ' removed otherwise; unread fields keep the new entity's defaults.
        If processingBills Then
            o.QBBillAPAccountID = Me.cmbBillAPAccount.SelectedValue
            o.QBBillExciseCOGSAccountID = Me.cmbBillExciseCOGSAccount.SelectedValue
            o.QBBillShipHandleAccountID = Me.cmbBillShipHandleAccount.SelectedValue
            o.BillMeadowIDRefNum = Me.cbBillMeadowIDRefNum.Checked
            o.BillUseVendorMap = Me.cbBillUseVendorMap.Checked

            Dim vendorXRefs As New List(Of MeadowXref)
            For Each dRow As DataGridViewRow In Me.dgvVendorXref.Rows
                ' The grid's blank new row is skipped, so only entered rows become map entries.
                If Not (dRow.IsNewRow) Then
                    Dim d As New MeadowXref
                    d.MeadowValue = dRow.Cells(meadowVendorIdx).Value.ToString.Trim
                    d.QBListID = dRow.Cells(qbVendorIdx).Value.ToString
                    vendorXRefs.Add(d)
                End If
            Next
            ' Entries are sorted by upper-cased MeadowValue, so the order ignores case; for
            ' example "b", "A" becomes "A", "b". A list of zero or one entry is left as is.
            If vendorXRefs.Count > 1 Then vendorXRefs.Sort(Function(x, y) x.MeadowValue.ToUpper.CompareTo(y.MeadowValue.ToUpper))

            o.VendorXref = vendorXRefs
        End If

        ' The cash drop account and map are read only when cash drops are processed, as with the
        ' bill fields above.
        If processingCashDrop Then
            o.QBDropClearingAccountID = Me.cmbDropClearingAccount.SelectedValue
            Dim dropXRefs As New List(Of MeadowXref)
            For Each dRow As DataGridViewRow In Me.dgvDropXref.Rows
                If Not (dRow.IsNewRow) Then
                    Dim d As New MeadowXref
                    d.MeadowValue = dRow.Cells(meadowCashDropToFromIdx).Value.ToString.Trim
                    d.QBListID = dRow.Cells(qbCashDropAcctIdx).Value.ToString
                    dropXRefs.Add(d)
                End If
            Next
            If dropXRefs.Count > 1 Then dropXRefs.Sort(Function(x, y) x.MeadowValue.ToUpper.CompareTo(y.MeadowValue.ToUpper))

            o.CashDropXref = dropXRefs
        End If

        ' Only the reason map depends on this flag; the two inventory adjustment accounts above
        ' are read in every case.
        If processingInvAdjustment Then
            Dim adjXRefs As New List(Of MeadowXref)
            For Each dRow As DataGridViewRow In Me.dgvInvAdjustXref.Rows
                If Not (dRow.IsNewRow) Then
                    Dim d As New MeadowXref
                    d.MeadowValue = dRow.Cells(meadowInvAdjustReasonIdx).Value.ToString.Trim
                    d.QBListID = dRow.Cells(qbInvAdjustReasonAcctIdx).Value.ToString
                    adjXRefs.Add(d)
                End If
            Next
            If adjXRefs.Count > 1 Then adjXRefs.Sort(Function(x, y) x.MeadowValue.ToUpper.CompareTo(y.MeadowValue.ToUpper))
            o.InvAdjustXref = adjXRefs
        End If


        Return o
    End Function

    ''' <summary>
    ''' The row removed is the list box's selected one; ResetEntity enables this button only when an
    ''' entity is selected. The list box is rebound before ResetEntity, so the reset reads the
    ''' selection left after the removal.
    ''' </summary>
    Private Sub btnEntityDelete_Click(sender As Object, e As EventArgs) Handles btnEntityDelete.Click
        Me.entitySettingsList.RemoveAt(Me.lbEntity.SelectedIndex)
        ResetEntityListbox()
        ResetEntity()

    End Sub

    ''' <summary>
    ''' Puts the entity fields back to the stored values of the entity selected in the list, or to a
    ''' new empty entity when none is selected, and reopens its QB file. The initial and current entities
    ''' are then read back from the fields, so no change is pending.
    ''' </summary>
    Private Sub ResetEntity()
        ' With no selection the fields are filled from a new entity whose receipt and bill dates
        ' start at defaultProcessDate.
        Dim storedEntity As New MeadowEntity With {.ReceiptLastProcessed = defaultProcessDate, .BillLastProcessed = defaultProcessDate}
        ' This is the list's own entity object, not a copy; the comment further down covers why it
        ' is never edited.
        If lbEntity.SelectedIndex >= 0 Then storedEntity = entitySettingsList(lbEntity.SelectedIndex)

        ' The flag is raised while fields are set, so their change handlers treat the updates as
        ' loading, not editing.
        initializing = True
        If storedEntity.Id.HasValue Then
            lblEntityID.Text = storedEntity.Id.ToString
        Else
            lblEntityID.Text = ""
        End If
        txtEntityName.Text = storedEntity.EntityName
        txtMeadowID.Text = storedEntity.MeadowID
        txtAPIClientKey.Text = storedEntity.MeadowAPIClientKey
        cmbEntityQBFile.SelectedValue = If(storedEntity.QBFullFileName, "")
        ' These If calls turn a Nothing value into False before it reaches Checked.
        cbExciseInCOGS.Checked = If(storedEntity.ExciseInCOGS, False)
        cbDebitRoundUp.Checked = storedEntity.DebitRoundUp
        txtDebitRoundUpInterval.Text = storedEntity.DebitRoundUpInterval.ToString
        cbShowDiscount.Checked = If(storedEntity.ShowDiscount, False)
        cbShowReturn.Checked = If(storedEntity.ShowReturn, False)
        cbDetailSalesCOGS.Checked = storedEntity.DetailSalesCOGS
        cbBreakoutAdultMedical.Checked = If(storedEntity.BreakoutAdultMedical, False)
        dtReceiptLastProcessed.Value = storedEntity.ReceiptLastProcessed
        ' The bill controls are set only when their tab exists, as in SetEntityFromEntry.
        If processingBills Then
            dtBillLastProcessed.Value = storedEntity.BillLastProcessed
            cbBillMeadowIDRefNum.Checked = If(storedEntity.BillMeadowIDRefNum, False)
            cbBillUseVendorMap.Checked = If(storedEntity.BillUseVendorMap, False)
        End If
        ' The controls that follow the options are set as the options' handlers would set them.
        lblDebitRoundUpInterval.Visible = cbDebitRoundUp.Checked
        txtDebitRoundUpInterval.Visible = cbDebitRoundUp.Checked
        lblDiscountItem.Visible = cbShowDiscount.Checked
        cmbDiscountItem.Visible = cbShowDiscount.Checked
        lblReturnItem.Visible = cbShowReturn.Checked
        cmbReturnItem.Visible = cbShowReturn.Checked
        lblVendorXref.Visible = cbBillUseVendorMap.Checked
        dgvVendorXref.Visible = cbBillUseVendorMap.Checked
        initializing = False
        ' Runs after the flag is lowered, once the Meadow ID and key fields hold the stored
        ' values.
        UpdateMeadowTestButton()

        ' The stored entity itself is never edited. UpdateQBControls selects its IDs and vendor map,
        ' and both entities are then built from the fields with copies of its mappings.
        currentEntity = storedEntity
        ' An open file is closed first, because UpdateQBControls replaces qbconn with a new
        ' connection.
        If Not String.IsNullOrEmpty(ActiveQBFileAndPath) Then CloseQBFile()
        UpdateQBControls()
        ' Two separate calls give two distinct objects, so edits made to currentEntity do not
        ' alter initialEntity.
        initialEntity = SetEntityFromEntry()
        currentEntity = SetEntityFromEntry()
        For Each ent As MeadowEntity In {initialEntity, currentEntity}
            ' New lists are made for each entity, so a change to one entity's map list leaves the
            ' stored entity and the other entity unchanged.
            ent.ProductXref = New List(Of ProductXref)(storedEntity.ProductXref)
            ent.PaymentItemXref = New List(Of PaymentXref)(storedEntity.PaymentItemXref)
            ent.TaxItemXref = New List(Of MeadowXref)(storedEntity.TaxItemXref)
        Next

        ' The selected index is kept in lbEntityLastIndex; -1 means a new entity, which sets the
        ' button captions to Add and Clear.
        lbEntityLastIndex = lbEntity.SelectedIndex
        If lbEntityLastIndex >= 0 Then
            btnEntityAddUpdate.Text = "Update"
            btnEntityClear.Text = "Reset"
        Else
            btnEntityAddUpdate.Text = "Add"
            btnEntityClear.Text = "Clear"
        End If
        ' Add or Update needs a name, and Delete needs a selected entity.
        btnEntityAddUpdate.Enabled = Not String.IsNullOrEmpty(txtEntityName.Text)
        btnEntityDelete.Enabled = lbEntityLastIndex >= 0
    End Sub

    Private Sub ResetEntityListbox()
        ' The flag is raised so selection changes caused by rebinding are treated as loading, not
        ' as the user picking an entity.
        Me.initializing = True
        Me.lbEntity.DataSource = Nothing
        ' The DataSource is cleared first because List(Of T) raises no change events. Assigning
        ' the same list reference again would not make the list box re-read the removed or added
        ' entries.
        ' For the same reason the binding position is brought back within the list after a removal.
        CType(Me.BindingContext(Me.entitySettingsList), CurrencyManager).Refresh()
        Me.lbEntity.DataSource = Me.entitySettingsList
        ' The list box shows each entity's name and uses its Id as the value.
        Me.lbEntity.DisplayMember = "EntityName"
        Me.lbEntity.ValueMember = "Id"
        Me.initializing = False
    End Sub


End Class
