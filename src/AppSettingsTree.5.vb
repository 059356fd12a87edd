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
        lblQBFileStatus.ForeColor = Color.Red
        lblQBFileStatus.Text = "Closing Connection to " & Path.GetFileName(ActiveQBFileAndPath)
        ' The label is repainted now because the close below blocks the UI thread and the new text
        ' would not appear until it returns.
        lblQBFileStatus.Refresh()
        If Not (qbconn Is Nothing) Then
            Me.Cursor = Cursors.WaitCursor
            Me.UseWaitCursor = True
            ' DoEvents lets the wait cursor appear before the blocking Close call, and again lets
            ' the default cursor come back after it.
            Application.DoEvents()

            qbconn.Close()

            Me.UseWaitCursor = False
            Me.Cursor = Cursors.Default
            Application.DoEvents()
        End If

        ' The company reference and the active file path are cleared even when there was no open
        ' connection. Afterwards no file counts as active.
        qbComp = Nothing
        ActiveQBFileAndPath = ""
    End Sub

    Private Sub ClearComboBox(ByRef comboBox As ComboBox)
        If comboBox.DataSource Is Nothing Then
            comboBox.Items.Clear()
        Else
            ' Items cannot be changed while the combo box is bound to a DataSource, so the binding
            ' is dropped before the list is cleared.
            comboBox.DataSource = Nothing
            comboBox.Items.Add("")
            comboBox.Items.Clear()
        End If
    End Sub

    Private Sub EmptyLists()
        ' Each list is replaced with a new instance, not cleared. Anything still holding a
        ' previous list keeps its old contents.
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

        qbDropClearingAccountList = New List(Of QBSDKHelper.Account)

        qbNonInventoryItemList = New List(Of QBSDKHelper.ItemNonInventory)
        qbInvAssetAccountList = New List(Of QBSDKHelper.Account)
        qbCOGSAccountList = New List(Of QBSDKHelper.Account)

        qbCashDropAccountList = New List(Of QBSDKHelper.Account)
        qbInvAdjustAccountList = New List(Of QBSDKHelper.Account)
    End Sub

    Private Function SetEntityFromEntry() As MeadowEntity
        Dim o As New MeadowEntity
        ' An empty ID label marks a new entity. Any other text must be a valid GUID, or Guid.Parse
        ' throws FormatException.
        If String.IsNullOrEmpty(Me.lblEntityID.Text) Then
            o.Id = Nothing
        Else
            o.Id = Guid.Parse(Me.lblEntityID.Text)
        End If
        o.EntityName = Me.txtEntityName.Text.Trim
        ' The entity built here is flagged as partial data.
        o.PartialEntityData = True
        o.MeadowID = Me.txtMeadowID.Text.Trim
        o.MeadowAPIClientKey = Me.txtAPIClientKey.Text.Trim
        o.ExciseInCOGS = Me.cbExciseInCOGS.Checked
        o.QBFullFileName = Me.cmbEntityQBFile.SelectedValue
        o.QBClassID = Me.cmbQBClass.SelectedValue

        o.DebitRoundUp = Me.cbDebitRoundUp.Checked
        ' Empty text gives an interval of 0. Text with only spaces, or text that is not numeric,
        ' makes CInt throw. CInt rounds fractions to the nearest even number, so "2.5" becomes 2.
        If String.IsNullOrEmpty(txtDebitRoundUpInterval.Text) Then
            o.DebitRoundUpInterval = 0
        Else
            o.DebitRoundUpInterval = CInt(txtDebitRoundUpInterval.Text)
        End If

        o.ShowDiscount = Me.cbShowDiscount.Checked
        o.ShowReturn = Me.cbShowReturn.Checked
        o.DetailSalesCOGS = Me.cbDetailSalesCOGS.Checked

        ' Only the date part is kept. A picker value of 3:45 PM is stored as midnight of that day.
        o.ReceiptLastProcessed = Me.dtReceiptLastProcessed.Value.Date
        o.BillLastProcessed = Me.dtBillLastProcessed.Value.Date
        o.DropLastProcessed = Me.dtDropLastProcessed.Value.Date
        o.InvAdjustLastProcessed = Me.dtInvAdjustProcessed.Value.Date
        ' These combo boxes are stored without a SelectedIndex check. With nothing selected,
        ' SelectedValue is Nothing. The guarded combo boxes below store "" instead.
        o.QBReceiptCustomerItemID = Me.cmbSalesRecCustomer.SelectedValue
        o.QBSubtotalItemID = Me.cmbSubtotalItem.SelectedValue
        o.QBLoyaltyItemID = Me.cmbLoyaltyItem.SelectedValue
        o.QbFeesItemID = Me.cmbFeesItem.SelectedValue
        o.QbCreditItemID = Me.cmbCreditItem.SelectedValue
        o.QbAdjustmentItemID = Me.cmbAdjustmentItem.SelectedValue
        o.QBTotalSalesOffsetItemID = Me.cmbTotalSalesOffestItem.SelectedValue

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
            ' This stores the selected item itself, not a SelectedValue.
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

        ' Bill settings and the vendor map are filled in only while bills are being processed.
        ' Otherwise these properties keep the defaults of a new MeadowEntity.
        If processingBills Then
            o.QBBillAPAccountID = Me.cmbBillAPAccount.SelectedValue
            o.QBBillExciseCOGSAccountID = Me.cmbBillExciseCOGSAccount.SelectedValue
            o.QBBillShipHandleAccountID = Me.cmbBillShipHandleAccount.SelectedValue
            o.BillMeadowIDRefNum = Me.cbBillMeadowIDRefNum.Checked
            o.BillUseVendorMap = Me.cbBillUseVendorMap.Checked

            Dim vendorXRefs As New List(Of MeadowXref)
            For Each dRow As DataGridViewRow In Me.dgvVendorXref.Rows
                ' The grid's blank new-entry row is skipped. Every other row must have both cells
                ' filled, because a Nothing cell value makes ToString throw.
                If Not (dRow.IsNewRow) Then
                    Dim d As New MeadowXref
                    d.MeadowValue = dRow.Cells(meadowVendorIdx).Value.ToString.Trim
                    d.QBListID = dRow.Cells(qbVendorIdx).Value.ToString
                    vendorXRefs.Add(d)
                End If
            Next
            ' The sort compares upper-cased values, so "acme" and "ACME" sort together. A list
            ' with fewer than two entries is left as it is.
            If vendorXRefs.Count > 1 Then vendorXRefs.Sort(Function(x, y) x.MeadowValue.ToUpper.CompareTo(y.MeadowValue.ToUpper))

            o.VendorXref = vendorXRefs
        End If

        ' Cash drop settings are filled in only while cash drops are being processed, in the same
        ' way as the bill settings.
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

        ' The inventory adjustment map is filled in only while adjustments are being processed.
        ' Its rows must meet the same filled-cell rule as the vendor and cash drop rows.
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

    Private Sub btnEntityDelete_Click(sender As Object, e As EventArgs) Handles btnEntityDelete.Click
        ' An entity must be selected here. A SelectedIndex of -1 makes RemoveAt throw
        ' ArgumentOutOfRangeException. The list box is rebound before the entry fields are reset,
        ' so it never shows the removed entry.
        Me.entitySettingsList.RemoveAt(Me.lbEntity.SelectedIndex)
        ResetEntityListbox()
        ResetEntity()

    End Sub

    Private Sub ResetEntityListbox()
        ' The flag stays set while the list box is rebound, because rebinding fires selection
        ' events. Code that checks the flag can ignore those events.
        Me.initializing = True
        Me.lbEntity.DataSource = Nothing
        ' The DataSource is cleared first because List(Of T) raises no change events. Assigning
        ' the same list reference again would not make the list box re-read the removed or added
        ' entries.
        Me.lbEntity.DataSource = Me.entitySettingsList
        Me.lbEntity.DisplayMember = "EntityName"
        Me.lbEntity.ValueMember = "Id"
        Me.initializing = False
    End Sub


End Class
