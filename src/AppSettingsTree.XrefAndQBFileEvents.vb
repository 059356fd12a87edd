Imports ACSIEncryption
Imports QBSDKHelperV2.QBSDKHelper

Partial Public Class AppSettingsTree
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Get updated Vendor cross reference info from the data grid view
    ''' </summary>
    ''' <returns></returns>
    Private Function RefreshVendorXref() As List(Of MeadowXref)

        'build list of current grid row values for mapping Meadow Movements.{Vendor} to QB Vendor
        Dim vendorXref As New List(Of MeadowXref)
        For Each row As DataGridViewRow In dgvVendorXref.Rows
            If row.IsNewRow = False Then
                ' Both cells of every non-new row must hold a value, because ToString is called on
                ' them directly. RowEnter seeds the QB cell with "" for this reason.
                Dim mx As New MeadowXref() With {
                    .MeadowValue = row.Cells(meadowVendorIdx).Value.ToString.Trim,
                    .QBListID = row.Cells(qbVendorIdx).Value.ToString
                }
                vendorXref.Add(mx)
            End If
        Next

        'sort the rows by MeadowValue
        If vendorXref.Count > 1 Then
            ' The sort ignores case, so "apple" sorts before "Banana". Rows whose values differ
            ' only by case have no guaranteed relative order.
            vendorXref.Sort(Function(x, y) x.MeadowValue.ToUpper.CompareTo(y.MeadowValue.ToUpper))
        End If

        Return vendorXref

    End Function


    ''' <summary>
    ''' if adding new rows, default the QB Account field to "" so we can populate with combo box when user selects
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub dgvVendorXref_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvVendorXref.RowEnter

        If initializing = True Then Exit Sub
        ' The new row's QB cell is set to "" so later ToString calls on it do not meet an empty
        ' value.
        If Me.dgvVendorXref.Rows(e.RowIndex).IsNewRow Then
            'if adding new row,default the QB Account field to "" so we can populate with combo box when user selects
            dgvVendorXref.Rows(e.RowIndex).Cells(qbVendorIdx).Value = ""
        End If

    End Sub
    ''' <summary>
    ''' Handle Data Error on grid when the vendor combobox does not have a selected value that matches the Vendor ID
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub dgvVendorXref_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgvVendorXref.DataError

        ' Handling DataError suppresses the grid's default error dialog. Blanking the cell leaves
        ' a value that can still be read with ToString when the xref list is rebuilt.
        Me.dgvVendorXref.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = ""

    End Sub

    ''' <summary>
    ''' Unable to use new grid validating routine because the vendor combobox does not populate the SelectedValue 
    ''' property of the grid. This is so we can show the Vendor Name in the vendor combobox rather than the ID on entry
    '''  rather than on selection.  Therefore, we must use the cell formattedValue property to get the vendor combobox text. 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub dgvDropXref_RowValidating(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvDropXref.RowValidating

        If initializing = True Then Exit Sub
        If dgvDropXref.Rows(e.RowIndex).IsNewRow = False Then
            ' FormattedValue is compared rather than Value, because the combo cell shows the name
            ' and not the ID.
            Dim sMeadowVal As String = dgvDropXref.Rows(e.RowIndex).Cells(meadowCashDropToFromIdx).FormattedValue.ToString.Trim.ToUpper
            Dim sQBAcct As String = ""
            If dgvDropXref.Rows(e.RowIndex).Cells(qbCashDropAcctIdx).Value IsNot Nothing Then
                sQBAcct = dgvDropXref.Rows(e.RowIndex).Cells(qbCashDropAcctIdx).Value.ToString.Trim.ToUpper
            End If

            ' A blank Meadow value is reported before a missing account. Cancelling keeps focus on
            ' the row until it is corrected.
            If String.IsNullOrEmpty(sMeadowVal) Or String.IsNullOrEmpty(sQBAcct) Then
                If String.IsNullOrEmpty(sMeadowVal) Then
                    MessageBox.Show("The Meadow To/From value cannot be blank")
                Else
                    MessageBox.Show("Please select a QuickBooks G/L Account")
                End If
                e.Cancel = True
                Exit Sub
            Else
                'check for duplicates
                Dim idx As Integer = 0
                ' idx counts rows in enumeration order so the row being validated can be skipped.
                ' The loop does not stop at the first match, so each duplicate shows its own
                ' message.
                For Each gridRow As DataGridViewRow In dgvDropXref.Rows
                    If gridRow.IsNewRow = False And e.RowIndex <> idx Then
                        If gridRow.Cells(meadowCashDropToFromIdx).FormattedValue.ToString.Trim.ToUpper = sMeadowVal Then
                            MessageBox.Show("The Meadow To/From value '" & gridRow.Cells(meadowCashDropToFromIdx).FormattedValue.ToString.Trim & "' is already in the cross reference table.")
                            e.Cancel = True
                        End If
                    End If
                    idx += 1
                Next
            End If

        End If

    End Sub

    Private Sub dgvDropXref_RowValidated(sender As Object, e As DataGridViewCellEventArgs) Handles dgvDropXref.RowValidated

        'build list of current grid row values for mapping Meadow Movements.CashDrop.AcctNum|ToFrom to QB Account
        If initializing = True Then Exit Sub

        Dim cashDropXref As New List(Of MeadowXref)
        For Each row As DataGridViewRow In dgvDropXref.Rows
            If row.IsNewRow = False Then
                ' This reads Value, while validation compared FormattedValue. The stored xref
                ' therefore holds the raw cell values.
                Dim mx As New MeadowXref() With {
                    .MeadowValue = row.Cells(meadowCashDropToFromIdx).Value.ToString.Trim
                }
                Dim acctID As String = row.Cells(qbCashDropAcctIdx).Value.ToString
                mx.QBListID = acctID
                cashDropXref.Add(mx)
            End If
        Next

        'sort the rows by MeadowValue
        If cashDropXref.Count > 1 Then
            cashDropXref.Sort(Function(x, y) x.MeadowValue.ToUpper.CompareTo(y.MeadowValue.ToUpper))
        End If

        ' The whole list is replaced on every validated row, so the entity always mirrors the grid
        ' as it was when the row was left.
        currentEntity.CashDropXref = cashDropXref

    End Sub
    Private Sub dgvDropXref_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvDropXref.RowEnter

        If initializing = True Then Exit Sub
        If Me.dgvDropXref.Rows(e.RowIndex).IsNewRow Then
            'if adding new row,default the QB Account field to "" so we can populate with combo box when user selects
            dgvDropXref.Rows(e.RowIndex).Cells(qbCashDropAcctIdx).Value = ""
        End If

    End Sub
    Private Sub cmbDropClearingAccount_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDropClearingAccount.SelectedIndexChanged

        If initializing = True Then Exit Sub
        currentEntity.QBDropClearingAccountID = CStr(cmbDropClearingAccount.SelectedValue)

    End Sub
    Private Sub cmbInvAssetAccount_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbInvAssetAccount.SelectedIndexChanged

        If initializing = True Then Exit Sub
        currentEntity.QBInvAdjustInvAssetAccountID = CStr(cmbInvAssetAccount.SelectedValue)

    End Sub
    Private Sub cmbCOGSAccount_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCOGSAccount.SelectedIndexChanged

        If initializing = True Then Exit Sub
        currentEntity.QBInvAdjustCOGSAccountID = CStr(cmbCOGSAccount.SelectedValue)

    End Sub

    Private Sub dgvInvAdjustXref_RowValidating(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvInvAdjustXref.RowValidating

        If initializing = True Then Exit Sub
        If dgvInvAdjustXref.Rows(e.RowIndex).IsNewRow = False Then
            Dim sMeadowVal As String = dgvInvAdjustXref.Rows(e.RowIndex).Cells(meadowInvAdjustReasonIdx).FormattedValue.ToString.Trim.ToUpper
            Dim sQBAcct As String = ""
            If dgvInvAdjustXref.Rows(e.RowIndex).Cells(qbInvAdjustReasonAcctIdx).Value IsNot Nothing Then
                sQBAcct = dgvInvAdjustXref.Rows(e.RowIndex).Cells(qbInvAdjustReasonAcctIdx).Value.ToString.Trim.ToUpper
            End If
            If String.IsNullOrEmpty(sMeadowVal) Or String.IsNullOrEmpty(sQBAcct) Then
                If String.IsNullOrEmpty(sMeadowVal) Then
                    MessageBox.Show("The Meadow Inv Adjust Reason value cannot be blank")
                Else
                    MessageBox.Show("Please select a QuickBooks COGS Account")
                End If
                e.Cancel = True
                Exit Sub
            Else
                'check for duplicates
                Dim idx As Integer = 0
                For Each gridRow As DataGridViewRow In dgvInvAdjustXref.Rows
                    If gridRow.IsNewRow = False And e.RowIndex <> idx Then
                        If gridRow.Cells(meadowInvAdjustReasonIdx).FormattedValue.ToString.Trim.ToUpper = sMeadowVal Then
                            MessageBox.Show("The Meadow Inventory Adjust value '" & gridRow.Cells(meadowInvAdjustReasonIdx).FormattedValue.ToString.Trim & "' is already in the cross reference table.")
                            e.Cancel = True
                        End If
                    End If
                    idx += 1
                Next
            End If
        End If

    End Sub
    Private Sub dgvInvAdjustXref_RowValidated(sender As Object, e As DataGridViewCellEventArgs) Handles dgvInvAdjustXref.RowValidated

        'build list of current grid row values for mapping Meadow Inventory.Adjust.{reason} to QB Account
        If initializing = True Then Exit Sub

        Dim invAdjustXref As New List(Of MeadowXref)
        For Each row As DataGridViewRow In dgvInvAdjustXref.Rows
            If row.IsNewRow = False Then
                Dim mx As New MeadowXref() With {
                    .MeadowValue = row.Cells(meadowInvAdjustReasonIdx).Value.ToString.Trim
                }
                Dim acctID As String = row.Cells(qbInvAdjustReasonAcctIdx).Value.ToString
                mx.QBListID = acctID
                invAdjustXref.Add(mx)
            End If
        Next

        'sort the rows by MeadowValue
        If invAdjustXref.Count > 1 Then
            invAdjustXref.Sort(Function(x, y) x.MeadowValue.ToUpper.CompareTo(y.MeadowValue.ToUpper))
        End If

        currentEntity.InvAdjustXref = invAdjustXref

    End Sub

    Private Sub dgvInvAdjustXref_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvInvAdjustXref.RowEnter

        If initializing = True Then Exit Sub
        If Me.dgvInvAdjustXref.Rows(e.RowIndex).IsNewRow Then
            'if adding new row,default the QB Account field to "" so we can populate with combo box when user selects
            dgvInvAdjustXref.Rows(e.RowIndex).Cells(qbInvAdjustReasonAcctIdx).Value = ""
        End If

    End Sub

    Private Sub btnQBDesktop_Click(sender As Object, e As EventArgs) Handles btnQBDesktop.Click

        ' The button caption doubles as the mode flag. "New" clears the fields and any other
        ' caption connects to QuickBooks, so renaming the caption changes behavior.
        If btnQBDesktop.Text = "New" Then
            ClearQBInfoFields()
        Else
            CheckOpenQBFile()
        End If


    End Sub
    ''' <summary>
    ''' Checks for a currently open QuickBooks file and returns it if avaiable
    ''' </summary>
    Private Sub CheckOpenQBFile()

        ' The listbox selection is cleared first, so a selection made below always comes from the
        ' file currently open.
        lbQBFiles.SelectedIndex = -1

        'If a company QBFC file is not currently open, prompt the user to open one and return info or Nothing if cancel is chosen
        connInfo.UseCurrentOpenQBFile = True
        qbconn = New QBConnection

        'attempt to open QB connection and get open QB file info
        Try

            ' UseCurrentOpenQBFile makes the connection use whatever company file is open in
            ' QuickBooks.
            qbconn.Open(connInfo)

            If qbconn.isValidQBConnection(connInfo) Then
                Dim qbCompanyQuery As New CompanyQuery
                qbComp = qbCompanyQuery.GetCompany(qbconn, qbResponse)
            End If
            ' Exit Sub here still runs the Finally block, so the connection is closed on this path
            ' too.
            If qbconn.CurrentQBCompanyFileName Is Nothing Then
                MessageBox.Show("The QuickBooks file you want to add must be open." & vbLf & vbLf &
                "Please open QuickBooks as Admin and try again", "File Open Error", MessageBoxButtons.OK)
                Exit Sub
            End If

            If IsNothing(qbFileInfoList) = False Then
                Try
                    Dim qbCompanyQuery As New CompanyQuery
                    qbComp = qbCompanyQuery.GetCompany(qbconn, qbResponse)
                    UpdateDeskTopScreenFields()

                    'Select the QB file in the listbox
                    If qbFileInfoList IsNot Nothing Then
                        Dim idx As Integer = 0
                        For Each qbf As QBFileInfo In lbQBFiles.Items
                            ' Files are matched by an exact, case-sensitive comparison of the
                            ' stored path or realm with the open file name.
                            If qbf.QBPathOrRealm = qbconn.CurrentQBCompanyFileName Then
                                Me.lbQBFiles.SelectedIndex = idx
                                btnQBDesktop.Text = "New"
                                btnDelete.Enabled = True
                                btnSaveQBFiles.Enabled = True
                                Exit For
                            End If
                            idx += 1
                            ' When the last item has been checked without a match, Save is still
                            ' enabled so the open file can be added. With an empty listbox the
                            ' loop never runs and Save keeps its current state.
                            If idx = lbQBFiles.Items.Count Then
                                btnSaveQBFiles.Enabled = True
                            End If
                        Next
                    End If

                Catch ex As Exception

                End Try
            Else
                UpdateDeskTopScreenFields()
                btnSaveQBFiles.Enabled = True
            End If


        Catch ex As Exception

            ' Failures are recognized only by these two texts in the exception message, compared
            ' in upper case.
            If ex.Message.ToUpper.Contains("COULD NOT START QUICKBOOKS") Or ex.Message.ToUpper.Contains("QUICKBOOKS COMPANY DATA FILE IS NOT OPEN") Then
                MessageBox.Show("The QuickBooks file you want to add must be open." & vbLf & vbLf &
                    "Please open QuickBooks as Admin and try again", "File Open Error", MessageBoxButtons.OK)
            End If

        Finally
            If qbconn IsNot Nothing Then
                qbconn.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Requires qbComp to be filled and qbconn to be open. Callers run this before the Finally
    ''' block closes the connection.
    ''' </summary>
    Private Sub UpdateDeskTopScreenFields()

        Dim qbHostQuery As New HostQuery
        txtQBCompanyName.Text = qbComp.CompanyName
        txtQBPathOrRealm.Text = qbconn.CurrentQBCompanyFileName
        txtQBVersion.Text = qbHostQuery.GetHostQuery(qbconn, qbResponse).ProductName

    End Sub
    Private Sub btnSaveQBFiles_Click(sender As Object, e As EventArgs) Handles btnSaveQBFiles.Click

        ' changemode is True on the save path and False on the delete path, and is set before
        ' SaveSettings is called.
        changemode = True
        ' With a blank company name nothing is removed or added, but the settings are still saved.
        If txtQBCompanyName.Text <> "" Then
            ' Saving an edited file removes the selected entry and appends a rebuilt one, so the
            ' entry moves to the end of the list. This relies on listbox positions matching
            ' qbFileInfoList positions.
            If lbQBFiles.SelectedIndex >= 0 Then
                qbFileInfoList.RemoveAt(lbQBFiles.SelectedIndex)
            End If
            UpdateCurrentLBQBFile()
        End If
        SaveSettings()

        btnDelete.Enabled = False


    End Sub
    Private Sub UpdateCurrentLBQBFile()

        'add new QB file info object to collection list
        currentQBFileInfo = New QBFileInfo
        ' The entry is rebuilt from the text boxes and its Id is not copied from the selected
        ' entry. A new Guid is assigned whenever the fresh object has no Id or an empty one.
        If currentQBFileInfo.Id Is Nothing OrElse currentQBFileInfo.Id = Guid.Empty Then
            currentQBFileInfo.Id = Guid.NewGuid
        End If
        currentQBFileInfo.QBCompanyname = txtQBCompanyName.Text
        currentQBFileInfo.QBPathOrRealm = txtQBPathOrRealm.Text
        currentQBFileInfo.QBVersion = txtQBVersion.Text
        currentQBFileInfo.ReportingUser = txtQBReportUser.Text
        currentQBFileInfo.ReportingPassword = txtQBReportPassword.Text
        currentQBFileInfo.AuthTicket = TxtAuthTicket.Text
        currentQBFileInfo.RefreshToken = TxtRefreshToken.Text
        ' Active is stored as the inverse of the Inactive checkbox.
        If cbInactive.Checked = True Then
            currentQBFileInfo.Active = False
        Else
            currentQBFileInfo.Active = True
        End If
        qbFileInfoList.Add(currentQBFileInfo)

    End Sub

    ''' <summary>
    ''' Delete current QuickBooks file from settings
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        If lbQBFiles.SelectedIndex >= 0 Then
            ' The listbox index is used directly as the list index, so both must stay in the same
            ' order.
            qbFileInfoList.RemoveAt(lbQBFiles.SelectedIndex)
            changemode = False
            SaveSettings()
            ResetQBFilesListbox()
            ClearQBInfoFields()
            btnDelete.Enabled = False
            ' The deleted entry's index is not restored on the next visit.
            lbQBFileInfoLastIndex = -1
        End If

    End Sub
    Private Sub lbQBFiles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbQBFiles.SelectedIndexChanged

        If initializing = True Then Exit Sub

        btnQBDesktop.Text = "New"
        btnDelete.Enabled = True
        btnSaveQBFiles.Enabled = True

        ' Unsaved edits are detected by comparing the loaded entry with the current one, ignoring
        ' ValidTransferAccounts. If the user answers No, the previous row is reselected with
        ' initializing set, so this handler returns at once instead of asking again.
        If Not CompareObjects(initialQBFileInfo, currentQBFileInfo, New List(Of String) From {"ValidTransferAccounts"}) Then
            If MessageBox.Show("Cancel current changes?", "Pending Changes", MessageBoxButtons.YesNo) = DialogResult.No Then
                initializing = True
                lbQBFiles.SelectedIndex = lbQBFileInfoLastIndex
                initializing = False
                Exit Sub
            End If
        End If

        'Return QBFileInfo object from the listbox and convert the guid to name
        If lbQBFiles.SelectedIndex >= 0 Then
            currentQBFileInfo = New QBFileInfo
            ' Settings are reloaded from the common data folder, so the fields show the saved
            ' entry and not the in-memory list.
            appSettings = New AppSettings(My.Settings.CommonDataFolder)
            If lbQBFiles.Text.ToUpper <> txtQBCompanyName.Text.Trim.ToUpper Then 'prevent double load when new QB file is added
                Dim qbf As QBFileInfo = appSettings.GetQBFile(lbQBFiles.SelectedItem.Id)
                ' Entries with a blank company name are not loaded, and the fields keep their
                ' previous values.
                If Not String.IsNullOrEmpty(qbf.QBCompanyname) Then
                    ' initializing is set while the fields are filled, so handlers guarded by it
                    ' ignore these programmatic changes.
                    initializing = True
                    If qbf.Id Is Nothing = True Then
                        lbQBFiles.Text = ""
                    Else
                        lbQBFiles.Text = qbf.Id.ToString
                    End If
                    txtQBCompanyName.Text = qbf.QBCompanyname
                    txtQBPathOrRealm.Text = qbf.QBPathOrRealm
                    txtQBVersion.Text = qbf.QBVersion
                    txtQBReportUser.Text = qbf.ReportingUser
                    txtQBReportPassword.Text = qbf.ReportingPassword
                    TxtAuthTicket.Text = qbf.AuthTicket
                    TxtRefreshToken.Text = qbf.RefreshToken
                    If qbf.Active = True Then
                        cbInactive.Checked = False
                    Else
                        cbInactive.Checked = True
                    End If
                    initializing = False
                End If
            End If
            ' This index is remembered so the selection can be restored when the user keeps
            ' pending changes.
            lbQBFileInfoLastIndex = lbQBFiles.SelectedIndex
        Else
            btnQBDesktop.Text = "Connect QB"
            btnSaveQBFiles.Enabled = False
            btnDelete.Enabled = False
        End If


        If lbQBFiles.SelectedIndex < 0 Then
            btnDelete.Enabled = False
        End If


    End Sub
    Private Sub txtQBPathOrRealm_MouseHover(sender As Object, e As EventArgs) Handles txtQBPathOrRealm.MouseHover

        ToolTip1.SetToolTip(Me.txtQBPathOrRealm, Me.txtQBPathOrRealm.Text)

    End Sub
    ''' <summary>
    ''' Launch form to setup a mapping between MeadowAPI products and QB items
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub lnkMapProducts_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkMapProducts.LinkClicked

        Dim frm As New ProductItemMap
        frm.LoadSettings(Me)
        frm.ShowDialog()
        lnkMapProducts.LinkVisited = True

    End Sub
    ''' <summary>
    ''' Launch form to setup a mapping between MeadowAPI payments and QB items
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub lnkMapPayments_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkMapPayments.LinkClicked

        Dim frm As New PaymentItemMap
        frm.LoadSettings(Me)
        frm.ShowDialog()
        lnkMapPayments.LinkVisited = True

    End Sub
    ''' <summary>
    ''' Launch form to setup a mapping between MeadowAPI taxes and QB items
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub lnkMapTaxes_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkMapTaxes.LinkClicked

        Dim frm As New TaxItemMap
        frm.LoadSettings(Me)
        frm.ShowDialog()
        lnkMapTaxes.LinkVisited = True

    End Sub

    ''' <summary>
    ''' Set tooltip for each combobox entry
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmbEntityQBFile_DrawItem(sender As Object, e As DrawItemEventArgs) Handles cmbEntityQBFile.DrawItem, cmbSalesRecCustomer.DrawItem, cmbSubtotalItem.DrawItem, cmbBillAPAccount.DrawItem, cmbBillExciseCOGSAccount.DrawItem, cmbQBClass.DrawItem, cmbDropClearingAccount.DrawItem, cmbCOGSAccount.DrawItem, cmbInvAssetAccount.DrawItem, cmbBillShipHandleAccount.DrawItem

        ' An index of -1 means there is no item to draw.
        If e.Index < 0 Then Exit Sub

        Dim cmb As ComboBox = TryCast(sender, ComboBox)
        Dim itm As Object = cmb.Items(e.Index)
        Dim str As String = cmb.GetItemText(itm)
        e.DrawBackground()
        Dim br As New SolidBrush(e.ForeColor)
        e.Graphics.DrawString(str, e.Font, br, e.Bounds)
        br.Dispose()
        ' The tooltip follows the item being drawn for 2000 ms. DropDownClosed hides it sooner.
        ToolTip1.Show(str, cmb, 2000)

    End Sub
    ''' <summary>
    ''' When retracting dropdown, hide tooltip
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cmbEntityQBFile_DropDownClosed(sender As Object, e As EventArgs) Handles cmbEntityQBFile.DropDownClosed, cmbSalesRecCustomer.DropDownClosed, cmbSubtotalItem.DropDownClosed, cmbBillAPAccount.DropDownClosed, cmbBillExciseCOGSAccount.DropDownClosed, cmbQBClass.DropDownClosed, cmbDropClearingAccount.DropDownClosed, cmbCOGSAccount.DropDownClosed, cmbInvAssetAccount.DropDownClosed, cmbBillShipHandleAccount.DropDownClosed

        Dim cmb As ComboBox = TryCast(sender, ComboBox)
        Me.ToolTip1.Hide(cmb)

    End Sub

    Private Sub AppSettingsTree_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Validate returns False when the active control fails validation, such as a cancelled
        ' row, and the form stays open.
        If Not Me.Validate Then e.Cancel = True

    End Sub

    ''' <summary>
    ''' Closing validates as Validate does, the active control only. Mono validates every control
    ''' here when the form closes, which refused Exit over fields the user never entered.
    ''' </summary>
    Public Overrides Function ValidateChildren() As Boolean
        Return Me.Validate
    End Function
    Private Sub btnTestAPIConnection_Click(sender As Object, e As EventArgs) Handles btnTestAPIConnection.Click

        Dim apiError As String = ""
        Try
            apiError = ValidateAPIConnection()
            ' An empty or null result means success. Any other text is the error shown to the
            ' user.
            If String.IsNullOrEmpty(apiError) Then
                MessageBox.Show("Connection to Meadow was successful.", "Test Meadow Connection", MessageBoxButtons.OK)
            Else
                MessageBox.Show("Connection to Meadow failed." & vbLf & vbLf & apiError, "Test Meadow Connection", MessageBoxButtons.OK)
            End If

        Catch ex As Exception
            MessageBox.Show("Exception error while testing Meadow Connection:" & vbLf & vbLf & ex.Message, "Test Meadow Connection", MessageBoxButtons.OK)
        End Try


    End Sub
End Class
