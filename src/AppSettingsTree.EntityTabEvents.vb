' Keeps currentEntity in step with the entity and bill tab controls, and decides whether it
' differs from initialEntity before anything is saved. Most change handlers copy one control's
' value into currentEntity and do nothing while the initializing flag is set. When the entity
' panel fails focus validation, or the Add/Update button is pressed, panEntity_Validating compares
' the two objects: first field by field, then through each cross-reference list. If they differ,
' it asks whether to keep the changes. On Yes it validates, puts the entity into
' entitySettingsList, rebuilds the list box, resets the form and saves the settings. The vendor
' grid's rows are checked for blanks and duplicates before the grid's contents are copied back
' into currentEntity.
Imports QBDHelper

Partial Public Class AppSettingsTree
    Inherits System.Windows.Forms.Form

#Region "Events"

#Region "Entity Tab Events"

    ''' <summary>
    ''' Decides whether currentEntity differs from initialEntity and, if so, offers to keep the
    ''' edits. changesMade stays True only while every comparison so far matches. Any difference
    ''' turns it False, and a False value at the end is what raises the unsaved-changes prompt.
    ''' e.Cancel is set only when the user chooses Yes and validation then fails.
    ''' </summary>
    Private Sub panEntity_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles panEntity.Validating
        Dim changesMade = False
        Dim addUpdateType = ""

        ' The button caption picks the verb shown in the prompt, and it later decides whether the
        ' old list entry is removed.
        If btnEntityAddUpdate.Text = "Add" Then
            addUpdateType = "add"
        Else
            addUpdateType = "update"
        End If

        'objects to compare...
        Dim exclusionList As New List(Of String)
        ' The six cross-reference lists are left out of the field-by-field comparison and checked
        ' one by one below.
        exclusionList.Add("ProductXref")
        exclusionList.Add("PaymentItemXref")
        exclusionList.Add("TaxItemXref")
        exclusionList.Add("VendorXref")
        exclusionList.Add("CashDropXref")
        exclusionList.Add("InvAdjustXref")
        ' The result here is the starting point: True means the non-list fields all match.
        changesMade = AppMethodHelper.CompareObjects(initialEntity, currentEntity, exclusionList)

        'now compare the cross reference items.  Do each for proper cast while working with the same instance (won't compare if objects are c3ast as list of objects.

        If changesMade Then
            ' Three cases are possible. If both lists are Nothing, the earlier result stands. If
            ' only one is Nothing, that counts as a difference only when the other list holds
            ' items, so Nothing against an empty list still matches. If both exist, the counts and
            ' then the items pair by pair must match.
            If initialEntity.ProductXref Is Nothing AndAlso currentEntity.ProductXref Is Nothing Then
                'will stay with the previous object comparison
            ElseIf initialEntity.ProductXref Is Nothing Or currentEntity.ProductXref Is Nothing Then
                'this means that some changes were made at some point and we would see the cross reference items eg. hideproduct
                If initialEntity.ProductXref Is Nothing Then
                    ' For example, initial Nothing against current with 2 items is a difference,
                    ' while initial Nothing against current with 0 items is not.
                    If currentEntity.ProductXref.Count > 0 Then
                        changesMade = False
                    End If
                Else
                    'here, the current cross ref is nothing...we should see initial items.
                    If initialEntity.ProductXref.Count > 0 Then
                        changesMade = False
                    End If
                End If
            Else
                'if the count is different, definitely there was a change made
                If Not initialEntity.ProductXref.Count = currentEntity.ProductXref.Count Then
                    ' Differing counts settle the question without looking at the items.
                    changesMade = False
                Else
                    Dim initialList = initialEntity.ProductXref
                    ' Both lists are ordered by trimmed, upper-cased MeadowValue, so the same
                    ' items in a different order still pair up. For example, "b " and "A" both end
                    ' up in the order A, b.
                    initialList.Sort(Function(x, y) x.MeadowValue.Trim.ToUpper().CompareTo(y.MeadowValue.Trim.ToUpper()))

                    Dim currentList = currentEntity.ProductXref
                    currentList.Sort(Function(x, y) x.MeadowValue.Trim.ToUpper().CompareTo(y.MeadowValue.Trim.ToUpper()))

                    ' The counts are equal here, so each index exists in both lists. The loop
                    ' stops at the first pair that differs.
                    For idx = 0 To initialList.Count - 1
                        changesMade = AppMethodHelper.CompareObjects(initialList(idx), currentList(idx), Nothing)
                        If Not changesMade Then
                            Exit For
                        End If
                    Next
                End If
            End If
        End If


        ' Same check for PaymentItemXref. It is skipped once an earlier check has already found a
        ' difference.
        If changesMade Then
            If initialEntity.PaymentItemXref Is Nothing AndAlso currentEntity.PaymentItemXref Is Nothing Then
                'will stay with the previous object comparison
            ElseIf initialEntity.PaymentItemXref Is Nothing Or currentEntity.PaymentItemXref Is Nothing Then
                'this means that some changes were made at some point and we would see the cross reference items eg. hideproduct
                If initialEntity.PaymentItemXref Is Nothing Then
                    If currentEntity.PaymentItemXref.Count > 0 Then
                        changesMade = False
                    End If
                Else
                    'here, the current cross ref is nothing...we should see initial items.
                    If initialEntity.PaymentItemXref.Count > 0 Then
                        changesMade = False
                    End If
                End If
            Else
                'if the count is different, definitely there was a change made
                If Not initialEntity.PaymentItemXref.Count = currentEntity.PaymentItemXref.Count Then
                    changesMade = False
                Else
                    Dim initialList = initialEntity.PaymentItemXref
                    initialList.Sort(Function(x, y) x.MeadowValue.Trim.ToUpper().CompareTo(y.MeadowValue.Trim.ToUpper()))

                    Dim currentList = currentEntity.PaymentItemXref
                    currentList.Sort(Function(x, y) x.MeadowValue.Trim.ToUpper().CompareTo(y.MeadowValue.Trim.ToUpper()))

                    For idx = 0 To initialList.Count - 1
                        changesMade = AppMethodHelper.CompareObjects(initialList(idx), currentList(idx), Nothing)
                        If Not changesMade Then
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        ' Same check for TaxItemXref, run only while nothing has differed yet.
        If changesMade Then
            If initialEntity.TaxItemXref Is Nothing AndAlso currentEntity.TaxItemXref Is Nothing Then
                'will stay with the previous object comparison
            ElseIf initialEntity.TaxItemXref Is Nothing Or currentEntity.TaxItemXref Is Nothing Then
                'this means that some changes were made at some point and we would see the cross reference items eg. hideproduct
                If initialEntity.TaxItemXref Is Nothing Then
                    If currentEntity.TaxItemXref.Count > 0 Then
                        changesMade = False
                    End If
                Else
                    'here, the current cross ref is nothing...we should see initial items.
                    If initialEntity.TaxItemXref.Count > 0 Then
                        changesMade = False
                    End If
                End If
            Else
                'if the count is different, definitely there was a change made
                If Not initialEntity.TaxItemXref.Count = currentEntity.TaxItemXref.Count Then
                    changesMade = False
                Else
                    Dim initialList = initialEntity.TaxItemXref
                    initialList.Sort(Function(x, y) x.MeadowValue.Trim.ToUpper().CompareTo(y.MeadowValue.Trim.ToUpper()))

                    Dim currentList = currentEntity.TaxItemXref
                    currentList.Sort(Function(x, y) x.MeadowValue.Trim.ToUpper().CompareTo(y.MeadowValue.Trim.ToUpper()))

                    For idx = 0 To initialList.Count - 1
                        changesMade = AppMethodHelper.CompareObjects(initialList(idx), currentList(idx), Nothing)
                        If Not changesMade Then
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        ' Same check for VendorXref, which the vendor grid's Validated handler rebuilds.
        If changesMade Then
            If initialEntity.VendorXref Is Nothing AndAlso currentEntity.VendorXref Is Nothing Then
                'will stay with the previous object comparison
            ElseIf initialEntity.VendorXref Is Nothing Or currentEntity.VendorXref Is Nothing Then
                'this means that some changes were made at some point and we would see the cross reference items eg. hideproduct
                If initialEntity.VendorXref Is Nothing Then
                    If currentEntity.VendorXref.Count > 0 Then
                        changesMade = False
                    End If
                Else
                    'here, the current cross ref is nothing...we should see initial items.
                    If initialEntity.VendorXref.Count > 0 Then
                        changesMade = False
                    End If
                End If
            Else
                'if the count is different, definitely there was a change made
                If Not initialEntity.VendorXref.Count = currentEntity.VendorXref.Count Then
                    changesMade = False
                Else
                    Dim initialList = initialEntity.VendorXref
                    initialList.Sort(Function(x, y) x.MeadowValue.Trim.ToUpper().CompareTo(y.MeadowValue.Trim.ToUpper()))

                    Dim currentList = currentEntity.VendorXref
                    currentList.Sort(Function(x, y) x.MeadowValue.Trim.ToUpper().CompareTo(y.MeadowValue.Trim.ToUpper()))

                    For idx = 0 To initialList.Count - 1
                        changesMade = AppMethodHelper.CompareObjects(initialList(idx), currentList(idx), Nothing)
                        If Not changesMade Then
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        ' Same check for CashDropXref.
        If changesMade Then
            If initialEntity.CashDropXref Is Nothing AndAlso currentEntity.CashDropXref Is Nothing Then
                'will stay with the previous object comparison
            ElseIf initialEntity.CashDropXref Is Nothing Or currentEntity.CashDropXref Is Nothing Then
                'this means that some changes were made at some point and we would see the cross reference items eg. hideproduct
                If initialEntity.CashDropXref Is Nothing Then
                    If currentEntity.CashDropXref.Count > 0 Then
                        changesMade = False
                    End If
                Else
                    'here, the current cross ref is nothing...we should see initial items.
                    If initialEntity.CashDropXref.Count > 0 Then
                        changesMade = False
                    End If
                End If
            Else
                'if the count is different, definitely there was a change made
                If Not initialEntity.CashDropXref.Count = currentEntity.CashDropXref.Count Then
                    changesMade = False
                Else
                    Dim initialList = initialEntity.CashDropXref
                    initialList.Sort(Function(x, y) x.MeadowValue.Trim.ToUpper().CompareTo(y.MeadowValue.Trim.ToUpper()))

                    Dim currentList = currentEntity.CashDropXref
                    currentList.Sort(Function(x, y) x.MeadowValue.Trim.ToUpper().CompareTo(y.MeadowValue.Trim.ToUpper()))

                    For idx = 0 To initialList.Count - 1
                        changesMade = AppMethodHelper.CompareObjects(initialList(idx), currentList(idx), Nothing)
                        If Not changesMade Then
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        ' Same check for InvAdjustXref, the last list compared before the prompt.
        If changesMade Then
            If initialEntity.InvAdjustXref Is Nothing AndAlso currentEntity.InvAdjustXref Is Nothing Then
                'will stay with the previous object comparison
            ElseIf initialEntity.InvAdjustXref Is Nothing Or currentEntity.InvAdjustXref Is Nothing Then
                'this means that some changes were made at some point and we would see the cross reference items eg. hideproduct
                If initialEntity.InvAdjustXref Is Nothing Then
                    If currentEntity.InvAdjustXref.Count > 0 Then
                        changesMade = False
                    End If
                Else
                    'here, the current cross ref is nothing...we should see initial items.
                    If initialEntity.InvAdjustXref.Count > 0 Then
                        changesMade = False
                    End If
                End If
            Else
                'if the count is different, definitely there was a change made
                If Not initialEntity.InvAdjustXref.Count = currentEntity.InvAdjustXref.Count Then
                    changesMade = False
                Else
                    Dim initialList = initialEntity.InvAdjustXref
                    initialList.Sort(Function(x, y) x.MeadowValue.Trim.ToUpper().CompareTo(y.MeadowValue.Trim.ToUpper()))

                    Dim currentList = currentEntity.InvAdjustXref
                    currentList.Sort(Function(x, y) x.MeadowValue.Trim.ToUpper().CompareTo(y.MeadowValue.Trim.ToUpper()))

                    For idx = 0 To initialList.Count - 1
                        changesMade = AppMethodHelper.CompareObjects(initialList(idx), currentList(idx), Nothing)
                        If Not changesMade Then
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        ' Reached with changesMade False only when some comparison above found a difference.
        If Not changesMade Then
            Dim result = MessageBox.Show("Entity changes have been made. Do you want to " & addUpdateType & "  the changes?", "Unsaved changes", MessageBoxButtons.YesNo)
            If result = Windows.Forms.DialogResult.Yes Then

                'validate now
                Dim outMsg = ValidateSettings("Entity")

                ' An empty message from ValidateSettings means the entity passed validation.
                If String.IsNullOrEmpty(outMsg) Then
                    'add to the entity list. 
                    If btnEntityAddUpdate.Text = "Update" Then
                        ' Update removes the old entry at the list box's selected position, so
                        ' that position has to line up with entitySettingsList. The sort by
                        ' EntityName below keeps that list in a fixed order before the list box is
                        ' rebuilt.
                        entitySettingsList.RemoveAt(lbEntity.SelectedIndex)
                    End If

                    ' A new entity, or one whose Id is Nothing or an empty Guid, gets a fresh Guid
                    ' before it is stored.
                    If currentEntity.Id Is Nothing OrElse currentEntity.Id = Guid.Empty Then
                        currentEntity.Id = Guid.NewGuid()
                    End If
                    currentEntity.PartialEntityData = False
                    entitySettingsList.Add(currentEntity)
                    entitySettingsList.Sort(Function(x, y) x.EntityName.CompareTo(y.EntityName))

                    ' The list box is rebuilt and the form reset before SaveSettings runs, so the
                    ' saved list already contains the new or updated entity.
                    ResetEntityListbox()
                    ResetEntity()

                    SaveSettings()
                Else
                    MessageBox.Show("Please correct the following validation issues:" & vbLf & vbLf & outMsg)
                    ' Cancelling keeps focus in the panel so the user can correct the fields.
                    e.Cancel = True
                End If
            Else
                'get rid of changes...
                ResetEntity()
            End If
        End If
    End Sub

    Private Sub btnEntityAddUpdate_Click(sender As Object, e As System.EventArgs) Handles btnEntityAddUpdate.Click
        ' The button stays inside the panel, so the panel's add/update path is run here.
        panEntity_Validating(sender, New System.ComponentModel.CancelEventArgs())
    End Sub

    Private Sub btnEntityClear_Click(sender As Object, e As System.EventArgs) Handles btnEntityClear.Click
        ' Clear empties the fields for a new entity, and Reset restores the selected entity.
        ResetEntity()
    End Sub

    Private Sub lbEntity_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lbEntity.SelectedIndexChanged
        ' Selecting another entity reloads the form. During initializing the selection change is
        ' ignored.
        If Not initializing Then
            ResetEntity()
        End If
    End Sub

    Private Sub txtEntityName_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtEntityName.TextChanged
        If Not initializing Then
            ' The name is stored trimmed, so surrounding spaces never reach the entity.
            currentEntity.EntityName = txtEntityName.Text.Trim
            ' An entity needs a name before it can be added or updated.
            btnEntityAddUpdate.Enabled = Not String.IsNullOrEmpty(txtEntityName.Text.Trim)
        End If
    End Sub

    ''' <summary>
    ''' A blank box fails TryParse, so unlike the round-up interval a Meadow ID is mandatory. For
    ''' example, "0" is rejected as too small and "abc" as not an integer.
    ''' </summary>
    Private Sub txtMeadowID_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtMeadowID.Validating
        Dim mID = 0
        If Integer.TryParse(txtMeadowID.Text.Trim, mID) Then
            If mID < 1 Then
                MessageBox.Show("The Meadow ID must be greater than 0", "Invalid Meadow ID", MessageBoxButtons.OK)
                e.Cancel = True
            End If
        Else
            MessageBox.Show("The Meadow ID must be an integer", "Invalid Meadow ID", MessageBoxButtons.OK)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' WinForms raises Validated only after Validating was not cancelled, so the text here already
    ''' parses. For example, " 007 " is rewritten as "7" before being stored.
    ''' </summary>
    Private Sub txtMeadowID_Validated(sender As Object, e As System.EventArgs) Handles txtMeadowID.Validated
        If Not String.IsNullOrEmpty(txtMeadowID.Text.Trim()) Then
            txtMeadowID.Text = CInt(txtMeadowID.Text).ToString
        End If
        ' The ID is stored as the normalized text, and this handler runs even while initializing.
        currentEntity.MeadowID = txtMeadowID.Text
    End Sub

    Private Sub txtAPIClientKey_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtAPIClientKey.TextChanged
        If Not initializing Then
            currentEntity.MeadowAPIClientKey = txtAPIClientKey.Text.Trim
        End If

        ' Runs outside the initializing guard, so the test button's visibility is refreshed on
        ' every key change.
        UpdateMeadowTestButton()
    End Sub

    ''' <summary>
    ''' While initializing the test button is always shown. Otherwise it is shown only when the API
    ''' client key box holds non-blank text.
    ''' </summary>
    Private Sub UpdateMeadowTestButton()
        Dim makeVisible = True
        If Not initializing Then
            If String.IsNullOrEmpty(txtAPIClientKey.Text.Trim()) Then makeVisible = False
        End If


        If makeVisible Then
            btnTestAPIConnection.Visible = True
        Else
            btnTestAPIConnection.Visible = False
        End If
    End Sub

    Private Sub cbExciseInCOGS_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbExciseInCOGS.CheckedChanged
        If Not initializing Then
            currentEntity.ExciseInCOGS = cbExciseInCOGS.Checked
        End If
    End Sub

    ''' <summary>
    ''' Switching files closes the currently active QuickBooks file first when it differs from the
    ''' new choice and one is active, and the status label is set to Not Connected.
    ''' </summary>
    Private Sub cmbEntityQBFile_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbEntityQBFile.SelectedIndexChanged
        If Not initializing Then
            currentEntity.QBFullFileName = cmbEntityQBFile.SelectedValue
            If Not currentEntity.QBFullFileName.Equals(AppMethodHelper.ActiveQBFileAndPath) Then
                If Not String.IsNullOrEmpty(AppMethodHelper.ActiveQBFileAndPath) Then
                    CloseQBFile()

                    lblQBFileStatus.Text = "Not Connected"
                    lblQBFileStatus.Refresh()
                End If
            End If

            ' The controls are updated before the active path is recorded. That path is read back
            ' from the connection, not copied from the combo box.
            UpdateQBControls()
            'make the new QB file active
            AppMethodHelper.ActiveQBFileAndPath = AppMethodHelper.qbconn.CurrentQBCompanyFileName()
        End If
    End Sub

    Private Sub cmbQBClass_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbQBClass.SelectedIndexChanged
        If Not initializing Then
            ' This and the similar combo handlers below store SelectedValue directly as the
            ' entity's ID.
            currentEntity.QBClassID = cmbQBClass.SelectedValue
        End If
    End Sub


    Private Sub dtReceiptLastProcessed_ValueChanged(sender As System.Object, e As System.EventArgs) Handles dtReceiptLastProcessed.ValueChanged
        If Not initializing Then
            ' Only the date part is kept, so a value picked at 3:45 PM is stored as midnight of
            ' the same day. The other three date handlers below do the same.
            currentEntity.ReceiptLastProcessed = dtReceiptLastProcessed.Value.Date
        End If
    End Sub

    Private Sub dtBillLastProcessed_ValueChanged(sender As System.Object, e As System.EventArgs) Handles dtBillLastProcessed.ValueChanged
        If Not initializing Then
            currentEntity.BillLastProcessed = dtBillLastProcessed.Value.Date

        End If
    End Sub

    Private Sub dtDropLastProcessed_ValueChanged(sender As System.Object, e As System.EventArgs) Handles dtDropLastProcessed.ValueChanged
        If Not initializing Then
            currentEntity.DropLastProcessed = dtDropLastProcessed.Value.Date
        End If
    End Sub

    Private Sub dtInvAdjustProcessed_ValueChanged(sender As System.Object, e As System.EventArgs) Handles dtInvAdjustProcessed.ValueChanged
        If Not initializing Then
            currentEntity.InvAdjustLastProcessed = dtInvAdjustProcessed.Value.Date
        End If
    End Sub

    Private Sub cmbSalesRecCustomer_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbSalesRecCustomer.SelectedIndexChanged
        If Not initializing Then
            ' Stores the customer combo's SelectedValue as the receipt customer ID.
            currentEntity.QBReceiptCustomerItemID = cmbSalesRecCustomer.SelectedValue
        End If
    End Sub

    Private Sub cmbSubtotalItem_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbSubtotalItem.SelectedIndexChanged
        If Not initializing Then
            currentEntity.QBSubtotalItemID = cmbSubtotalItem.SelectedValue
        End If
    End Sub

    Private Sub cmbLoyaltyItem_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbLoyaltyItem.SelectedIndexChanged
        If Not initializing Then
            currentEntity.QBLoyaltyItemID = cmbLoyaltyItem.SelectedValue
        End If
    End Sub

    Private Sub cmbFeesItem_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbFeesItem.SelectedIndexChanged
        If Not initializing Then
            currentEntity.QbFeesItemID = cmbFeesItem.SelectedValue
        End If
    End Sub

    Private Sub cmbCreditItem_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbCreditItem.SelectedIndexChanged
        If Not initializing Then
            currentEntity.QbCreditItemID = cmbCreditItem.SelectedValue
        End If
    End Sub

    Private Sub cmbAdjustmentItem_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbAdjustmentItem.SelectedIndexChanged
        If Not initializing Then
            currentEntity.QbAdjustmentItemID = cmbAdjustmentItem.SelectedValue
        End If
    End Sub

    Private Sub cmbTotalSalesOffestItem_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbTotalSalesOffestItem.SelectedIndexChanged
        If Not initializing Then
            currentEntity.QBTotalSalesOffsetItemID = cmbTotalSalesOffestItem.SelectedValue
        End If
    End Sub

    ''' <summary>
    ''' Unchecking clears the interval both in the box and on the entity (to 0). The label and box
    ''' are shown only while round-up is on.
    ''' </summary>
    Private Sub cbDebitRoundUp_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbDebitRoundUp.CheckedChanged
        If Not initializing Then
            If Not cbDebitRoundUp.Checked Then
                txtDebitRoundUpInterval.Text = ""
                currentEntity.DebitRoundUpInterval = 0
            End If
            currentEntity.DebitRoundUp = cbDebitRoundUp.Checked
            lblDebitRoundUpInterval.Visible = cbDebitRoundUp.Checked
            txtDebitRoundUpInterval.Visible = cbDebitRoundUp.Checked
        End If
    End Sub

    ''' <summary>
    ''' Blank text is allowed here and becomes 0 in the Validated handler. Non-blank text must be an
    ''' integer of at least 1.
    ''' </summary>
    Private Sub txtDebitRoundUpInterval_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtDebitRoundUpInterval.Validating
        Dim mID = 0
        If Not String.IsNullOrEmpty(txtDebitRoundUpInterval.Text.Trim) Then
            If Integer.TryParse(txtDebitRoundUpInterval.Text.Trim, mID) Then
                If mID < 1 Then
                    MessageBox.Show("The Debit Round Up Interval must be greater than 0", "Invalid Debit Round Up", MessageBoxButtons.OK)
                    e.Cancel = True
                End If
            Else
                MessageBox.Show("The Debit Round Up Interval must be an integer", "Invalid Debit Round Up", MessageBoxButtons.OK)
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' For example, "05" becomes "5" and is stored as 5, while blank becomes "0" and is stored as
    ''' 0.
    ''' </summary>
    Private Sub txtDebitRoundUpInterval_Validated(sender As Object, e As System.EventArgs) Handles txtDebitRoundUpInterval.Validated
        If Not String.IsNullOrEmpty(txtDebitRoundUpInterval.Text.Trim) Then
            txtDebitRoundUpInterval.Text = CInt(txtDebitRoundUpInterval.Text).ToString
        Else
            txtDebitRoundUpInterval.Text = "0"
        End If
        currentEntity.DebitRoundUpInterval = CInt(txtDebitRoundUpInterval.Text)
    End Sub

    Private Sub cbShowDiscount_CheckedChanged(sender As Object, e As System.EventArgs) Handles cbShowDiscount.CheckedChanged
        If Not initializing Then
            ' With no discount items available, a check is undone at once. Setting Checked to
            ' False raises this handler again, which runs the unchecked path.
            If qbDiscountItemList.Count = 0 And cbShowDiscount.Checked Then
                cbShowDiscount.Checked = False
                MessageBox.Show("Discounts cannot be shown." & vbLf & "QuickBooks does not have an active Discount item.", "Show Discounts", MessageBoxButtons.OK)
            End If

            If Not cbShowDiscount.Checked Then
                ' Setting the index raises the combo's own handler, which stores the new
                ' SelectedValue. The next line then overwrites it, so the ID ends up empty.
                cmbDiscountItem.SelectedIndex = 0
                currentEntity.QBDiscountItemID = ""
            End If

            currentEntity.ShowDiscount = cbShowDiscount.Checked
            lblDiscountItem.Visible = cbShowDiscount.Checked
            cmbDiscountItem.Visible = cbShowDiscount.Checked

        End If
    End Sub

    ''' <summary>
    ''' A negative index (nothing selected) stores an empty ID instead of reading SelectedValue.
    ''' </summary>
    Private Sub cmbDiscountItem_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbDiscountItem.SelectedIndexChanged
        If Not initializing Then
            If Not cmbDiscountItem.SelectedIndex < 0 Then
                currentEntity.QBDiscountItemID = cmbDiscountItem.SelectedValue
            Else
                currentEntity.QBDiscountItemID = ""
            End If
        End If
    End Sub
    Private Sub cbShowReturn_CheckedChanged(sender As Object, e As System.EventArgs) Handles cbShowReturn.CheckedChanged
        If Not initializing Then
            ' Same rule as discounts: with no return items available, the box can't stay checked.
            If qbReturnItemList.Count = 0 And cbShowReturn.Checked Then
                cbShowReturn.Checked = False
                MessageBox.Show("Returns cannot be shown." & vbLf & "QuickBooks does not have an active Other Charge item.", "Show Returns", MessageBoxButtons.OK)
            End If

            If Not cbShowReturn.Checked Then
                ' As with discounts, the combo handler fires first and the empty ID assigned next
                ' wins.
                cmbReturnItem.SelectedIndex = 0
                currentEntity.QBReturnItemID = ""
            End If

            currentEntity.ShowReturn = cbShowReturn.Checked
            lblReturnItem.Visible = cbShowReturn.Checked
            cmbReturnItem.Visible = cbShowReturn.Checked
        End If
    End Sub

    Private Sub cbDetailSalesCOGS_CheckedChanged(sender As Object, e As System.EventArgs) Handles cbDetailSalesCOGS.CheckedChanged
        If Not initializing Then
            currentEntity.DetailSalesCOGS = cbDetailSalesCOGS.Checked
            cmbInvAssetAccount.Enabled = False
        End If


        ' These two lines run even while initializing, so both account combos are disabled exactly
        ' when detail sales COGS is checked, including when an entity is loaded.
        cmbInvAssetAccount.Enabled = Not cbDetailSalesCOGS.Checked
        cmbCOGSAccount.Enabled = Not cbDetailSalesCOGS.Checked

    End Sub

    Private Sub cbBreakoutAdultMedical_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbBreakoutAdultMedical.CheckedChanged
        If Not initializing Then
            If Not cbBreakoutAdultMedical.Checked Then
                ' Clearing the selection raises the group-by handler before the empty string is
                ' assigned, so the entity ends with "".
                cmbGroupAdultMedicalBy.SelectedIndex = -1
                currentEntity.GroupAdultMedicalBy = ""
            End If
            currentEntity.BreakoutAdultMedical = cbBreakoutAdultMedical.Checked
            lblMedicalGroupBy.Visible = cbBreakoutAdultMedical.Checked
            cmbGroupAdultMedicalBy.Visible = cbBreakoutAdultMedical.Checked
        End If
    End Sub

    Private Sub cmbGroupAdultMedicalBy_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbGroupAdultMedicalBy.SelectedIndexChanged
        If Not initializing Then
            ' Stores the selected item itself rather than a SelectedValue, unlike the other
            ' combos.
            currentEntity.GroupAdultMedicalBy = cmbGroupAdultMedicalBy.SelectedItem
        End If
    End Sub
    Private Sub cmbReturnItem_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbReturnItem.SelectedIndexChanged
        If Not initializing Then
            If Not cmbReturnItem.SelectedIndex < 0 Then
                currentEntity.QBReturnItemID = cmbReturnItem.SelectedValue
            Else
                currentEntity.QBReturnItemID = ""
            End If
        End If
    End Sub

#End Region

#Region "Bill Settings Tab"

    Private Sub cmbBillAPAccount_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbBillAPAccount.SelectedIndexChanged
        If Not initializing Then
            ' Bill tab handlers follow the same pattern: store the combo's SelectedValue unless
            ' initializing.
            currentEntity.QBBillAPAccountID = cmbBillAPAccount.SelectedValue
        End If
    End Sub

    Private Sub cmbBillExciseCOGSAccount_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbBillExciseCOGSAccount.SelectedIndexChanged
        If Not initializing Then
            currentEntity.QBBillExciseCOGSAccountID = cmbBillExciseCOGSAccount.SelectedValue
        End If
    End Sub

    Private Sub cmbBillShipHandleAccount_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbBillShipHandleAccount.SelectedIndexChanged
        If Not initializing Then
            currentEntity.QBBillShipHandleAccountID = cmbBillShipHandleAccount.SelectedValue
        End If
    End Sub

    Private Sub cbBillMeadowIDRefNum_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbBillMeadowIDRefNum.CheckedChanged
        If Not initializing Then
            currentEntity.BillMeadowIDRefNum = cbBillMeadowIDRefNum.Checked
        End If
    End Sub

    ''' <summary>
    ''' The vendor grid and its label are shown only while the vendor map is in use.
    ''' </summary>
    Private Sub cbBillUseVendorMap_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cbBillUseVendorMap.CheckedChanged
        If Not initializing Then
            currentEntity.BillUseVendorMap = cbBillUseVendorMap.Checked

            lblVendorXref.Visible = cbBillUseVendorMap.Checked
            dgvVendorXref.Visible = cbBillUseVendorMap.Checked

        End If
    End Sub
    ''' <summary>
    ''' Checks a finished row before the grid accepts it, and skips the blank new-row placeholder.
    ''' Both the Meadow and QuickBooks vendors must be filled in. The Meadow vendor must also be
    ''' unique, compared trimmed and upper-cased, so " acme " and "ACME" collide.
    ''' </summary>
    Private Sub dgvVendorXref_RowValidating(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvVendorXref.RowValidating
        If Not initializing Then
            If Not dgvVendorXref.Rows(e.RowIndex).IsNewRow Then
                ' The Meadow vendor is read from the displayed FormattedValue, and the QuickBooks
                ' vendor from the cell's Value.
                Dim selectedMeadowVendor = dgvVendorXref.Rows(e.RowIndex).Cells(meadowVendorIdx).FormattedValue.ToString().Trim().ToUpper()
                Dim selectedQBVendor = ""
                If Not dgvVendorXref.Rows(e.RowIndex).Cells(qbVendorIdx).Value Is Nothing Then
                    selectedQBVendor = dgvVendorXref.Rows(e.RowIndex).Cells(qbVendorIdx).Value.ToString().Trim().ToUpper()
                End If


                ' If both are blank, only the Meadow vendor message is shown.
                If (String.IsNullOrEmpty(selectedMeadowVendor) Or String.IsNullOrEmpty(selectedQBVendor)) Then
                    If String.IsNullOrEmpty(selectedMeadowVendor) Then
                        MessageBox.Show("The Meadow Vendor cannot be blank")
                    Else
                        MessageBox.Show("Please select a QuickBooks Vendor")
                    End If
                    e.Cancel = True
                Else
                    'now compare to entries prior to this one.
                    Dim idx = 0
                    ' Every other non-new row is checked, including rows below this one. idx
                    ' tracks row positions so the row being validated is skipped.
                    For Each row As DataGridViewRow In dgvVendorXref.Rows
                        If Not row.IsNewRow And
                            Not e.RowIndex = idx Then 'if we ae not considering this row(prevents an Exception when the ID combobox is filled.
                            If row.Cells(meadowVendorIdx).FormattedValue.ToString().Trim().ToUpper() = selectedMeadowVendor Then
                                MessageBox.Show("Meadow Vendor '" & row.Cells(meadowVendorIdx).FormattedValue.ToString().Trim() & "' is already in the cross reference table.")
                                e.Cancel = True
                            End If
                        End If
                        idx += 1
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub dgvVendorXref_Validated(sender As Object, e As System.EventArgs) Handles dgvVendorXref.Validated
        If Not initializing Then
            ' Replaces the entity's vendor list with what RefreshVendorXref builds once the grid
            ' has passed validation.
            currentEntity.VendorXref = RefreshVendorXref()
        End If
    End Sub

#End Region

#End Region

End Class
