' Manages the settings form's shared-folder choice, exit and close handling, and the save path
' with its validation helpers. A save starts in btnSave_Click, which turns on changemode and calls
' SaveSettings. SaveSettings validates, stores the folder in My.Settings, reloads AppSettings from
' that folder and merges it with the form's lists into a new settings object. It then writes that
' object to the XML file, rolling the folder back if the write throws. Each validator takes the
' error text gathered so far and returns it with its own messages appended through
' UpdateErrorMessage, so an empty result means everything passed.
Imports System.Decimal


Partial Public Class AppSettingsTree
    Inherits System.Windows.Forms.Form

    Private Sub btnBrowseSharedFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseSharedFolder.Click
        'Show the folder browse dialog
        Try
            ' Cleared first so the value comes only from this run of the dialog; if anything
            ' throws before the assignments below, the text box is left unchanged.
            defaultSharedFolderPath = ""

            Dim folderDlg As New FolderBrowserDialog
            ' The dialog opens in the folder of the current QB file when one is known, for example
            ' C:\Books for C:\Books\Co.qbw, and otherwise in appFolder.
            If Not String.IsNullOrEmpty(AppMethodHelper.qbPathAndFileName) Then
                folderDlg.SelectedPath = System.IO.Path.GetDirectoryName(AppMethodHelper.qbPathAndFileName)
            Else
                folderDlg.SelectedPath = AppMethodHelper.appFolder
            End If
            Try
                folderDlg.ShowNewFolderButton = True
                Dim result = folderDlg.ShowDialog()
                If result = Windows.Forms.DialogResult.OK Then
                    defaultSharedFolderPath = folderDlg.SelectedPath
                Else
                    ' Cancelling the dialog keeps the folder that txtSharedFolder holds.
                    defaultSharedFolderPath = txtSharedFolder.Text
                End If

                ' Writing the text box raises txtSharedFolder_TextChanged when the text differs,
                ' which can offer the shared data found there and marks the form as changed.
                txtSharedFolder.Text = defaultSharedFolderPath
            Catch ex As AccessViolationException
                ' The rethrown exception carries the message and the stack trace as its message,
                ' so the message box below shows that text.
                Throw New Exception(ex.Message & vbLf & vbLf & ex.StackTrace.ToString)
            Catch ex As Exception
                ' Any other failure is wrapped the same way, so the outer handler reports one
                ' uniform message.
                Throw New Exception(ex.Message & vbLf & vbLf & ex.StackTrace.ToString)
            End Try

        Catch ex As Exception
            ' Errors from either inner Catch end here, so browsing problems never escape the click
            ' handler.
            MessageBox.Show("Error browsing for Shared Folder:" & vbLf & vbLf & ex.Message, "Browse Directory Error", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' dataChanged is set by txtSharedFolder_TextChanged and cleared only after a successful
        ' XML save; answering No leaves the form open.
        If dataChanged Then
            Dim response = MessageBox.Show("Do you want to exit without saving?", "Data Changed", MessageBoxButtons.YesNo)
            If response = Windows.Forms.DialogResult.Yes Then
                Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub AppSettingsTree_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs however the form closes, including the Yes path in txtSharedFolder_TextChanged, so
        ' the QB file is closed on every exit.
        CloseQBFile()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Save is a save path like the QB file Save, so the folder and log retention are validated.
        changemode = True
        SaveSettings()
    End Sub

    Private Sub SaveSettings()
        ' An empty message means valid; when changemode is False, validation is skipped and the
        ' save always proceeds.
        Dim validationErrorMessage = ""
        If changemode Then
            ' With no argument ValidateSettings checks only the shared folder and log retention,
            ' not the entity fields.
            validationErrorMessage = ValidateSettings() 'validate all options
        End If
        If String.IsNullOrEmpty(validationErrorMessage) Then
            Dim newAppSettings As New AppClassHelper.AppSettings 'create new settings

            'change appFolder in MySetting if changed
            Dim previousAppFolder As String = AppMethodHelper.appFolder
            ' The trimmed folder text is what gets stored and becomes appFolder.
            My.Settings.CommonDataFolder = txtSharedFolder.Text.Trim
            ' The folder is persisted and appFolder is switched before the XML save. If that save
            ' fails, the Catch below puts the previous folder and its settings back.
            My.Settings.Save()
            AppMethodHelper.appFolder = My.Settings.CommonDataFolder

            'Read current XML file if appFolder is the same 
            AppMethodHelper.appSettings = New AppClassHelper.AppSettings(AppMethodHelper.appFolder)
            ' The text box retention is used when the folder is unchanged or the folder's settings
            ' hold 0; otherwise the stored value wins. For example, switching to a folder whose
            ' XML has 30 keeps 30 whatever the box says. Or evaluates both sides.
            If AppMethodHelper.appFolder = origAppFolder Or AppMethodHelper.appSettings.LogFileRetention = 0 Then
                newAppSettings.LogFileRetention = txtLogRetention.Text
            Else
                newAppSettings.LogFileRetention = AppMethodHelper.appSettings.LogFileRetention
            End If

            ' Nothing means the form never built its own list, so the list read from the folder is
            ' kept; otherwise entries named "<None>" are dropped before saving.
            If qbFileInfoList Is Nothing Then
                newAppSettings.QBFileInfoList = AppMethodHelper.appSettings.QBFileInfoList
            Else
                Dim selectedqbFileInfoList As New System.Collections.Generic.List(Of AppClassHelper.QBFileInfo)
                For Each qbInfo In qbFileInfoList
                    If Not qbInfo.QBCompanyname = "<None>" Then
                        selectedqbFileInfoList.Add(qbInfo)
                    End If
                Next
                newAppSettings.QBFileInfoList = selectedqbFileInfoList
            End If

            ' Same rule as the QB file list: the form's entity list replaces the stored one only
            ' when it exists.
            If entitySettingsList Is Nothing Then
                newAppSettings.MeadowEntitySettings = AppMethodHelper.appSettings.MeadowEntitySettings
            Else
                newAppSettings.MeadowEntitySettings = entitySettingsList
            End If
            ' The settings file is ProductName.XML in the shared folder, the same name
            ' txtSharedFolder_TextChanged looks for.
            AppMethodHelper.strXMLAppSettingsFullFileName = System.IO.Path.Combine(txtSharedFolder.Text, My.Application.Info.ProductName & ".XML")
            Try
                newAppSettings.Save(AppMethodHelper.strXMLAppSettingsFullFileName)
                ' Reloading from the folder makes appSettings reflect what was just written rather
                ' than the in-memory object.
                AppMethodHelper.appSettings = New AppClassHelper.AppSettings(My.Settings.CommonDataFolder)
                dataChanged = False
            Catch ex As Exception
                My.Settings.CommonDataFolder = previousAppFolder
                My.Settings.Save()
                AppMethodHelper.appFolder = previousAppFolder
                ' dataChanged stays True on this path, so exiting still asks about unsaved data.
                AppMethodHelper.appSettings = New AppClassHelper.AppSettings(previousAppFolder)
                MessageBox.Show("Error saving the updated Settings data", "Settings File Save Error", MessageBoxButtons.OK)
            End Try
            ' The list box and QB fields are reset after both a successful and a failed save.
            ResetQBFilesListbox()
            ClearQBInfoFields()
        Else
            ' Each problem appears on its own line because UpdateErrorMessage joins them with line
            ' feeds.
            MessageBox.Show("Please correct the following validation issues:" & vbLf & vbLf & validationErrorMessage)
        End If
    End Sub

    ''' <summary>
    ''' "SharedFolder" and "" run the same two checks, "Entity" runs only the entity checks, and any
    ''' other value returns an empty string, which callers read as valid.
    ''' </summary>
    Private Function ValidateSettings(Optional ByVal validationType As String = "") As String
        Dim errorMsg = ""
        If validationType = "SharedFolder" Then
            errorMsg = ValidateSharedFolder(errorMsg)
            errorMsg = ValidateLogRetention(errorMsg)
        ElseIf validationType = "Entity" Then
            errorMsg = ValidateEntity(errorMsg)
        ElseIf validationType = "" Then
            'validate all
            errorMsg = ValidateSharedFolder(errorMsg)
            errorMsg = ValidateLogRetention(errorMsg)
        End If
        Return errorMsg
    End Function

    ''' <summary>
    ''' Line feeds go only between messages: "" plus "A" gives "A", and "A" plus "B" gives "A", a
    ''' line feed, then "B".
    ''' </summary>
    Private Function UpdateErrorMessage(ByVal errorMsg As String, ByVal newError As String) As String
        If Not String.IsNullOrEmpty(errorMsg) Then
            errorMsg = errorMsg & vbLf
        End If
        errorMsg = errorMsg & newError
        Return errorMsg
    End Function

    ''' <summary>
    ''' The blank test uses the raw text, so a value of only spaces passes it and is then reported
    ''' as invalid because the trimmed path does not exist.
    ''' </summary>
    Private Function ValidateSharedFolder(ByVal errorMsg) As String
        If String.IsNullOrEmpty(txtSharedFolder.Text) Then
            errorMsg = UpdateErrorMessage(errorMsg, "Shared Folder cannot be blank.")
        ElseIf Not System.IO.Directory.Exists(txtSharedFolder.Text.Trim) Then
            errorMsg = UpdateErrorMessage(errorMsg, "Shared Folder name is invalid.")
        End If
        Return errorMsg
    End Function

    ''' <summary>
    ''' A key is required; when present, a new MeadowAPI replaces AppMethodHelper.MeadowAPI even if
    ''' the check then fails, and any exception becomes an error message instead of propagating.
    ''' </summary>
    Private Function ValidateAPIConnection() As String
        Dim errorMsg = ""
        If String.IsNullOrEmpty(txtAPIClientKey.Text.Trim) Then
            errorMsg = UpdateErrorMessage(errorMsg, "Meadow Client Key is required.")
        End If
        If Not String.IsNullOrEmpty(txtAPIClientKey.Text.Trim) Then
            Try
                AppMethodHelper.MeadowAPI = New MeadowAPIHelper.MeadowAPI(txtAPIClientKey.Text.Trim, AppMethodHelper.isMeadowSandbox)
                If Not AppMethodHelper.MeadowAPI.isValidMeadowAPIConnection(txtMeadowID.Text.Trim) Then
                    errorMsg = UpdateErrorMessage(errorMsg, "Connection to Meadow API database failed or are invalid for Organization " & txtMeadowID.Text.Trim & ". Verify the Consumer and Client Keys.")
                End If
            Catch ex As Exception
                errorMsg = UpdateErrorMessage(errorMsg, "Connection to Meadow API database failed. " & ex.Message)
            End Try
        End If

        Return errorMsg
    End Function

    ''' <summary>
    ''' "abc" or "" gives the positive-integer message, "0" or "-5" gives the greater-than-zero
    ''' message, and "7" passes.
    ''' </summary>
    Private Function ValidateLogRetention(ByVal errorMsg) As String
        Dim logRetention As Integer
        If Integer.TryParse(txtLogRetention.Text, logRetention) Then
            If Not logRetention > 0 Then
                errorMsg = UpdateErrorMessage(errorMsg, "Log Retention Days must be greater than zero.")
            End If
        Else
            errorMsg = UpdateErrorMessage(errorMsg, "Log Retention Days must be a positive integer.")
        End If
        Return errorMsg
    End Function

    ''' <summary>
    ''' Checks the entity being edited: required fields, a unique name, the required QB selections
    ''' and non-empty cross-reference lists.
    ''' </summary>
    Private Function ValidateEntity(ByVal errorMsg) As String
        If String.IsNullOrEmpty(txtEntityName.Text) Then
            errorMsg = UpdateErrorMessage(errorMsg, "Entity Name is required.")
        End If
        If String.IsNullOrEmpty(txtMeadowID.Text) Then
            errorMsg = UpdateErrorMessage(errorMsg, "Meadow ID is required.")
        End If
        ' Index 0 in the QB file combo counts as no selection.
        If cmbEntityQBFile.SelectedIndex = 0 Then
            errorMsg = UpdateErrorMessage(errorMsg, "QuickBooks File selection is required.")
        End If
        ' With an entity selected, a same-named item is a duplicate only if it is a different
        ' entity: an item without Id clashes when lblEntityID holds an id, and an item with Id
        ' clashes when the label is empty or holds another Guid. Names compare without case; only
        ' the typed name is trimmed.
        If Not lbEntity.SelectedIndex < 0 Then
            Dim foundit As Boolean = False
            For Each selectedEntity As AppClassHelper.MeadowEntity In lbEntity.Items
                If selectedEntity.EntityName.ToUpper = txtEntityName.Text.Trim.ToUpper Then
                    If Not selectedEntity.Id.HasValue Then
                        If Not String.IsNullOrEmpty(lblEntityID.Text) Then
                            foundit = True
                        End If
                    Else
                        If String.IsNullOrEmpty(lblEntityID.Text) Then
                            foundit = True
                        Else
                            If selectedEntity.Id <> Guid.Parse(lblEntityID.Text) Then
                                foundit = True
                            End If
                        End If
                    End If
                End If
                If foundit Then
                    errorMsg = UpdateErrorMessage(errorMsg, "Entity Name is already used.")
                    Exit For
                End If
            Next
        Else
            ' With nothing selected a new entity is being added, so any item with the same name is
            ' a duplicate.
            For Each selectedEntity As AppClassHelper.MeadowEntity In lbEntity.Items
                If selectedEntity.EntityName.ToUpper = txtEntityName.Text.Trim.ToUpper Then
                    errorMsg = UpdateErrorMessage(errorMsg, "Entity Name is already used.")
                    Exit For
                End If
            Next
        End If
        ' A combo fails when nothing is selected, or when index 0 is selected and either more
        ' items exist or the only item is "<Not Selected>". For example, a single item "Store" at
        ' index 0 passes.
        If cmbSalesRecCustomer.SelectedIndex < 0 OrElse (cmbSalesRecCustomer.SelectedIndex = 0 And (cmbSalesRecCustomer.Items.Count > 1 Or cmbSalesRecCustomer.SelectedItem.Name = "<Not Selected>")) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QB Sales Receipt Customer selection is required.")
        End If
        If cmbSubtotalItem.SelectedIndex < 0 OrElse (cmbSubtotalItem.SelectedIndex = 0 And (cmbSubtotalItem.Items.Count > 1 Or cmbSubtotalItem.SelectedItem.Name = "<Not Selected>")) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QB Subtotal Item selection is required.")
        End If
        If cmbLoyaltyItem.SelectedIndex < 0 OrElse (cmbLoyaltyItem.SelectedIndex = 0 And (cmbLoyaltyItem.Items.Count > 1 Or cmbLoyaltyItem.SelectedItem.Name = "<Not Selected>")) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QB Loyalty Item selection is required.")
        End If
        If cmbFeesItem.SelectedIndex < 0 OrElse (cmbFeesItem.SelectedIndex = 0 And (cmbFeesItem.Items.Count > 1 Or cmbFeesItem.SelectedItem.Name = "<Not Selected>")) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QB Fees Item selection is required.")
        End If
        If cmbCreditItem.SelectedIndex < 0 OrElse (cmbCreditItem.SelectedIndex = 0 And (cmbCreditItem.Items.Count > 1 Or cmbCreditItem.SelectedItem.Name = "<Not Selected>")) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QB Credit Item selection is required.")
        End If
        If cmbAdjustmentItem.SelectedIndex < 0 OrElse (cmbAdjustmentItem.SelectedIndex = 0 And (cmbAdjustmentItem.Items.Count > 1 Or cmbAdjustmentItem.SelectedItem.Name = "<Not Selected>")) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QB Adjustment Item selection is required.")
        End If
        If cmbTotalSalesOffestItem.SelectedIndex < 0 OrElse (cmbTotalSalesOffestItem.SelectedIndex = 0 And (cmbTotalSalesOffestItem.Items.Count > 1 Or cmbTotalSalesOffestItem.SelectedItem.Name = "<Not Selected>")) Then
            errorMsg = UpdateErrorMessage(errorMsg, "QB Sales Tax Offset Item selection is required.")
        End If

        ' The discount item is required only when discounts are shown, and this test reads
        ' FullyQualifiedName instead of Name.
        If cbShowDiscount.Checked Then
            If cmbDiscountItem.SelectedIndex < 0 OrElse (cmbDiscountItem.SelectedIndex = 0 AndAlso (cmbDiscountItem.Items.Count > 1 OrElse cmbDiscountItem.SelectedItem.FullyQualifiedName = "<Not Selected>")) Then
                errorMsg = UpdateErrorMessage(errorMsg, "QB Discount Item selection is required to show discounts.")
            End If
        End If
        If cbShowReturn.Checked Then
            If cmbReturnItem.SelectedIndex < 0 OrElse (cmbReturnItem.SelectedIndex = 0 AndAlso (cmbReturnItem.Items.Count > 1 OrElse cmbReturnItem.SelectedItem.Name = "<Not Selected>")) Then
                errorMsg = UpdateErrorMessage(errorMsg, "QB Item selection is required to show returns.")
            End If
        End If
        ' The inventory asset and COGS accounts are required only when detailed sales COGS is
        ' unchecked.
        If Not cbDetailSalesCOGS.Checked Then
            If cmbInvAssetAccount.SelectedIndex < 0 OrElse (cmbInvAssetAccount.SelectedIndex = 0 And (cmbInvAssetAccount.Items.Count > 1 Or cmbInvAssetAccount.SelectedItem.Name = "<Not Selected>")) Then
                errorMsg = UpdateErrorMessage(errorMsg, "QB Inventory Asset Account selection is required.")
            End If
            If cmbCOGSAccount.SelectedIndex < 0 OrElse (cmbCOGSAccount.SelectedIndex = 0 And (cmbCOGSAccount.Items.Count > 1 Or cmbCOGSAccount.SelectedItem.Name = "<Not Selected>")) Then
                errorMsg = UpdateErrorMessage(errorMsg, "QB Inventory COGS Account selection is required.")
            End If
        End If
        ' Each cross-reference list on currentEntity must exist and hold at least one entry.
        If currentEntity.ProductXref Is Nothing OrElse currentEntity.ProductXref.Count = 0 Then
            errorMsg = UpdateErrorMessage(errorMsg, "Products must be set up.")
        End If
        If currentEntity.PaymentItemXref Is Nothing OrElse currentEntity.PaymentItemXref.Count = 0 Then
            errorMsg = UpdateErrorMessage(errorMsg, "Payment Items must be set up.")
        End If
        If currentEntity.TaxItemXref Is Nothing OrElse currentEntity.TaxItemXref.Count = 0 Then
            errorMsg = UpdateErrorMessage(errorMsg, "Tax Items must be set up.")
        End If
        ' Bill accounts are checked only when processingBills is set.
        If AppMethodHelper.processingBills Then
            If cmbBillAPAccount.SelectedIndex < 0 OrElse (cmbBillAPAccount.SelectedIndex = 0 And (cmbBillAPAccount.Items.Count > 1 Or cmbBillAPAccount.SelectedItem.Name = "<Not Selected>")) Then
                errorMsg = UpdateErrorMessage(errorMsg, "QB Bill A/P Account selection is required.")
            End If
            If cmbBillExciseCOGSAccount.SelectedIndex < 0 OrElse (cmbBillExciseCOGSAccount.SelectedIndex = 0 And (cmbBillExciseCOGSAccount.Items.Count > 1 Or cmbBillExciseCOGSAccount.SelectedItem.Name = "<Not Selected>")) Then
                errorMsg = UpdateErrorMessage(errorMsg, "QB Bill Excise COGS Account selection is required.")
            End If

            If cmbBillShipHandleAccount.SelectedIndex < 0 OrElse (cmbBillShipHandleAccount.SelectedIndex = 0 AndAlso (cmbBillShipHandleAccount.Items.Count > 1 OrElse cmbBillShipHandleAccount.SelectedItem.Name = "<Not Selected>")) Then
                errorMsg = UpdateErrorMessage(errorMsg, "QB Ship & Handle Account selection is required.")
            End If
        End If

        ' The clearing account is checked only when processingCashDrop is set.
        If AppMethodHelper.processingCashDrop Then
            If cmbDropClearingAccount.SelectedIndex < 0 OrElse (cmbDropClearingAccount.SelectedIndex = 0 And (cmbDropClearingAccount.Items.Count > 1 Or cmbDropClearingAccount.SelectedItem.Name = "<Not Selected>")) Then
                errorMsg = UpdateErrorMessage(errorMsg, "QB Asset Clearing Account selection is required.")
            End If
        End If


        Return errorMsg
    End Function

    Private Sub txtSharedFolder_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSharedFolder.TextChanged
        ' initializing keeps this handler quiet while the form is being filled.
        If Not initializing Then
            ' If the folder already holds the settings XML, Yes stores the folder and closes the
            ' form without writing XML. No records the folder as origAppFolder, so SaveSettings
            ' then takes log retention from the text box.
            If System.IO.File.Exists(System.IO.Path.Combine(txtSharedFolder.Text, My.Application.Info.ProductName & ".XML")) Then
                Dim response = MessageBox.Show("Do you want to use the shared data found in the selected folder?", "Shared Data", MessageBoxButtons.YesNo)
                If response = Windows.Forms.DialogResult.Yes Then
                    My.Settings.CommonDataFolder = txtSharedFolder.Text.Trim
                    My.Settings.Save()
                    Me.Close()
                Else
                    origAppFolder = txtSharedFolder.Text.Trim
                End If
            End If
            ' Any edit made after initialization marks the form as changed, so exiting asks before
            ' discarding it.
            dataChanged = True
        End If
    End Sub
End Class
