' Runs the form's posting jobs and keeps its controls in step with the chosen location. Each
' process button builds a fresh MeadowData and API client. Sales receipts and bills then fetch one
' date range of records and post them to the QB company file through ProcessReceipts and
' ProcessBills. The range starts the day after the entity's last processed date and ends
' yesterday, and the single-date or cutoff pickers can narrow it. Form fields such as entity,
' meadowData, qbconn, appSettings and the pickers carry state between handlers, so a location must
' be selected before any run. The location combo handler and ResetForm rebuild the controls and
' reopen the settings dialog while setup is incomplete.
Imports System.IO
Imports QBSDKHelperV2

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region "Processing"

    ''' <summary>
    ''' Process Meadow Sales Receipts
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnProcessReceipts_Click(ByVal sender As System.Object, e As EventArgs) Handles btnProcessReceipts.Click

        ' --- Initialize Sales Receipt data
        lblExcelStatus.Text = "Initializing Sales data"
        ' Refresh repaints the label at once, because the long run that follows blocks the UI
        ' thread and no normal paint would happen until it ends.
        lblExcelStatus.Refresh()
        ' A new MeadowData for every run keeps the lists and validation errors of an earlier run
        ' out of this one.
        meadowData = New MeadowData

        ' --- Initialize Meadow API connection
        AppMethodHelper.MeadowAPI = New MeadowAPIHelper.MeadowAPI(entity.MeadowAPIClientKey, AppMethodHelper.isMeadowSandbox)

        ' The API client above is built from the entity field as the location handler left it;
        ' SalesReceipts then looks the entity up again from the combo.
        SalesReceipts()  ' Process Sales receipts

        ' hideGUI suppresses the summary dialog. The choice of message uses ValidationErrors,
        ' which SalesReceipts replaces with a new list, so it reflects only this run.
        If Not hideGUI Then
            If meadowData.ValidationErrors.Count = 0 Then
                MessageBox.Show("Sales Receipt processing is completed", "Processing Complete", MessageBoxButtons.OK)
            Else
                MessageBox.Show("Sales Receipt processing is completed with errors." + vbLf + vbLf +
                                "Please review the processing logs.", "Processing Complete", MessageBoxButtons.OK)
            End If
        End If

        ' Moving the combo back to index 0 raises cmbSelectLocation_SelectedIndexChanged when the
        ' index actually changes; with more than one location, that handler hides and disables
        ' every process control.
        cmbSelectLocation.SelectedIndex = 0
        lblQBFileStatus.ForeColor = Color.Black
        lblQBFileStatus.Text = ""
        lblQBFileStatus.Refresh()

        ' --- hide single date picker
        dtCutoffDate.Visible = False
        dtReceipts.Visible = False
        ' Unchecking cbSingleDate raises its CheckedChanged handler, which hides all the per-type
        ' date pickers as well.
        cbSingleDate.Checked = False
        cbCutoffDate.Checked = False

        lblStatus.Text = ""
        lblStatus.Refresh()

        ' --- Reset form
        ResetForm()

    End Sub  ' btnProcessReceipts_Click


    ''' <summary>
    ''' Process Meadow Sales Receipts
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SalesReceipts()

        ' Enumerable linq.query 
        Dim getEntitySetting As IEnumerable(Of AppClassHelper.MeadowEntity)

        ' get selected entity
        entity = CType(cmbSelectLocation.SelectedItem, AppClassHelper.MeadowEntity)

        ' Initialize error messages list
        meadowData.ValidationErrors = New List(Of String)

        ' Both dates are assigned only after the cutoff check, so an early exit never uses them.
        Dim processStartDate As Date
        Dim processEndDate As Date

        ' The wait cursor goes up before the QB connection attempt, which can take a while; every
        ' exit path below calls NormalCursor.
        WaitCursor()

        ' --- Check if QB is connected
        If Not String.IsNullOrEmpty(entity.QBFullFileName) Then

            ' connect to QBD and set the QB file selected by the user
            lblQBFileStatus.ForeColor = Color.Red
            ' The label stays red while connecting and turns green only after isValidQBConnection
            ' succeeds.
            lblQBFileStatus.Text = "Connecting to " + Path.GetFileName(entity.QBFullFileName)
            lblQBFileStatus.Refresh()

            ' A new connection object is made for each run; the Finally at the end of this method
            ' closes it and clears the active file.
            qbconn = New QBSDKHelper.QBConnection  ' Instantiate a new QBSDKHelper object
            ' connInfo is a shared field, so both of its values are set here before Open and
            ' isValidQBConnection read them.
            connInfo.UseCurrentOpenQBFile = useCurrentOpenQBFile
            connInfo.QbFileAndPath = entity.QBFullFileName
            qbconn.Open(connInfo)

            ' --- Check if QB is initialized correctly
            If Not qbconn.isValidQBConnection(connInfo) Then
                lblQBFileStatus.ForeColor = Color.Red
                lblQBFileStatus.Text = "Not connected to QuickBooks"
                lblQBFileStatus.Refresh()
            Else
                ' --- Set active QB file
                ActiveQBFileAndPath = entity.QBFullFileName

                ' --- Display QB File on the screen
                lblQBFileStatus.ForeColor = Color.Green
                lblQBFileStatus.Text = Path.GetFileName(ActiveQBFileAndPath)
                lblQBFileStatus.Refresh()

                ' --- Check in the MeadowConnector Product
                If entity.MeadowID IsNot Nothing Then
                    ' The check-in runs only on a valid connection with a MeadowID set. This
                    ' method only ever sets checkedIn to True and never clears it.
                    Dim userID As String = "Meadow - " + entity.MeadowID
                    Dim checkInOK = APIHelper.CheckinModule.GeneralProductActivity(userID, "56", isTestWebAPI, My.Settings.ZALROVIOUserName, "https://vendor.example")

                    If checkInOK Then
                        checkedIn = True
                    End If

                End If
            End If
        End If

        ' get entity setting
        getEntitySetting = From x In appSettings.MeadowEntitySettings
                           Where x.Id = CType(cmbSelectLocation.SelectedItem, AppClassHelper.MeadowEntity).Id

        ' Single throws unless exactly one item matches, hence the Count guard. With zero or
        ' several matches, entity stays the combo's own item, and its dates drive the range.
        If getEntitySetting.Count = 1 Then
            entity = getEntitySetting.Single
        End If

        ' --- Cutoff date should be after the last processed date
        If cbCutoffDate.Checked And dtCutoffDate.Value.Date <= entity.ReceiptLastProcessed Then
            ' A cutoff on or before the last processed day leaves nothing to fetch. For example,
            ' last processed 3/10 with cutoff 3/10 is rejected, while cutoff 3/11 is allowed.
            MessageBox.Show("Cutoff Date is on or before the last processed Date (" + entity.ReceiptLastProcessed.ToShortDateString + ")")
            dbErrMessage = "Cutoff Date is on before the last processed Date (" + entity.ReceiptLastProcessed.ToShortDateString + ")"
            ' The Finally at the end of the method is not reached from here, so the connection
            ' opened above is closed and the cursor restored before exiting.
            If qbconn IsNot Nothing Then qbconn.Close()
            NormalCursor()
            Exit Sub
        End If

        ' --- set start and end date for Sales Receipt processing
        processStartDate = entity.ReceiptLastProcessed.AddDays(1)
        ' Date.Now keeps the time of day. A run on 3/15 at 10:00 after a last processed date of
        ' 3/10 gives start 3/11 00:00 and end 3/14 10:00.
        processEndDate = Date.Now.AddDays(-1)

        ' --- Select entered Sales Receipt date
        If dtReceipts.Checked And dtReceipts.Visible Then
            ' A checked and visible single-date picker sets both ends to that day.
            ' cbCutoffDate_CheckedChanged hides dtReceipts, so this path and the cutoff path don't
            ' combine.
            processStartDate = dtReceipts.Value.Date
            processEndDate = processStartDate
        End If

        ' --- change ending date if Cutoff Date is less than Now() - 1
        If cbCutoffDate.Checked And (dtCutoffDate.Value.Date < processEndDate) Then
            ' The cutoff's date part is compared to an end that still carries a time. With end
            ' 3/14 10:00 and cutoff 3/12, the end becomes 3/12 00:00; a cutoff of 3/14 also
            ' replaces it, with 3/14 00:00.
            processEndDate = dtCutoffDate.Value.Date
        End If

        ' --- get returns data
        Try
            ' Returns are fetched before sales. Each fetch has its own Try, so a failure in one
            ' only shows a message and the next fetch still runs.
            meadowData.ReturnsData(entity, processStartDate, processEndDate)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception Error", MessageBoxButtons.OK)
        Finally
            lblStatus.Text = ""
            lblStatus.Refresh()
        End Try

        ' Sales data uses the same range as the returns; the fetches fill the lists and
        ' ValidationErrors that the block below checks.
        Try
            ' --- get sales receipt data from Meadow
            meadowData.SalesData(entity, processStartDate, processEndDate)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception Error", MessageBoxButtons.OK)
        Finally
            lblStatus.Text = ""
            lblStatus.Refresh()
        End Try

        ' Receipts are posted only when the fetches recorded no validation errors and at least one
        ' payment summary exists.
        Try
            ' --- process validation errors
            If meadowData.ValidationErrors.Count = 0 Then

                ' --- Process receipts in QB
                If meadowData.PaymentSummaryList.Count > 0 Then
                    ' ProcessReceipts gets the same start and end dates that were used for
                    ' fetching.
                    ProcessReceipts(processStartDate, processEndDate)
                Else
                    LogEntry(logFile, "** No payments to process in the selected date range **")
                End If
            Else
                ' --- Log validation errors
                Dim errorMessage As String = ""
                ' Joins the errors as dash-prefixed lines, putting a line feed only before the
                ' second and later entries; errors A and B become "- A", line feed, "- B".
                For Each errorEntry As String In meadowData.ValidationErrors
                    If Not String.IsNullOrEmpty(errorMessage) Then
                        errorMessage += vbLf
                    End If
                    errorMessage += "- " + errorEntry
                Next
                MessageBox.Show("Sales Receipts were not created due the the following validation error(s):" + vbLf + vbLf + errorMessage, "Validation Error", MessageBoxButtons.OK)
            End If

            ' This sits after the If, so the completion line is logged on the validation-error
            ' path as well.
            LogEntry(logFile, "-- Sales Receipt Processing is completed --")

        Catch ex As Exception
            ' The message includes the stack trace, so the dialog alone shows where the posting
            ' failed.
            Dim errMessage = "Exception error while processing Sales Receipts." + vbLf + vbLf +
                             "Message: " + ex.Message + vbLf + vbLf + "Stack Trace: " + ex.StackTrace
            MessageBox.Show(errMessage, "Exception Error", MessageBoxButtons.OK)

        Finally
            lblStatus.Text = ""
            lblStatus.Refresh()

            ' The Finally closes the connection and clears qbComp and the active file on every
            ' path past this point, so the next run has to connect again.
            qbconn.Close()
            qbComp = Nothing
            ActiveQBFileAndPath = ""
            lblQBFileStatus.ForeColor = Color.Red
            lblQBFileStatus.Text = "Not connected to QuickBooks"
            lblQBFileStatus.Refresh()

            ' The cursor returns to normal only after the connection is closed and the labels are
            ' reset.
            NormalCursor()
        End Try

    End Sub  ' SalesReceipts


    ''' <summary>
    ''' Process Meadow Bills
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnProcessBills_Click(ByVal sender As System.Object, e As EventArgs) Handles btnProcessBills.Click

        ' --- Initialize Bills data
        lblExcelStatus.Text = "Initializing Bills data"
        ' The label is repainted before Bills blocks the UI thread.
        lblExcelStatus.Refresh()
        ' The fresh MeadowData gives this run an empty POList and error list.
        meadowData = New MeadowData

        ' --- Initialize Meadow API connection
        AppMethodHelper.MeadowAPI = New MeadowAPIHelper.MeadowAPI(entity.MeadowAPIClientKey, AppMethodHelper.isMeadowSandbox)

        ' Bills opens no QB connection itself; per its own comment, ProcessBills opens one and
        ' Bills closes it in its Finally.
        Bills()   ' Process Bills

        If Not hideGUI Then
            ' Unlike receipts, this message is the same whether or not errors were logged.
            MessageBox.Show("Bills processing is completed", "Processing Complete", MessageBoxButtons.OK)
        End If

        ' As with receipts, index 0 lets the location handler clear the process controls when the
        ' index changes.
        cmbSelectLocation.SelectedIndex = 0
        lblQBFileStatus.ForeColor = Color.Black
        lblQBFileStatus.Text = ""
        lblQBFileStatus.Refresh()
        lblStatus.Text = ""
        lblStatus.Refresh()

        ' --- hide single date pickers
        dtCutoffDate.Visible = False
        dtReceipts.Visible = False
        cbSingleDate.Checked = False
        cbCutoffDate.Checked = False

        ' --- Reset form
        ResetForm()

    End Sub

    ''' <summary>
    ''' Process Meadow Bills
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Bills()

        ' Enumerable linq.query 
        Dim getEntitySetting As IEnumerable(Of AppClassHelper.MeadowEntity)

        ' The wait cursor is set before the entity lookup, so the early exit below has to restore
        ' it.
        WaitCursor()

        ' get selected entity
        entity = CType(cmbSelectLocation.SelectedItem, AppClassHelper.MeadowEntity)

        ' get entity setting
        getEntitySetting = From x In appSettings.MeadowEntitySettings
                           Where x.Id = CType(cmbSelectLocation.SelectedItem, AppClassHelper.MeadowEntity).Id

        ' The same guard as for receipts: only a single matching setting replaces the combo's
        ' item.
        If getEntitySetting.Count = 1 Then
            entity = getEntitySetting.Single
        End If

        ' --- Cutoff date should be after the last processed date
        If cbCutoffDate.Checked And (dtCutoffDate.Value.Date <= entity.BillLastProcessed) Then
            ' With the GUI hidden, the rejection goes to the log instead of a dialog. No
            ' connection has been opened yet, so there is nothing to close.
            If hideGUI Then
                LogEntry(logFile, "Cutoff date is before the last processed date", True)
            Else
                dbErrMessage = "Cutoff date is on or before the last processed date (" + entity.BillLastProcessed.ToShortDateString + ")"
                MessageBox.Show(dbErrMessage)
            End If

            ' The early exit skips the Finally below, so the cursor is restored here.
            NormalCursor()
            Exit Sub
        End If

        ' The same derivation as for receipts, from BillLastProcessed; a last processed date of
        ' 3/10 run on 3/15 gives 3/11 through 3/14 at the current time.
        Dim processStartDate = entity.BillLastProcessed.AddDays(1)
        Dim processEndDate = Date.Now.AddDays(-1)

        ' The cutoff is applied before the single date here, which is the reverse of receipts.
        ' Checking either checkbox unchecks the other, so only one of these steps takes effect.
        If cbCutoffDate.Checked And dtCutoffDate.Value.Date < processEndDate Then
            processEndDate = dtCutoffDate.Value.Date
        End If

        ' The single-date picker overrides both ends. cbCutoffDate_CheckedChanged hides dtBills,
        ' so this can't follow a cutoff.
        If dtBills.Checked And dtBills.Visible Then
            processStartDate = dtBills.Value.Date
            processEndDate = processStartDate
        End If

        ' --- get data from Meadow for bill processing
        Try
            ' A fetch failure only shows a message. POList is then checked as-is below.
            meadowData.PurchaseOrderData(entity, processStartDate, processEndDate)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception Error", MessageBoxButtons.OK)
        Finally
            lblStatus.Text = ""
            lblStatus.Refresh()
        End Try

        ' -- Create bill in QBD
        Try
            ' Bills are created only when the fetch produced at least one purchase order;
            ' otherwise only a log line is written.
            If meadowData.POList.Count > 0 Then
                ProcessBills(processStartDate, processEndDate)
            Else
                LogEntry(logFile, "** No bills to process in the selected date range **")
            End If

            ' The completion line is logged on both branches.
            LogEntry(logFile, "-- Bill Processing is completed --")

        Catch ex As Exception
            Dim errMessage = "Exception error while processing Bills." + vbLf + vbLf +
                             "Message: " + ex.Message + vbLf + vbLf + "Stack Trace: " + ex.StackTrace
            MessageBox.Show(errMessage, "Exception Error", MessageBoxButtons.OK)

        Finally
            lblStatus.Text = ""
            lblStatus.Refresh()

            ' ProcessBills opens the connection to the location's file; this closes it.
            If qbconn IsNot Nothing Then qbconn.Close()
            ' The active file and status label are cleared as in SalesReceipts, so the form shows
            ' no connection after the run.
            qbComp = Nothing
            ActiveQBFileAndPath = ""
            lblQBFileStatus.ForeColor = Color.Red
            lblQBFileStatus.Text = "Not connected to QuickBooks"
            lblQBFileStatus.Refresh()

            NormalCursor()
        End Try

    End Sub  ' Bills

    ''' <summary>
    ''' Process Meadow Credits
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnProcessVendorCredits_Click(ByVal sender As System.Object, e As EventArgs) Handles btnProcessVendorCredits.Click

        ' The flag is cleared first, and the message below adds the error-log path only when it is
        ' True.
        manualCreditsProcessed = False

        ' --- Initialize Bills and and form data
        meadowData = New MeadowData

        ' --- Initialize Meadow API connection
        AppMethodHelper.MeadowAPI = New MeadowAPIHelper.MeadowAPI(entity.MeadowAPIClientKey, AppMethodHelper.isMeadowSandbox)

        ' With the GUI hidden, no completion message is shown.
        If Not hideGUI Then
            Dim msg As String = "Vendor Credits processing is completed"
            If manualCreditsProcessed Then
                ' logErrorFile is appended in full so the user can find the error log.
                msg += vbLf + vbLf + "Manual Credits and/or Revert Credits were processed in Meadow. Please review the processing error log:" + vbLf + vbLf + logErrorFile
            End If

            MessageBox.Show(msg, "Processing Complete", MessageBoxButtons.OK)
        End If

        ' Resetting the location index lets the combo handler clear the controls when the index
        ' changes.
        cmbSelectLocation.SelectedIndex = 0
        lblQBFileStatus.ForeColor = Color.Black
        lblQBFileStatus.Text = ""
        lblQBFileStatus.Refresh()

    End Sub

    ''' <summary>
    ''' Process Meadow JEs for Cash Drop
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnCashDrop_Click(ByVal sender As System.Object, e As EventArgs) Handles btnCashDrop.Click

        ' A fresh MeadowData and a new API client are created from the current entity, as in the
        ' other handlers.
        meadowData = New MeadowData

        ' --- Initialize Meadow API connection
        AppMethodHelper.MeadowAPI = New MeadowAPIHelper.MeadowAPI(entity.MeadowAPIClientKey, AppMethodHelper.isMeadowSandbox)

        ' The completion message is skipped when hideGUI is set.
        If Not hideGUI Then
            MessageBox.Show("Cash movement Journal Entry processing is completed", "Processing Complete", MessageBoxButtons.OK)
        End If

        cmbSelectLocation.SelectedIndex = 0
        lblQBFileStatus.ForeColor = Color.Black
        lblQBFileStatus.Text = ""
        lblQBFileStatus.Refresh()

    End Sub

    ''' <summary>
    ''' Process inventory adjustments as a Journal Entry
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnInvAdjustment_Click(ByVal sender As System.Object, e As EventArgs) Handles btnInvAdjustment.Click

        ' --- Initialize form data
        meadowData = New MeadowData
        ' --- Initialize Meadow API connection
        AppMethodHelper.MeadowAPI = New MeadowAPIHelper.MeadowAPI(entity.MeadowAPIClientKey, AppMethodHelper.isMeadowSandbox)

        ' As in the other handlers, the message appears only when the GUI is shown.
        If Not hideGUI Then
            MessageBox.Show("Inventory adjustment Journal Entry processing is completed", "Processing Complete", MessageBoxButtons.OK)
        End If

        cmbSelectLocation.SelectedIndex = 0
        lblQBFileStatus.ForeColor = Color.Black
        lblQBFileStatus.Text = ""
        lblQBFileStatus.Refresh()

    End Sub

#End Region

#Region "Menu Items"
    ''' <summary>
    ''' One handler serves both the Exit button and the File menu item; closing the form leads to
    ''' Main_FormClosed.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click, menuFileExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Releases the data object and the QB connection when the form closes. The null checks cover
    ''' closing before any run created them.
    ''' </summary>
    Private Sub Main_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

        If meadowData IsNot Nothing Then meadowData.Close()

        ' check if QBD application was open by this program and close if it open
        If qbconn IsNot Nothing Then qbconn.Close()

    End Sub

    ''' <summary>
    ''' Single-date and cutoff are mutually exclusive. Unchecking cbCutoffDate here raises its
    ''' handler, and the receipts picker is always shown while the others follow the processing
    ''' flags.
    ''' </summary>
    Private Sub cbSingleDate_CheckedChanged(sender As Object, e As EventArgs) Handles cbSingleDate.CheckedChanged
        If cbSingleDate.Checked Then
            lblCutoffDate.Visible = False
            dtCutoffDate.Visible = False
            cbCutoffDate.Checked = False
            dtReceipts.Visible = True
            dtBills.Visible = AppMethodHelper.processingBills
            dtVendorCredits.Visible = AppMethodHelper.processingVendorCredits
            dtCashDrop.Visible = AppMethodHelper.processingCashDrop
            dtInvAdjustment.Visible = AppMethodHelper.processingInvAdjustment
        Else
            dtReceipts.Visible = False
            dtBills.Visible = False
            dtVendorCredits.Visible = False
            dtCashDrop.Visible = False
            dtInvAdjustment.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Unchecking cbSingleDate raises its handler, which hides all the per-type pickers; receipts
    ''' and bills are then hidden again here.
    ''' </summary>
    Private Sub cbCutoffDate_CheckedChanged(sender As Object, e As EventArgs) Handles cbCutoffDate.CheckedChanged
        If cbCutoffDate.Checked Then
            lblCutoffDate.Visible = True
            dtCutoffDate.Visible = True
            cbSingleDate.Checked = False
            dtReceipts.Visible = False
            dtBills.Visible = False
        Else
            lblCutoffDate.Visible = False
            dtCutoffDate.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Cancel keeps focus on the picker until the date is valid. On 3/15, choosing 3/15 or later is
    ''' rejected and 3/14 is accepted.
    ''' </summary>
    Private Sub dtCutoffDate_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles dtCutoffDate.Validating
        ' A hidden picker is not in use; checking it would cancel a Close from Main_Load.
        If dtCutoffDate.Visible AndAlso dtCutoffDate.Value.Date >= Date.Now.Date Then
            MessageBox.Show("The Cutoff Date cannot be the current date or a future date.", "Invalid Cutoff Date", MessageBoxButtons.OK)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The initializing flag suppresses this handler while SetupLocationSelection rebuilds the
    ''' combo.
    ''' </summary>
    Private Sub cmbSelectLocation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSelectLocation.SelectedIndexChanged

        If Not initializing Then

            ' The title is reset each time so the location name appended below doesn't pile up.
            Me.Text = My.Application.Info.Title  ' Display it again

            ' The clearing branch runs only when more than one item exists; a single-item list
            ' always takes the Else branch, so its one location loads even at index 0.
            If cmbSelectLocation.SelectedIndex <= 0 And cmbSelectLocation.Items.Count > 1 Then   ' BUILD 1.3.11024 QC#756 If more than one location is available

                lblReceiptsProcessed.Text = ""
                lblBillsProcessed.Text = ""
                lblVendorCreditsProcessed.Text = ""
                lblDropProcessed.Text = ""
                lblInvAdjustmentProcessed.Text = ""
                ' ResetForm adds SelectedLocation to the title only when it is non-empty, so
                ' clearing it keeps the title plain.
                SelectedLocation = ""

                cbSingleDate.Visible = False
                lblSingleDate.Visible = False

                cbProcessReceipts.Checked = False
                btnProcessReceipts.Enabled = False
                cbProcessReceipts.Visible = False

                cbProcessBills.Checked = False
                btnProcessBills.Enabled = False
                cbProcessBills.Visible = False

                cbProcessVendorCredits.Checked = False
                btnProcessVendorCredits.Enabled = False
                cbProcessVendorCredits.Visible = False

                cbCashDrop.Checked = False
                btnCashDrop.Enabled = False
                cbCashDrop.Visible = False

                cbInvAdjustment.Checked = False
                btnInvAdjustment.Enabled = False
                cbInvAdjustment.Visible = False

                cbProcessSelected.Visible = False
                cbProcessSelected.Checked = False
                btnProcessSelected.Visible = False
                btnProcessSelected.Enabled = False

            Else

                Me.Text = Me.Text + " (" + cmbSelectLocation.Text + ")"

                cbSingleDate.Visible = True
                lblSingleDate.Visible = True

                ' A fresh entity is used when no single setting matches; its dates are then the
                ' type's defaults.
                entity = New AppClassHelper.MeadowEntity  ' initialize entity

                Dim getEntitySetting = From x In appSettings.MeadowEntitySettings
                                   Where x.Id = CType(cmbSelectLocation.SelectedItem, AppClassHelper.MeadowEntity).Id

                If getEntitySetting.Count = 1 Then
                    entity = getEntitySetting.Single
                End If

                ' Receipts always pass True; the other four rows follow their processing flags.
                SetButtonAndDate(lblReceiptsProcessed, btnProcessReceipts, cbProcessReceipts, entity.ReceiptLastProcessed, dtReceipts, True)
                SetButtonAndDate(lblBillsProcessed, btnProcessBills, cbProcessBills, entity.BillLastProcessed, dtBills, AppMethodHelper.processingBills)
                SetButtonAndDate(lblVendorCreditsProcessed, btnProcessVendorCredits, cbProcessVendorCredits, entity.BillCreditLastProcessed, dtVendorCredits, AppMethodHelper.processingVendorCredits)
                SetButtonAndDate(lblDropProcessed, btnCashDrop, cbCashDrop, entity.DropLastProcessed, dtCashDrop, AppMethodHelper.processingCashDrop)
                SetButtonAndDate(lblInvAdjustmentProcessed, btnInvAdjustment, cbInvAdjustment, entity.InvAdjustLastProcessed, dtInvAdjustment, AppMethodHelper.processingInvAdjustment)
                ' Or evaluates every flag. The combined checkbox and button appear when any
                ' optional type is enabled; otherwise the receipts checkbox is hidden instead.
                If AppMethodHelper.processingBills Or AppMethodHelper.processingVendorCredits Or AppMethodHelper.processingCashDrop Or AppMethodHelper.processingInvAdjustment Then
                    cbProcessSelected.Visible = True
                    cbProcessSelected.Checked = False
                    btnProcessSelected.Visible = True
                    btnProcessSelected.Enabled = False
                Else
                    cbProcessReceipts.Visible = False
                End If

                ' SelectedLocation is passed to the settings dialog below and used later in the
                ' title.
                SelectedLocation = cmbSelectLocation.Text

                ' The setup prompt appears when the item's PartialEntityData has no value or is
                ' True.
                If Not CType(cmbSelectLocation.SelectedItem, AppClassHelper.MeadowEntity).PartialEntityData.HasValue OrElse (CType(cmbSelectLocation.SelectedItem, AppClassHelper.MeadowEntity) IsNot Nothing AndAlso CType(cmbSelectLocation.SelectedItem, AppClassHelper.MeadowEntity).PartialEntityData = True) Then
                    Dim result As DialogResult = MessageBox.Show("Settings information for " & CType(cmbSelectLocation.SelectedItem, AppClassHelper.MeadowEntity).EntityName + " is incomplete." + vbLf + vbLf + " Do you want to complete the setup?", "Incomplete Setup", MessageBoxButtons.YesNo)

                    If result = DialogResult.No Then

                        ' The flag is raised around the rebuild so SetupLocationSelection doesn't
                        ' re-enter this handler.
                        initializing = True
                        SetupLocationSelection()
                        initializing = False
                        Return
                    Else
                        Dim frmAppSettings As New AppSettingsTree

                        Dim hideRun As Boolean = True
                        ' hideRun is True when the dialog is opened from here.
                        frmAppSettings.LoadSettings(SelectedLocation, hideRun)
                        frmAppSettings.ShowDialog()

                        ' local common data folder
                        If Not String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then
                            ' Settings are reloaded from the common data folder so the edits made
                            ' in the dialog take effect.
                            appSettings = New AppClassHelper.AppSettings(My.Settings.CommonDataFolder)

                            EstablishFoldersAndFiles()
                            ' Rebuilt with the flag down, so this handler reads the location again.
                            SetupLocationSelection()
                        End If

                    End If

                    ' Returning here skips the picker reset at the end of the handler.
                    Return
                End If

            End If

        End If

        ' After every location change, the single-date mode is cleared and all per-type pickers
        ' hidden, so a date chosen for one location isn't reused for another.
        cbSingleDate.Checked = False
        dtReceipts.Visible = False
        dtBills.Visible = False
        dtVendorCredits.Visible = False
        dtCashDrop.Visible = False
        dtInvAdjustment.Visible = False

    End Sub

    ''' <summary>
    ''' Opens the log chooser; ViewLogs handles its own exceptions.
    ''' </summary>
    Private Sub lnkViewLogs_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkViewLogs.LinkClicked
        ViewLogs()

    End Sub
#End Region

#Region "Support Procedures"

    ''' <summary>
    ''' Set cursor to normal
    ''' </summary>
    ''' <remarks>Turn off Hourglass</remarks>
    Private Sub NormalCursor()
        Me.UseWaitCursor = False  ' This was needed in addition to the below change for the cursor to change back to normal
        Me.Cursor = Cursors.Default
        ' DoEvents lets the cursor change show before the caller continues.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Set cursor to Hourglass
    ''' </summary>
    ''' <remarks>Turn on Hourglass</remarks>
    Private Sub WaitCursor()
        ' Both the form cursor and UseWaitCursor are set, and DoEvents shows the hourglass before
        ' the blocking work starts.
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        Application.DoEvents()
    End Sub


    ''' <summary>
    ''' Set form to initial conditions
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResetForm()

        ' The title is built as base text, then the location when one is selected, then demoText.
        Me.Text = "Meadow to QuickBooks Desktop Connector"
        If Not String.IsNullOrEmpty(SelectedLocation) Then
            Me.Text = Me.Text + " (" + SelectedLocation + ")"
        End If
        Me.Text = Me.Text + demoText

        lblStatus.Text = ""
        lblReceiptsProcessed.Text = ""
        lblBillsProcessed.Text = ""
        lblDropProcessed.Text = ""
        ' Unchecking the pickers means a later run ignores the single dates until the user checks
        ' one again.
        dtReceipts.Checked = False
        dtBills.Checked = False
        dtVendorCredits.Checked = False
        dtCashDrop.Checked = False
        dtInvAdjustment.Checked = False
        lblExcelStatus.ForeColor = Color.Black
        lblExcelStatus.Text = ""
        lblExcelStatus.Refresh()
        manualCreditsProcessed = False
        cbSingleDate.Checked = False

        dtReceipts.Visible = False
        dtBills.Visible = False
        dtVendorCredits.Visible = False
        dtCashDrop.Visible = False
        dtInvAdjustment.Visible = False

        ' cutoff date must be before the current date
        If dtCutoffDate.Value.Date >= Date.Now.Date Then
            ' Keeps the cutoff picker valid for dtCutoffDate_Validating: on 3/15, a value of 3/15
            ' becomes 3/14, keeping the current time.
            dtCutoffDate.Value = Date.Now.AddDays(-1)
        End If

        Try

            ' The setup prompt repeats until the folder setting and both lists are non-empty, or
            ' until the user answers No.
            While True

                ' Or evaluates all three tests, so appSettings must already exist even when the
                ' folder setting is empty.
                If String.IsNullOrEmpty(My.Settings.CommonDataFolder) Or appSettings.QBFileInfoList.Count = 0 Or appSettings.MeadowEntitySettings.Count = 0 Then

                    Dim result As DialogResult = MessageBox.Show("The setup process is incomplete. Do you want to complete the setup?", "Incomplete Setup", MessageBoxButtons.YesNo)

                    ' After Close, the loop exits and the code below the loop still runs.
                    If result = DialogResult.No Then  ' No, cancel the processing
                        Me.Close()
                        Exit While
                    Else
                        Dim frmAppSettings As New AppSettingsTree

                        ' The dialog gets hideRun True only once a common data folder is set.
                        Dim hideRun As Boolean = False
                        If Not String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then
                            hideRun = True
                        End If

                        frmAppSettings.LoadSettings(SelectedLocation, hideRun)
                        frmAppSettings.ShowDialog()

                        ' local common data folder
                        If Not String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then
                            ' Reloading here lets the next pass of the loop test the updated
                            ' lists.
                            appSettings = New AppClassHelper.AppSettings(My.Settings.CommonDataFolder)
                            EstablishFoldersAndFiles()
                        End If

                    End If

                Else   ' Exit the while loop

                    ' --- Establish folders and file paths
                    appSettings = New AppClassHelper.AppSettings(My.Settings.CommonDataFolder)
                    ' On the complete path, settings are loaded and folders established once
                    ' before the loop exits.
                    EstablishFoldersAndFiles()
                    Exit While
                End If


            End While

            ' The combo is rebuilt after settings are final, then the panel is centered for the
            ' current size.
            SetupLocationSelection()
            ResizeObjects()

        Catch ex As Exception
            ' Any failure while resetting closes the form.
            MessageBox.Show("Error in ResetForm:" + vbLf + vbLf + ex.Message, "ResetForm Error", MessageBoxButtons.OK)
            Me.Close()
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' Integer division centers the panel: a client width of 800 and a panel width of 300 give Left
    ''' = 400 - 150 = 250.
    ''' </summary>
    Private Sub ResizeObjects()

        ' ==== Begin Center Selection Panel in Client Window ====
        panSelection.Left = (Me.ClientSize.Width \ 2) - (panSelection.Width \ 2)
        ' ==== End Center Selection Panel in Client Window ====

    End Sub

    ''' <summary>
    ''' Shared, so it depends only on the shared logFolder and no form state.
    ''' </summary>
    Private Shared Sub ViewLogs()

        Dim myOpenFileDialog As OpenFileDialog = New OpenFileDialog()

        Try
            myOpenFileDialog.AddExtension = True

            myOpenFileDialog.AddExtension = True
            myOpenFileDialog.InitialDirectory = logFolder
            ' Four filter entries; the last matches only files with Error in the name, for both
            ' .log and .xlsx.
            myOpenFileDialog.Filter = "All Logs and Summaries|*.log; *.xlsx|All Logs|*.log|All Summaries|*.xlsx|Error Logs and Summaries|*Error*.log; *Error*.xlsx"

            ' display the open window dialog box
            Dim dlgResult As System.Windows.Forms.DialogResult = myOpenFileDialog.ShowDialog
            If dlgResult = System.Windows.Forms.DialogResult.OK Then
                ' CheckFileExists and CheckPathExists are dialog options that default to True;
                ' when set, the dialog itself refuses names that don't exist.
                If (myOpenFileDialog.CheckFileExists And myOpenFileDialog.CheckPathExists) Then
                    ' Process.Start opens the chosen log or summary in the program associated with
                    ' its extension.
                    Process.Start(myOpenFileDialog.FileName)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Exception when attempting to access the Log files" + vbLf + vbLf + "Message: " + ex.Message + vbLf + vbLf + "Stack Trace: " + ex.StackTrace.ToString, "Log FIles Error", MessageBoxButtons.OK)
        End Try

    End Sub

    ''' <summary>
    ''' After the settings dialog closes, settings are reloaded, folders re-established and the form
    ''' reset, so the edits show at once.
    ''' </summary>
    Private Sub CallAppSettingsTreeForm(ByVal compName As String)
        ' --- Create an instance of the form
        Dim frmAppSettings As New AppSettingsTree

        ' --- Load settings and open form
        frmAppSettings.LoadSettings(compName, True)

        lblStatus.Text = ""
        lblStatus.Refresh()
        frmAppSettings.ShowDialog()

        appSettings = New AppClassHelper.AppSettings(My.Settings.CommonDataFolder)

        EstablishFoldersAndFiles()
        ResetForm()
    End Sub

    ''' <summary>
    ''' Any exception from the delete dialog is dropped, and ResetForm runs either way.
    ''' </summary>
    Private Sub CallDeleteTransactionsForm(ByVal compName As String)
        ' --- Create an instance of the form
        Dim frmDeleteTrans As New DeleteTransactions

        ' --- Load settings and open form
        frmDeleteTrans.LoadSettings()

        lblStatus.Text = ""
        lblStatus.Refresh()
        Try
            frmDeleteTrans.ShowDialog()
        Catch ex As Exception
        End Try


        ResetForm()
    End Sub

#End Region

End Class
