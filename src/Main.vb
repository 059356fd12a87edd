' Main window of a Windows Forms tool that moves daily transactions for a chosen location, using a
' Meadow API client and a QB connection. On load it upgrades stored settings, reads command-line
' switches, and loops on the product login until it succeeds or the form closes. It then runs the
' updater, prunes old logs, sets up the QB connection info and shows only the transaction controls
' whose processing flags are on. The user ticks transaction types and presses Process Selected,
' which resets the per-run state, builds a Meadow client from the current entity's key, runs
' receipts and bills processing, and then resets the form. Main_Load must finish without closing
' the form before any processing runs.
Imports QBSDKHelperV2
Imports QBSDKHelperV2.QBSDKHelper
Imports AppClassHelper
Imports APIHelper
Imports APIHelper.CheckinClass
Imports MeadowConstants
Imports CommonClass
Imports CommonMethod
Imports ApplicationUpdater
Imports ACSIEncryption
Imports System.Reflection.Assembly
Imports System.Net
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only builds the designer controls; all runtime setup happens in Main_Load.
    ''' </summary>
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Recreated empty on every load, so errors from an earlier session never carry over.
    ''' </summary>
    Private errorList As List(Of ErrorItem)
    Private errorSpreadsheet As String
    ''' <summary>
    ''' Cleared at the start of each processing run and read at its end to decide whether the
    ''' completion message points the user to the error log.
    ''' </summary>
    Private manualCreditsProcessed As Boolean
    Private dbErrMessage As String
    ''' <summary>
    ''' Set to an empty string at load and passed as-is to the settings-tree and delete-transactions
    ''' forms.
    ''' </summary>
    Private SelectedLocation As String
    Private entityList As List(Of MeadowEntity)
    Private entity As MeadowEntity
    Private SettingsList As List(Of ConfigItem)

    '***********************************************************
    '  command line arguements
    '***********************************************************
    ' hide
    ' testAPI
    ' MeadowSandbox
    ' testMode
    ' installing
    '***********************************************************
    Private hideGUI As Boolean
    ''' <summary>
    ''' Passed to the updater so it can tell a first run after install from a normal start.
    ''' </summary>
    Private installing As Boolean
    Private isTestMode As Boolean
    ''' <summary>
    ''' Holds the result of the latest login attempt; its ReleaseNotesURL decides whether the
    ''' release-notes menu item stays visible.
    ''' </summary>
    Private acsiLogin As ACSILoginResponse
    Private demoText As String
    Private checkedIn As Boolean
    ''' <summary>
    ''' Replaced with a new instance at the start of each processing run.
    ''' </summary>
    Private meadowData As MeadowData

    Private initializing As Boolean
    Private msg As String

    Private components As System.ComponentModel.IContainer

    Friend WithEvents HelpAboutMenuItem As ToolStripMenuItem
    Friend WithEvents panSelection As Panel
    Friend WithEvents dtInvAdjustment As DateTimePicker
    Friend WithEvents dtCashDrop As DateTimePicker
    Friend WithEvents dtVendorCredits As DateTimePicker
    Friend WithEvents dtBills As DateTimePicker
    Friend WithEvents lblSingleDate As Label
    Friend WithEvents dtReceipts As DateTimePicker
    Friend WithEvents btnProcessSelected As Button
    Friend WithEvents cbProcessSelected As CheckBox
    Friend WithEvents cbInvAdjustment As CheckBox
    Friend WithEvents cbCashDrop As CheckBox
    Friend WithEvents cbProcessVendorCredits As CheckBox
    Friend WithEvents cbProcessBills As CheckBox
    Friend WithEvents cbProcessReceipts As CheckBox
    Friend WithEvents lblInvAdjustmentProcessed As Label
    Friend WithEvents lblVendorCreditsProcessed As Label
    Friend WithEvents lblDropProcessed As Label
    Friend WithEvents lblBillsProcessed As Label
    Friend WithEvents lblReceiptsProcessed As Label
    Friend WithEvents lblLastProcessed As Label
    Friend WithEvents btnProcessBills As Button
    Friend WithEvents lblQBFileStatus As Label
    Friend WithEvents btnProcessReceipts As Button
    Friend WithEvents cmbSelectLocation As ComboBox
    Friend WithEvents btnExit As Button
    Friend WithEvents lblStatus As Label
    Friend WithEvents lblExcelStatus As Label
    Friend WithEvents HelpReleaseNoteMenuItem As ToolStripMenuItem
    Friend WithEvents cbSingleDate As CheckBox
    Friend WithEvents HelpViewLogsMenuItem As ToolStripMenuItem
    Friend WithEvents lnkViewLogs As LinkLabel
    Friend WithEvents pbStatus As ProgressBar
    Friend WithEvents cbCutoffDate As CheckBox
    Friend WithEvents lblCutoffDate As Label
    Friend WithEvents dtCutoffDate As DateTimePicker
    Friend WithEvents lblAdjustTimeNote As Label
    Friend WithEvents txtAdjustTime As TextBox
    Friend WithEvents lblAdjustTime As Label
    Friend WithEvents btnInvAdjustment As Button
    Friend WithEvents btnProcessVendorCredits As Button
    Friend WithEvents btnCashDrop As Button

    ''' <summary>
    ''' Setup order matters: settings upgrade, switches, folders, app settings, login, update, log
    ''' pruning, QB connection, control visibility, and ResetForm last. Any exception in the Try
    ''' block closes the form.
    ''' </summary>
    Private Sub Main_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Ensure TLS 1.2 is used for all web requests
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Try
            CCRErrorMode.SetError()

            ' Ensures settings are current version upon upgrade
            If New System.Version(My.Settings.SettingsVersion) < My.Application.Info.Version Then
                My.Settings.Upgrade()
                My.Settings.SettingsVersion = My.Application.Info.Version.ToString
                My.Settings.Save()
            End If

            '  grab arguements from Command Line
            For Each argStr In My.Application.CommandLineArgs
                ' Upper-casing makes the switches case-insensitive, and unknown arguments are
                ' ignored. isTestWebAPI and isMeadowSandbox are not fields of this form; the
                ' login, the updater and the Meadow client read them later.
                Select Case argStr.ToUpper
                    Case "HIDE"
                        hideGUI = True
                    Case "TESTAPI"
                        isTestWebAPI = True
                    Case "MEADOWSANDBOX"
                        isMeadowSandbox = True
                    Case "TESTMODE"
                        isTestMode = True
                    Case "INSTALLING"
                        installing = True
                End Select
            Next

            ' The adjustment comes from the designer-set text box. Non-numeric text makes CInt
            ' throw, and the Catch at the end reports it and closes the form.
            adjustLocalTime = CInt(txtAdjustTime.Text.Trim)

            ' Runs before AppSettings is built from appFolder and before any log entry is written.
            Call EstablishFoldersAndFiles()

            errorList = New List(Of ErrorItem)

            ActiveQBFileAndPath = ""

            SelectedLocation = ""

            ' ************* Get Application Settings ******************
            appSettings = New AppSettings(appFolder)

            ' ************* Verify credentials ******************
            Dim cbDone As Boolean = False

            ' ************* Using ACSI Security ******************
            Do
                ' check Settings for Username and Password
                If String.IsNullOrEmpty(My.Settings.ACSIUserName) Or String.IsNullOrEmpty(My.Settings.ACSIEncryptedPassword) Then
                    ' password not set -- Show form/dialog for entry of username and password
                    Dim login As New ProductLogin
                    ' Retry shows the dialog again, and Cancel closes the form. Any other result
                    ' falls through to a login with whatever credentials are now stored in
                    ' My.Settings.
                    login.LoadProductLogin()
                    Dim result As DialogResult = DialogResult.Retry
                    While result = DialogResult.Retry
                        result = login.ShowDialog()
                    End While
                    If result = DialogResult.Cancel Then
                        Close()
                        Exit Sub
                    End If
                End If

                ' Runs on every pass of the loop, so credentials cleared and re-entered after a
                ' 601 failure are the ones sent.
                acsiLogin = CheckinModule.ACSIProductLogin(My.Settings.ACSIUserName, My.Settings.ACSIEncryptedPassword, CInt("56"), False, isTestWebAPI, "https://productservice.example")

                'Display warning if this is a demo login
                demoText = ""
                ' Trial text prefers the kill date over the remaining count. With no KillDate and
                ' CountRemaining = 3, demoText becomes " (Trial Count Remaining: 3)".
                If acsiLogin.IsDemo Then
                    If acsiLogin.KillDate IsNot Nothing Then
                        demoText = " (Trial Expires " & acsiLogin.KillDate.Value.ToShortDateString & ")"
                    ElseIf acsiLogin.CountRemaining IsNot Nothing Then
                        demoText = " (Trial Count Remaining: " & acsiLogin.CountRemaining.Value.ToString & ")"
                    Else
                        demoText = " (Trial)"
                    End If
                End If

                ' Only code 0 ends the loop; every other code leads either to a new pass or to
                ' closing the form.
                If acsiLogin.Code = 0 Then
                    cbDone = True
                Else
                    ' Login failed
                    LogEntry(logFile, "Product Verification Login failed.", False)
                    LogEntry(logFile, "Error Code: " & acsiLogin.Code.ToString & "  Error Message: " & acsiLogin.Message, False)
                    msg = "Product Verification failed." & vbLf & vbLf & "Error Code: " & acsiLogin.Code.ToString & vbLf & vbLf & "Error Message: " & acsiLogin.Message
                    ' Only code 601 offers a retry, and only with the GUI shown. Yes clears and
                    ' saves the credentials; Continue Do jumps to the loop test, where cbDone is
                    ' still False, so the next pass opens the login dialog.
                    If acsiLogin.Code = 601 Then
                        If Not hideGUI Then
                            If MessageBox.Show(msg & vbLf & vbLf & "Re-enter login credentials?", "Product Verification", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                                My.Settings.ACSIUserName = ""
                                My.Settings.ACSIEncryptedPassword = ""
                                My.Settings.Save()
                                Continue Do
                            End If
                        End If
                    End If
                    ' Hidden runs, a No answer and any code other than 601 end here, and Exit Sub
                    ' skips the rest of the setup.
                    LogEntry(logFile, msg, False)
                    Close()
                    Exit Sub
                End If
            Loop While cbDone = False

            ' Hide View Release Notes menu from Help Menu if no URL present in the login response
            If String.IsNullOrEmpty(acsiLogin.ReleaseNotesURL) Then
                ' The item is found by its Name, so renaming the menu item in the designer would
                ' leave it visible.
                For Each item As ToolStripDropDownItem In HelpToolStripMenuItem.DropDownItems
                    If item.Name = "HelpReleaseNoteMenuItem" Then
                        item.Visible = False
                        Exit For
                    End If
                Next
            Else
                ' Save the Release Notes URL
                releaseNotesURL = acsiLogin.ReleaseNotesURL

            End If

            ' ************* Update Application ******************
            Dim update As New ApplicationUpdater.ApplicationUpdater(PRODID, isTestWebAPI, "https://productservice.example")
            ' The install and test flags come from the command-line switches read above.
            update.InstallUpdate(installing, appFolder, My.Settings.CommonDataFolder, logFile, isTestMode, isTestWebAPI)

            ' ************* Delete Old Logs ******************
            If Not String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then
                ' Pruning only runs when CommonDataFolder is set, and the retention value comes
                ' from AppSettings.
                Call DeleteOldLogs(logFile, "Processing_Error_*.log", appSettings.LogFileRetention)
                Call DeleteOldLogs(logFile, "Processing_*.log", appSettings.LogFileRetention)
            End If

            'Set values for Quick Books connection and access
            connInfo = New QBConnectionInfo
            ' connInfo is built here but not opened; later QB work reads it.
            connInfo.QbApp = QBApp
            connInfo.UseCurrentOpenQBFile = useCurrentOpenQBFile

            checkedIn = False

            'set transaction buttons and datetime pickers
            If processingBills Then
                ' Each transaction type shows or hides four controls together: checkbox, button,
                ' processed label and date picker. The receipts controls are not touched here and
                ' keep their designer visibility.
                cbProcessBills.Visible = True
                btnProcessBills.Visible = True
                lblBillsProcessed.Visible = True
                dtBills.Visible = True
            Else
                cbProcessBills.Visible = False
                btnProcessBills.Visible = False
                lblBillsProcessed.Visible = False
                dtBills.Visible = False
            End If

            If processingVendorCredits Then
                cbProcessVendorCredits.Visible = True
                btnProcessVendorCredits.Visible = True
                lblVendorCreditsProcessed.Visible = True
                dtVendorCredits.Visible = True
            Else
                cbProcessVendorCredits.Visible = False
                btnProcessVendorCredits.Visible = False
                lblVendorCreditsProcessed.Visible = False
                dtVendorCredits.Visible = False
            End If

            If processingCashDrop Then
                cbCashDrop.Visible = True
                btnCashDrop.Visible = True
                lblDropProcessed.Visible = True
                dtCashDrop.Visible = True
            Else
                cbCashDrop.Visible = False
                btnCashDrop.Visible = False
                lblDropProcessed.Visible = False
                dtCashDrop.Visible = False
            End If

            If processingInvAdjustment Then
                cbInvAdjustment.Visible = True
                btnInvAdjustment.Visible = True
                lblInvAdjustmentProcessed.Visible = True
                dtInvAdjustment.Visible = True
            Else
                cbInvAdjustment.Visible = False
                btnInvAdjustment.Visible = False
                lblInvAdjustmentProcessed.Visible = False
                dtInvAdjustment.Visible = False
            End If

            ' Runs last, after visibility is set, so that it starts from the final set of shown
            ' controls.
            ResetForm()

        Catch ex As Exception
            ' The failure is logged once the log files are set, and shown unless hidden.
            If Not String.IsNullOrEmpty(logErrorFile) Then LogEntry(logErrorFile, "Exception while starting: " & ex.Message, True)
            If Not hideGUI Then MessageBox.Show("Error starting the program:" & vbLf & vbLf & ex.Message, "Start Error", MessageBoxButtons.OK)
            ' Closing here means a failed start never leaves a half-set-up window open.
            Close()

        End Try

    End Sub

    ''' <summary>
    ''' The current SelectedLocation is passed so that the settings form opens for that location.
    ''' </summary>
    Private Sub menuFileSettingsTree_Click(sender As Object, e As EventArgs) Handles menuFileSettingsTree.Click
        CallAppSettingsTreeForm(SelectedLocation)
    End Sub

    Private Sub menuFileDeleteTransactions_Click(sender As Object, e As EventArgs) Handles menuFileDeleteTransactions.Click
        CallDeleteTransactionsForm(SelectedLocation)
    End Sub

    Private Sub HelpAboutMenuItem_Click(ByVal sender As Object, ByVal ae As EventArgs) Handles HelpAboutMenuItem.Click
        Dim box As New AboutBox1
        box.ShowDialog(Me)
    End Sub

    Private Sub HelpReleaseNoteMenuItem_Click(sender As Object, e As EventArgs) Handles HelpReleaseNoteMenuItem.Click
        ' The URL is checked before Process.Start opens it with the shell's default handler.
        If CheckWebAddress(releaseNotesURL) Then
            Call Process.Start(releaseNotesURL)
        Else
            MessageBox.Show("The Release Notes URL """ & releaseNotesURL & """ is invalid", "Invalid URL", MessageBoxButtons.OK)
        End If
    End Sub

    Private Sub HelpViewLogsMenuItem_Click(sender As Object, e As EventArgs) Handles HelpViewLogsMenuItem.Click
        Dim openLogs As New OpenFileDialog
        Try
            openLogs.AddExtension = True
            openLogs.AddExtension = True
            openLogs.InitialDirectory = logFolder
            openLogs.Filter = "Log Files|*.log"
            Dim result As DialogResult = openLogs.ShowDialog()
            If result = Windows.Forms.DialogResult.OK Then
                ' These are the dialog's option flags, both True by default, so the chosen file
                ' opens whenever the dialog returns OK.
                If openLogs.CheckFileExists And openLogs.CheckPathExists Then
                    Call Process.Start(openLogs.FileName)
                End If
            End If

        Catch eav As AccessViolationException
            MessageBox.Show("Access Exception when attempting to access the Log files" & vbLf & vbLf & "Message: " & eav.Message & vbLf & vbLf & "Stack Trace: " & eav.StackTrace.ToString, _
                            "Log Files Error", MessageBoxButtons.OK)
        Catch ex As Exception
            MessageBox.Show("Exception when attempting to access the Log files" & vbLf & vbLf & "Message: " & ex.Message & vbLf & vbLf & "Stack Trace: " & ex.StackTrace.ToString, _
                            "Log FIles Error", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the master state only to visible checkboxes, so hidden transaction types are never
    ''' selected. Each assignment fires cbProcessTransactions_CheckedChanged, which recalculates
    ''' whether the process button is enabled.
    ''' </summary>
    Private Sub cbProcessSelected_CheckedChanged(sender As Object, e As EventArgs) Handles cbProcessSelected.CheckedChanged
        If cbProcessReceipts.Visible Then
            cbProcessReceipts.Checked = cbProcessSelected.Checked
        End If
        If cbProcessBills.Visible Then
            cbProcessBills.Checked = cbProcessSelected.Checked
        End If
        If cbProcessVendorCredits.Visible Then
            cbProcessVendorCredits.Checked = cbProcessSelected.Checked
        End If
        If cbCashDrop.Visible Then
            cbCashDrop.Checked = cbProcessSelected.Checked
        End If
        If cbInvAdjustment.Visible Then
            cbInvAdjustment.Checked = cbProcessSelected.Checked
        End If

    End Sub

    Private Sub cbProcessTransactions_CheckedChanged(sender As Object, e As EventArgs) _
        Handles cbProcessBills.CheckedChanged, cbProcessVendorCredits.CheckedChanged, cbCashDrop.CheckedChanged, _
                cbInvAdjustment.CheckedChanged, cbProcessReceipts.CheckedChanged
        ' The button is enabled while at least one box is ticked. Ticking Bills alone enables it,
        ' and unticking it again with nothing else ticked disables it.
        If cbProcessReceipts.Checked Or cbProcessBills.Checked Or cbProcessVendorCredits.Checked Or cbCashDrop.Checked Or cbInvAdjustment.Checked Then
            btnProcessSelected.Enabled = True
        Else
            btnProcessSelected.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Runs the selected transaction types in a fixed order, receipts before bills, against one
    ''' Meadow client built for this run.
    ''' </summary>
    Private Sub btnProcessSelected_Click(sender As Object, e As EventArgs) Handles btnProcessSelected.Click
        manualCreditsProcessed = False
        meadowData = New MeadowData

        ' entity must already be assigned, because its MeadowAPIClientKey is read here.
        ' isMeadowSandbox comes from the command-line switch.
        MeadowAPI = New MeadowAPIHelper.MeadowAPI(entity.MeadowAPIClientKey, isMeadowSandbox)

        '************************************************************************************************************************
        '   <<<<<<<<<        Process selected dates and transactions      >>>>>>>>>
        '************************************************************************************************************************
        'SalesReceipts Daily Deposits
        If cbProcessReceipts.Checked Then
            Call SalesReceipts()
        End If

        'Bills
        If cbProcessBills.Checked Then
            Call Bills()
        End If

        If cbProcessVendorCredits.Checked Then
            'VendorCredits thru SalesReceipts() processing
        End If

        If cbCashDrop.Checked Then
            'CashDrop thru SalesReceipts() processing
        End If

        If cbInvAdjustment.Checked Then
            'Inventory Adjustment thru SalesReceipts() processing
        End If

        ' Hidden runs finish without a dialog, so the error-log note is only shown to interactive
        ' users.
        If Not hideGUI Then
            Dim msg As String = "Processing is completed"
            If manualCreditsProcessed Then
                msg = msg & vbLf & vbLf & "Manual Credits and/or Revert Credits were processed in Meadow. Please review the processing error log:" _
                    & vbLf & vbLf & logErrorFile
            End If
            MessageBox.Show(msg, "Processing Complete", MessageBoxButtons.OK)

        End If

        ' Setting index 0 requires the combo box to hold at least one item; an empty list throws
        ' here.
        cmbSelectLocation.SelectedIndex = 0
        lblQBFileStatus.ForeColor = Color.Black
        lblQBFileStatus.Text = ""
        ' Refresh repaints the cleared status label at once, before ResetForm runs.
        lblQBFileStatus.Refresh()
        ResetForm()

    End Sub

End Class
