' Deletes QuickBooks sales receipts and "Sales COGS" journal entries for one chosen entity over a
' chosen date range. LoadSettings fills the entity combo with a placeholder at index 0 and resets
' the controls. Picking a real entity opens that entity's QuickBooks file through qbconn and
' connInfo, reads the book closing date from its preferences and pushes the start date past it.
' The process button deletes matching receipts first, then journal entries; each step queries by
' date range, keeps only items whose class matches the entity, deletes them one at a time and logs
' each result. Afterwards ResetLocation closes the file and returns the combo to the placeholder,
' so the next run needs a fresh entity choice.
Imports System.IO
Imports QBSDKHelperV2.QBSDKHelper
Imports AppClassHelper

Public Class DeleteTransactions
    ''' <summary>
    ''' Display text of the last real entity picked in the combo.
    ''' </summary>
    Dim selectedMeadowLocation As String
    ''' <summary>
    ''' Bound as the combo's DataSource; index 0 is always the "&lt;Select Entity&gt;" placeholder
    ''' inserted by SetupLocationSelection, and configured entities follow from index 1.
    ''' </summary>
    Dim meadowEntityList As List(Of MeadowEntity)
    Dim defaultProcessDate As Date
    ''' <summary>
    ''' While True, the change handlers for the combo, the start date and cbSales skip their logic,
    ''' so LoadSettings can set control values without triggering connections or date corrections.
    ''' </summary>
    Dim initializing As Boolean
    Dim lbEntityLastIndex As Integer
    ''' <summary>
    ''' Preferences read from the open file; only its accounting closing date is used, to fill
    ''' bookCloseDate.
    ''' </summary>
    Dim qbPreferences As Preferences
    ''' <summary>
    ''' Last day of the closed period for the connected file, or Nothing when no file is open or the
    ''' file has no closing date; start dates on or before it are refused.
    ''' </summary>
    Dim bookCloseDate? As Date
    ''' <summary>
    ''' Reused buffer for each log line written during deletion.
    ''' </summary>
    Dim msg As String

    ''' <summary>
    ''' Puts the form in its startup state: nothing connected, dates at today, no transaction type
    ''' chosen. It must run before the form is used because it also builds and binds the entity
    ''' list.
    ''' </summary>
    Friend Sub LoadSettings()
        Try
            defaultProcessDate = DateTime.Now
            bookCloseDate = Nothing

            lblStatus.Text = ""
            lblQBFileStatus.ForeColor = Color.Red
            lblQBFileStatus.Text = "Not Connected"

            SetupLocationSelection()

            lbEntityLastIndex = -1

            ' Set only after the combo is bound, so it guards just the date and checkbox
            ' assignments below.
            initializing = True

            dtStartDelete.Value = defaultProcessDate
            dtStartDelete.Enabled = False
            ' With the end picker unchecked, the delete queries use the start date as both ends of
            ' the range, which covers a single day.
            dtEndDelete.Value = defaultProcessDate
            dtEndDelete.Checked = False
            gbTransactions.Enabled = False
            cbSales.Checked = False
            cbCOGS.Checked = False
            btnProcess.Enabled = True

            initializing = False

        Catch ex As Exception
            MessageBox.Show("Error Initializing Delete Transactions Form: " & vbLf & vbLf & ex.Message, "Initialize Error", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the combo source from the saved entity settings, with the placeholder first so that
    ''' index 0 never stands for a real entity.
    ''' </summary>
    Private Sub SetupLocationSelection()
        meadowEntityList = New List(Of MeadowEntity)
        If Not (appSettings.MeadowEntitySettings Is Nothing) Then
            For Each entitySetting In appSettings.MeadowEntitySettings
                meadowEntityList.Add(entitySetting)
            Next
        End If
        Dim newMeadowEntity = New MeadowEntity
        newMeadowEntity.EntityName = "<Select Entity>"
        meadowEntityList.Insert(0, newMeadowEntity)
        cmbSelectLocation.DisplayMember = "EntityName"
        cmbSelectLocation.ValueMember = "EntityName"
        cmbSelectLocation.DataSource = meadowEntityList
        cmbSelectLocation.SelectedIndex = 0

        ' A count of 1 means no entity is configured and only the placeholder is listed; the file
        ' lookup then runs against the placeholder's file name and reports an error unless exactly
        ' one file entry matches.
        If meadowEntityList.Count = 1 Then
            Dim selectedEntity As MeadowEntity = cmbSelectLocation.SelectedItem
            Dim qbFileInfoList = appSettings.QBFileInfoList.Where(Function(x) x.QBPathOrRealm = selectedEntity.QBFullFileName)
            If qbFileInfoList.Count = 1 Then
                lblStatus.Text = ""
            Else
                lblStatus.Text = ""
                MessageBox.Show("Error looking up QuickBooks file informtion." & vbLf & vbLf &
                                "Verify QuickBooks File and Entity settings.", "QB Error", MessageBoxButtons.OK)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Entry point for choosing an entity: it either resets the form or connects to the entity's
    ''' file, then reads the closing date and re-checks the start date.
    ''' </summary>
    Private Sub cmbSelectLocation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSelectLocation.SelectedIndexChanged
        If Not (initializing) Then
            ' Index 0 (placeholder) or -1 (no selection) resets the form, but only when at least
            ' one real entity exists besides the placeholder.
            If (cmbSelectLocation.SelectedIndex <= 0 And cmbSelectLocation.Items.Count > 1) Then
                ResetLocation()
            Else
                Try
                    selectedMeadowLocation = cmbSelectLocation.Text
                    dtStartDelete.Enabled = True
                    dtEndDelete.Enabled = True
                    gbTransactions.Enabled = True
                    bookCloseDate = Nothing


                    ' SelectedItem is typed Object, so QBFullFileName is read through late binding
                    ' on the bound MeadowEntity; an entity with no file name skips the connect
                    ' step and keeps whatever connection already exists.
                    If Not (String.IsNullOrEmpty(cmbSelectLocation.SelectedItem.QBFullFileName)) Then
                        WaitCursor()

                        lblQBFileStatus.ForeColor = Color.Red
                        lblQBFileStatus.Text = "Connecting to " & Path.GetFileName(cmbSelectLocation.SelectedItem.QBFullFileName)
                        lblQBFileStatus.Refresh()

                        ' The connection to a previously selected location's file is closed first.
                        If qbconn IsNot Nothing Then qbconn.Close()
                        qbconn = New QBConnection
                        ' connInfo is reused for every selection, so both fields are overwritten
                        ' here before Open reads them.
                        connInfo.UseCurrentOpenQBFile = useCurrentOpenQBFile
                        connInfo.QbFileAndPath = cmbSelectLocation.SelectedItem.QBFullFileName
                        qbconn.Open(connInfo)

                        If Not (qbconn.isValidQBConnection(connInfo)) Then
                            lblQBFileStatus.ForeColor = Color.Red
                            lblQBFileStatus.Text = "Not connected to QuickBooks"
                            lblQBFileStatus.Refresh()
                        Else
                            ' ActiveQBFileAndPath is set only on a valid connection; the delete
                            ' loops check it and do nothing while it is empty.
                            ActiveQBFileAndPath = cmbSelectLocation.SelectedItem.QBFullFileName
                            lblQBFileStatus.ForeColor = Color.Green
                            lblQBFileStatus.Text = Path.GetFileName(ActiveQBFileAndPath)
                            lblQBFileStatus.Refresh()
                        End If

                        RegularCursor()
                    End If

                    ' Repeats the status check after the optional connect, so the label also
                    ' reflects a connection kept from an earlier selection.
                    If Not (qbconn.isValidQBConnection(connInfo)) Then
                        lblQBFileStatus.ForeColor = Color.Red
                        lblQBFileStatus.Text = "Not connected to QuickBooks"
                        lblQBFileStatus.Refresh()
                    Else
                        lblQBFileStatus.ForeColor = Color.Green
                        lblQBFileStatus.Text = IO.Path.GetFileName(ActiveQBFileAndPath)
                        lblQBFileStatus.Refresh()
                    End If

                    ' Preferences are only requested over a valid connection; on an SDK error the
                    ' method exits and bookCloseDate stays Nothing, so no closed-period check
                    ' applies.
                    If qbconn.isValidQBConnection(connInfo) Then
                        Dim preferencesAction As New PreferencesQuery
                        qbPreferences = preferencesAction.GetPreferences(qbconn, qbResponse)
                        If Not (qbResponse.isValidResponse) Then
                            MessageBox.Show("QB SDK error retrieving the Preferences." & vbLf & vbLf &
                                            "Code: " & qbResponse.StatusCode & vbLf & vbLf &
                                            "Message: " & qbResponse.StatusMessage, "SDK Error", MessageBoxButtons.OK)
                            Exit Sub
                        End If

                        ' For a closing day D, bookCloseDate becomes D with the time dropped, and
                        ' any start date up to and including D is later moved to D+1.
                        If (qbPreferences.AccountingPreferences.ClosingDate.HasValue) Then
                            bookCloseDate = qbPreferences.AccountingPreferences.ClosingDate.Value.Date
                        End If
                        ' A start date already in the closed period is moved out of it as well.
                        dtStartDelete_ValueChanged(dtStartDelete, EventArgs.Empty)
                    End If

                Catch ex As Exception
                    MessageBox.Show("Cannot retrieve the Preferences for the selected QuickBooks file." & vbLf & vbLf & ex.Message, "File Error", MessageBoxButtons.OK)
                    Exit Sub
                End Try
            End If
        End If
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns the form to the no-entity state: clears the closing date, disables and clears the
    ''' inputs, closes the QuickBooks file and selects the placeholder. Used after processing and
    ''' when the placeholder is chosen.
    ''' </summary>
    Private Sub ResetLocation()
        bookCloseDate = Nothing
        gbTransactions.Enabled = False
        dtStartDelete.Enabled = False
        dtEndDelete.Enabled = False
        dtEndDelete.Checked = False
        cbSales.Checked = False
        cbCOGS.Checked = False
        CloseQBFile()
        cmbSelectLocation.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Enables processing when either transaction type is checked and disables it when both are
    ''' cleared.
    ''' </summary>
    Private Sub cbSales_CheckedChanged(sender As Object, e As EventArgs) Handles cbSales.CheckedChanged
        If Not (initializing) Then
            If (cbSales.Checked Or cbCOGS.Checked) Then
                btnProcess.Enabled = True
            Else
                btnProcess.Enabled = False
            End If
        End If
    End Sub

    Private Sub dtStartDelete_ValueChanged(sender As Object, e As EventArgs) Handles dtStartDelete.ValueChanged
        If Not (initializing) Then
            ' Dates are compared without time, so a start on the closing day itself is also moved.
            ' Setting Value raises this handler again, and the second pass finds D+1 after D and
            ' changes nothing.
            If (bookCloseDate.HasValue AndAlso dtStartDelete.Value.Date <= bookCloseDate.Value) Then
                dtStartDelete.Value = bookCloseDate.Value.AddDays(1)
                MessageBox.Show("Start Date is in a closed period. Setting the date outside of the closed period date.", "Invalid Start Date", MessageBoxButtons.OK)
            End If
        End If
        ' An active end date earlier than the start is raised to the start, so the range never
        ' runs backwards.
        If ((dtEndDelete.Checked) And (dtEndDelete.Value < dtStartDelete.Value)) Then
            dtEndDelete.Value = dtStartDelete.Value
        End If
        gbTransactions.Enabled = True
    End Sub

    ''' <summary>
    ''' Same rule when the end date itself changes: a checked end date cannot fall before the start
    ''' date.
    ''' </summary>
    Private Sub dtEndDelete_ValueChanged(sender As Object, e As EventArgs) Handles dtEndDelete.ValueChanged
        If ((dtEndDelete.Checked) And (dtEndDelete.Value < dtStartDelete.Value)) Then
            dtEndDelete.Value = dtStartDelete.Value
        End If
    End Sub

    ''' <summary>
    ''' Runs the chosen deletions in a fixed order, receipts first and then journal entries, and
    ''' then resets the form, which closes the QuickBooks file.
    ''' </summary>
    Private Sub btnProcess_Click(sender As Object, e As EventArgs) Handles btnProcess.Click
        WaitCursor()

        If (cbSales.Checked) Then
            DeleteSalesReceiptTransactions()
        End If

        If (cbCOGS.Checked) Then
            ' The same text serves as the exact RefNumber to match and as the label used in log
            ' lines and messages.
            DeleteJournalEntryTransactions("Sales COGS", "Sales COGS")
        End If

        MessageBox.Show("Processing is completed.", "Delete Transactions", MessageBoxButtons.OK)

        ' Closes the connection and clears the entity, so a later run must pick the entity again
        ' and reconnect.
        ResetLocation()

        RegularCursor()
    End Sub

    ''' <summary>
    ''' Releases the QuickBooks connection when the form goes away, whatever state it was left in.
    ''' </summary>
    Private Sub DeleteTransactions_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If ((qbconn) IsNot Nothing) Then
            qbconn.Close()
        End If
    End Sub
    ''' <summary>
    ''' Closes the connection and clears qbComp and ActiveQBFileAndPath; with the path empty, any
    ''' later delete attempt skips every transaction.
    ''' </summary>
    Private Sub CloseQBFile()
        WaitCursor()

        lblQBFileStatus.ForeColor = Color.Red
        lblQBFileStatus.Text = "Closing Connection to " & Path.GetFileName(ActiveQBFileAndPath)
        lblQBFileStatus.Refresh()

        If ((qbconn) IsNot Nothing) Then
            qbconn.Close()
        End If
        qbComp = Nothing
        ActiveQBFileAndPath = ""

        lblQBFileStatus.ForeColor = Color.Red
        lblQBFileStatus.Text = "Not connected"
        lblQBFileStatus.Refresh()

        RegularCursor()
    End Sub

    Private Sub RegularCursor()
        Me.UseWaitCursor = False
        Me.Cursor = Cursors.Default
        ' DoEvents lets the cursor and status label repaint before the next long SDK call; it also
        ' processes any other queued UI events.
        Application.DoEvents()
    End Sub

    Private Sub WaitCursor()
        Me.Cursor = Cursors.WaitCursor
        Me.UseWaitCursor = True
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Queries sales receipts for the entity's customer list ID within the date range, keeps those
    ''' whose class matches the entity, then deletes each one and logs the outcome.
    ''' </summary>
    Private Sub DeleteSalesReceiptTransactions()
        Dim SalesReceiptsInQB As New List(Of SalesReceipt)
        Try
            Dim receiptQuery As New SalesReceiptQuery

            Dim deptIDList As New List(Of String)
            ' The entity filter holds one list ID, the entity's QBReceiptCustomerItemID.
            deptIDList.Add(cmbSelectLocation.SelectedItem.QBReceiptCustomerItemID)
            receiptQuery.EntityFilter.ListIDList = deptIDList

            receiptQuery.DateRangeFilter.FromTxnDate = dtStartDelete.Value
            ' The end date is used only when checked and strictly later than the start; otherwise
            ' both ends equal the start date. Example: start on day 5 with end unchecked queries
            ' day 5 to day 5.
            If ((dtEndDelete.Checked) And (dtEndDelete.Value > dtStartDelete.Value)) Then
                receiptQuery.DateRangeFilter.ToTxnDate = dtEndDelete.Value
            Else
                receiptQuery.DateRangeFilter.ToTxnDate = dtStartDelete.Value
            End If

            SalesReceiptsInQB = receiptQuery.QueryList(qbconn, qbResponse)
            ' An invalid response becomes an empty list, so nothing is deleted and no message is
            ' shown.
            If Not (qbResponse.isValidResponse) Then
                SalesReceiptsInQB = New List(Of SalesReceipt)
            End If

            'Filter by ClassID - entities use QB Classes to indicate Meadow Locations
            Dim classID As String = cmbSelectLocation.SelectedItem.QBClassID
            If (SalesReceiptsInQB.Count > 0) Then
                ' Walking backwards lets RemoveAt drop items without shifting the indexes still to
                ' be visited.
                For i = SalesReceiptsInQB.Count - 1 To 0 Step -1
                    Dim receipt As SalesReceipt = SalesReceiptsInQB(i)
                    Dim isClassMatched As Boolean = False

                    ' Only the receipt-level class is compared with the entity's QBClassID.
                    If (receipt.ClassRef.ListID = classID) Then
                        isClassMatched = True
                    End If

                    If Not (isClassMatched) Then
                        SalesReceiptsInQB.RemoveAt(i)
                    End If
                Next
            End If

        Catch ex As Exception
            ' Any exception while querying or filtering empties the list, so a partly filtered
            ' result is never deleted.
            SalesReceiptsInQB = New List(Of SalesReceipt)
            LogEntry(logErrorFile, "Exception error reading Sales Receipts: " & ex.Message, True)
            MessageBox.Show("Exception error reading Sales Receipts. Nothing is deleted." & vbLf & vbLf & ex.Message, "Exception Error", MessageBoxButtons.OK)
        End Try
        If (SalesReceiptsInQB.Count > 0) Then
            Try
                For Each receipt As SalesReceipt In SalesReceiptsInQB
                    Try
                        ' Each deletion requires an active file path; after CloseQBFile every
                        ' receipt is skipped.
                        If Not (String.IsNullOrEmpty(ActiveQBFileAndPath)) Then
                            ' Reference number and date are captured before Delete so the log
                            ' lines can name the receipt.
                            Dim refnumber = receipt.RefNumber
                            Dim salesDate = receipt.TxnDate.Value
                            Dim salesAmt = receipt.Subtotal.Value
                            receipt.Delete(qbconn, qbResponse)
                            ' An SDK failure is written to both logs with its code and message,
                            ' and the loop carries on with the next receipt.
                            If Not (qbResponse.isValidResponse) Then
                                msg = "QB SDK deleting Sales Receipt Ref Number " & refnumber & " from " & salesDate.ToShortDateString & ". See Processing Error Log."
                                LogEntry(logFile, msg, False)
                                LogEntry(logErrorFile, msg, True)
                                msg = vbTab & "Code: " & qbResponse.StatusCode & vbTab & "Message: " & qbResponse.StatusMessage
                                LogEntry(logErrorFile, msg, True)
                                msg = vbTab & "Message: " & qbResponse.StatusMessage
                                LogEntry(logErrorFile, msg, True)
                            Else
                                msg = "Sales Receipt Ref Number '" & refnumber & "' from " & salesDate.ToShortDateString & " is deleted."
                                LogEntry(logFile, msg, False)
                            End If
                        End If
                    Catch ex As Exception
                        ' The per-receipt catch shows and logs the error, including any inner
                        ' exception, and lets the remaining receipts still be processed.
                        Dim errorMsg As String
                        errorMsg = "Exception error deleting Sales Receipt, See logs for more information."
                        LogEntry(logFile, errorMsg, False)
                        errorMsg = "Exception error deleting Sales Receipt" & vbLf & vbLf & ex.Message
                        If Not (ex.InnerException Is Nothing) AndAlso
                            Not (String.IsNullOrEmpty(ex.InnerException.Message)) Then
                            errorMsg &= vbLf & vbLf & "Inner Exception: " & ex.InnerException.Message
                        End If
                        MessageBox.Show(errorMsg, "Exception Error", MessageBoxButtons.OK)
                        LogEntry(logFile, errorMsg, False)
                        LogEntry(logErrorFile, errorMsg, True)
                    End Try
                Next
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Queries journal entries in the date range whose RefNumber equals docRef, keeps those with at
    ''' least one line in the entity's class, and deletes them one at a time, using txnType in every
    ''' log line.
    ''' </summary>
    Private Sub DeleteJournalEntryTransactions(docRef As String, txnType As String)
        Dim JournalEntriesInQB As New List(Of JournalEntry)
        Try
            Dim entryQuery As New JournalEntryQuery

            entryQuery.DateRangeFilter.FromTxnDate = dtStartDelete.Value
            If ((dtEndDelete.Checked) And (dtEndDelete.Value > dtStartDelete.Value)) Then
                entryQuery.DateRangeFilter.ToTxnDate = dtEndDelete.Value
            Else
                entryQuery.DateRangeFilter.ToTxnDate = dtStartDelete.Value
            End If

            'Query for a particular kind of Journal transaction by specific RefNumber 
            entryQuery.RefNumberFilter.FromRefNumber = docRef
            ' Using docRef for both ends of the reference range limits the result to that exact
            ' reference number.
            entryQuery.RefNumberFilter.ToRefNumber = docRef
            ' Line items are needed because the class filter below reads each entry's
            ' DebitCreditList.
            entryQuery.IncludeLineItems = True
            JournalEntriesInQB = entryQuery.QueryList(qbconn, qbResponse)
            ' An invalid response becomes an empty list, so nothing is deleted for this
            ' transaction type.
            If Not (qbResponse.isValidResponse) Then
                JournalEntriesInQB = New List(Of JournalEntry)
            End If

            'Filter for the Class in DebitCredit list
            Dim classID As String = cmbSelectLocation.SelectedItem.QBClassID
            If (JournalEntriesInQB.Count > 0) Then
                For i = JournalEntriesInQB.Count - 1 To 0 Step -1
                    Dim entry As JournalEntry = JournalEntriesInQB(i)
                    Dim isClassMatched As Boolean = False
                    ' One matching debit or credit line is enough to keep the entry; the scan
                    ' stops at the first match.
                    For Each journalDebitCredit In entry.DebitCreditList
                        If (journalDebitCredit.ClassRef.ListID = classID) Then
                            isClassMatched = True
                            Exit For
                        End If
                    Next

                    If Not (isClassMatched) Then
                        JournalEntriesInQB.RemoveAt(i)
                    End If
                Next
            End If
        Catch ex As Exception
            ' A failure while reading or filtering empties the list, so no journal entry is
            ' deleted on a partial result.
            JournalEntriesInQB = New List(Of JournalEntry)
            LogEntry(logErrorFile, "Exception error reading " & txnType & " Journal Entries: " & ex.Message, True)
            MessageBox.Show("Exception error reading " & txnType & " Journal Entries. Nothing is deleted." & vbLf & vbLf & ex.Message, "Exception Error", MessageBoxButtons.OK)
        End Try

        If (JournalEntriesInQB.Count > 0) Then
            For Each entry As JournalEntry In JournalEntriesInQB
                Try
                    If Not (String.IsNullOrEmpty(ActiveQBFileAndPath)) Then
                        Dim refNumber = entry.RefNumber
                        Dim journalDate = entry.TxnDate.Value
                        ' The reference number and date were read before Delete so they stay
                        ' available for the log lines that follow.
                        entry.Delete(qbconn, qbResponse)

                        ' A failed delete is logged to both logs with the SDK code and message;
                        ' the remaining entries are still attempted.
                        If Not (qbResponse.isValidResponse) Then
                            msg = "QB SDK deleting " & txnType & " Journal entry Ref Number " & refNumber & " from " & journalDate.ToShortDateString & ". See Processing Error Log."
                            LogEntry(logFile, msg, False)
                            LogEntry(logErrorFile, msg, True)
                            msg = vbTab & "Code: " & qbResponse.StatusCode & vbTab & "Message: " & qbResponse.StatusMessage
                            LogEntry(logErrorFile, msg, True)
                            msg = vbTab & "Message: " & qbResponse.StatusMessage
                            LogEntry(logErrorFile, msg, True)
                        Else
                            msg = txnType & " Journal Entry Ref Number '" & refNumber & "' with Journal Date " & journalDate.ToShortDateString & " is deleted."
                            LogEntry(logFile, msg, False)
                        End If
                    End If
                Catch ex As Exception
                    ' Exceptions are caught per entry, shown to the user and logged, so one bad
                    ' entry does not stop the rest.
                    Dim errorMsg As String
                    errorMsg = "Exception error deleting the " & txnType & " Journal Entry, See logs for more information."
                    LogEntry(logFile, errorMsg, False)
                    errorMsg = "Exception error deleting the " & txnType & " Journal Entry" & vbLf & vbLf & ex.Message
                    If Not (ex.InnerException Is Nothing) AndAlso
                    Not (String.IsNullOrEmpty(ex.InnerException.Message)) Then
                        errorMsg &= vbLf & vbLf & "Inner Exception: " & ex.InnerException.Message
                    End If
                    MessageBox.Show(errorMsg, "Exception Error", MessageBoxButtons.OK)
                    LogEntry(logFile, errorMsg, False)
                    LogEntry(logErrorFile, errorMsg, True)
                End Try
            Next
        End If
    End Sub
End Class
