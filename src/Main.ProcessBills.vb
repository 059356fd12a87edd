' Turns the purchase orders in meadowData for the location picked in cmbSelectLocation into QB
' bills, one day at a time over an inclusive date range. ProcessBills opens a connection to the
' entity's company file, then for each day walks the POs whose estimated delivery falls on that
' day. It resolves each PO vendor to a QB vendor through the entity's vendor cross-reference,
' adding missing vendors, and groups consecutive POs with the same vendor and bill reference into
' one bill whose detail rows are folded into expense lines by product type. Finished bills go to
' AddBillToQB together with the running line, excise and shipping totals and status flags. A day
' is written back to the saved settings as processed only when no failure flag was raised, and
' unmapped vendors are reported once after all days are done.
Imports System.IO
Imports AppMethodHelper
Imports AppClassHelper
Imports CommonMethod
Imports System.Management
Imports QBSDKHelperV2.QBSDKHelper
Imports APIHelper.CheckinModule
Imports MeadowData

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region " Process Bills "
    ''' <summary>
    ''' Both dates are compared by their Date part, and the range is inclusive. A location must be
    ''' selected in cmbSelectLocation and meadowData.POList must already be loaded. If
    ''' nextBillProcessDate is later than lastBillProcessDate, no day is processed, but the
    ''' connection is still opened and closed.
    ''' </summary>
    Private Sub ProcessBills(nextBillProcessDate As Date, lastBillProcessDate As Date)

        ' newQBBill is the bill being assembled for the current vendor and reference, and
        ' newQBBillExpenseLine is the line still collecting amounts. That line is added to the
        ' bill only when the product type changes, so the last line of a bill is handed to
        ' AddBillToQB separately.
        Dim newQBBill As Bill = Nothing
        Dim newQBBillExpenseLine As BillExpenseLine = Nothing
        Dim newBillExpenseLineList As New List(Of BillExpenseLine)
        ' Collects trimmed Meadow vendor names that have no usable mapping across every day of the
        ' run, each name once, for the closing report.
        Dim lstUnmappedVendor As New List(Of String)
        ' Holds the QB vendor from the most recent ListID or name query, or the vendor just added.
        ' Its Name becomes the bill's vendor, and a blank Name blocks the bill.
        Dim invalidQBVendor As New Vendor

        Dim xRef As MeadowXref

        ' Despite its name, this holds the QB vendor name of the bill currently open (set from
        ' lastQBVendor when a bill starts). It is reset to blank each day, which forces a new bill
        ' for the first PO of every day.
        Dim lastMeadowvendor As String = ""
        Dim lastQBVendor As String = ""
        ' newBillRef and newBillMemo are rebuilt for every PO. newBillRefNumber keeps the
        ' reference of the open bill so the next PO can tell whether it belongs to the same bill.
        Dim newBillRef As String = Nothing
        Dim newBillMemo As String = Nothing
        Dim newBillRefNumber As String = Nothing
        ' Product type of the expense line being filled. It is reset to Nothing when a bill
        ' starts, so the first detail row always opens a new line.
        Dim PODetailProductType As String = Nothing
        ' newQBBillCanBeCreated decides whether the open bill is passed to AddBillToQB and is
        ' reset for each bill and each day. newQBBillCreated decides whether a day may be recorded
        ' as processed; it is initialised once, and this method only ever clears it.
        Dim newQBBillCanBeCreated As Boolean = True
        Dim newQBBillCreated As Boolean = True
        Dim billAlreadyLogged As Boolean = False
        ' billTotalExcise and billTotalShipping come from the header of the PO that starts a bill.
        ' excise is the sum of rounded detail excise; all three go to AddBillToQB.
        Dim billTotalExcise As Decimal = 0
        Dim billTotalShipping As Decimal = 0
        Dim excise As Decimal = 0

        ' If nothing is selected, entity is Nothing and the first member access throws, which the
        ' outer Catch logs.
        entity = CType(cmbSelectLocation.SelectedItem, MeadowEntity)

        Try
            LogEntry(logFile, "-- Bills Processing is started --", False)

            ' An open connection to a different company file is closed first, so
            ' ActiveQBFileAndPath and qbComp never describe a file other than the one about to be
            ' opened.
            If qbconn IsNot Nothing Then
                If Not entity.QBFullFileName.Equals(AppMethodHelper.ActiveQBFileAndPath) Then
                    'Different company file. Close and open a new one
                    lblQBFileStatus.ForeColor = Color.Red
                    lblQBFileStatus.Text = "Closing Connection to " & Path.GetFileName(ActiveQBFileAndPath)
                    lblQBFileStatus.Refresh()

                    ' Clearing qbComp and ActiveQBFileAndPath together with the close keeps other
                    ' code from treating the old file as active.
                    qbconn.Close()
                    qbComp = Nothing
                    ActiveQBFileAndPath = ""

                    ActiveQBFileAndPath = ""

                End If
            End If

            ' With no company file configured, nothing is connected or processed; only the status
            ' label is cleared and completion is logged.
            If Not String.IsNullOrEmpty(entity.QBFullFileName) Then

                ' The wait cursor is restored by NormalCursor in the outer Finally, even when an
                ' exception escapes.
                WaitCursor()
                lblQBFileStatus.ForeColor = Color.Red
                lblQBFileStatus.Text = "Connecting to " & Path.GetFileName(entity.QBFullFileName)
                lblQBFileStatus.Refresh()

                Dim valid As Boolean = True

                ' A new connection is created on each run, using the shared connInfo settings and
                ' the useCurrentOpenQBFile choice.
                qbconn = New QBConnection
                connInfo.UseCurrentOpenQBFile = useCurrentOpenQBFile
                connInfo.QbFileAndPath = entity.QBFullFileName
                qbconn.Open(connInfo)

                ' On an invalid connection nothing is processed, so no day is recorded and no
                ' vendor is reported as unmapped.
                If Not qbconn.isValidQBConnection(connInfo) Then
                    'connection is not valid

                    lblQBFileStatus.ForeColor = Color.Red
                    lblQBFileStatus.Text = "Not connected"
                    lblQBFileStatus.Refresh()

                Else
                    'We are now connected to QB company file

                    ActiveQBFileAndPath = entity.QBFullFileName
                    ' ActiveQBFileAndPath is set only after a valid connection. The next run
                    ' compares against it to decide whether to close first, and the close at the
                    ' end of the method reads its file name.
                    lblQBFileStatus.ForeColor = Color.Green
                    lblQBFileStatus.Text = Path.GetFileName(ActiveQBFileAndPath)
                    lblQBFileStatus.Refresh()

                    ' checkedIn is only ever set to True here, when GeneralProductActivity returns
                    ' True; a False result leaves the field as it was.
                    If entity.MeadowID IsNot Nothing Then
                        Dim strProduct As String = "Meadow - " & entity.MeadowID

                        If GeneralProductActivity(strProduct, "56", isTestWebAPI, My.Settings.ZALROVIOUserName, "https://productservice.example") Then
                            checkedIn = True
                        End If
                    End If

                    ' Comparing Date parts ignores time of day. For example, if the dates are two
                    ' days apart, the loop runs three times.
                    While nextBillProcessDate.Date <= lastBillProcessDate.Date

                        ' Logged and shown on the status label so each day's work can be followed.
                        LogEntry(logFile, "Processing " & entity.EntityName & " Bills for " & nextBillProcessDate.ToShortDateString, False)
                        lblStatus.Text = "Processing " & entity.EntityName & " Bills for " & nextBillProcessDate.ToShortDateString
                        lblStatus.Refresh()

                        ' Per-day reset so that no bill, line or total carries over from the
                        ' previous day. newBillRefNumber and PODetailProductType are not reset
                        ' here, but blanking lastMeadowvendor forces the new-bill branch for the
                        ' first PO, which resets them.
                        lastMeadowvendor = ""
                        newQBBill = Nothing
                        newQBBillExpenseLine = Nothing
                        newBillExpenseLineList = New List(Of BillExpenseLine)
                        billTotalExcise = 0
                        billTotalShipping = 0
                        excise = 0
                        newQBBillCanBeCreated = True


                        ' An exception anywhere in one day is caught below. That day's partly
                        ' built bill is abandoned, the day is not recorded, and the loop moves on
                        ' to the next day.
                        Try
                            ' A non-empty demoLocation replaces the entity's MeadowID as the key
                            ' that POs are matched on.
                            Dim demoLocation As String = AppMethodHelper.demoLocation
                            Dim strMeadowEntityID As String = demoLocation

                            If String.IsNullOrEmpty(demoLocation) Then strMeadowEntityID = entity.MeadowID



                            ' Get Only Selected Entity Data from meadowData
                            Dim podata = From p In meadowData.POList
                                         Where p.Alembic.ToUpper = strMeadowEntityID.ToUpper _
                                                  AndAlso p.EstDeliveryDate IsNot Nothing _
                                                  AndAlso p.EstDeliveryDate.Value.Date = nextBillProcessDate.Date

                            ' podata is a deferred query, so Count and the For Each each filter
                            ' POList again. Only POs whose Alembic matches the key ignoring case
                            ' and whose estimated delivery date is this day are included; POs
                            ' without a date are never selected.
                            If podata.Count > 0 Then

                                ' POs are taken in POList order, and only consecutive POs with the
                                ' same QB vendor and reference are merged into one bill.
                                For Each _pos In podata

                                    '***************************************************************************************
                                    '  Vendor Mapping is enabled: Get the QB Vendor Name
                                    '  If Vendor Xref does not have a Meadow Vendor, create the XRef record
                                    '***************************************************************************************
                                    If Not String.IsNullOrEmpty(_pos.Vendor.Trim) Then

                                        ' The cross-reference list is created on first use, so the
                                        ' Find below always has a list to search.
                                        If entity.VendorXref Is Nothing Then
                                            entity.VendorXref = New List(Of MeadowXref)
                                        End If

                                        ' Vendors are matched on the trimmed Meadow name. An
                                        ' unknown name gets a new entry with no QB ListID, which
                                        ' counts as unmapped whenever vendor mapping is on.
                                        xRef = entity.VendorXref.Find(Function(m) m.MeadowValue = _pos.Vendor.Trim)

                                        If xRef Is Nothing Then
                                            xRef = New MeadowXref
                                            xRef.MeadowValue = _pos.Vendor.Trim
                                            entity.VendorXref.Add(xRef)
                                            ' The list is kept sorted by Meadow name ignoring case
                                            ' each time an entry is added.
                                            entity.VendorXref.Sort(Function(x, y) (x.MeadowValue.ToUpper.CompareTo(y.MeadowValue.ToUpper)))

                                            ' The new entry is written back only when exactly one
                                            ' settings entity has this name. A failed save is
                                            ' logged and processing goes on with the in-memory
                                            ' list.
                                            Dim newEntity = From e In appSettings.MeadowEntitySettings Where e.EntityName = entity.EntityName

                                            If newEntity.Count = 1 Then
                                                newEntity.Single.VendorXref = entity.VendorXref

                                                ' The settings file is the product name with an .XML
                                                ' extension inside My.Settings.CommonDataFolder, the
                                                ' same path used when the processed date is saved.
                                                strXMLAppSettingsFullFileName = Path.Combine(My.Settings.CommonDataFolder, My.Application.Info.ProductName & ".XML")
                                                Try
                                                    appSettings.Save(strXMLAppSettingsFullFileName)
                                                Catch ex As Exception
                                                    LogEntry(logErrorFile, "Exception while updating Vendor Map settings: " & ex.Message, True)
                                                    If Not hideGUI Then MessageBox.Show("Error saving the updated Vendor Map settings", "Settings File Save Error", MessageBoxButtons.OK)
                                                    If ex.InnerException IsNot Nothing Then
                                                        If Not String.IsNullOrEmpty(ex.InnerException.Message) Then LogEntry(logErrorFile, vbTab & "Inner Exception: " & ex.InnerException.Message, True)
                                                    End If
                                                End Try
                                            Else
                                                'shouldn't get here
                                                'if we do, meadow and appsettings.xml is not synchronized
                                            End If


                                        End If

                                        ' Default QB vendor name when mapping is off. Mapping
                                        ' below overwrites it with the mapped name, or blanks it
                                        ' when the mapping is missing or invalid.
                                        lastQBVendor = AdjustVendorName(_pos.Vendor.Trim)

                                        '****************************************************************************
                                        'Vendor Mapping is enabled: Get the QB Vendor Name from the Xref settings
                                        '****************************************************************************
                                        If entity.BillUseVendorMap.HasValue AndAlso entity.BillUseVendorMap.Value Then
                                            ' A mapping without a QB ListID counts as unmapped.
                                            ' Blanking lastQBVendor sends this PO to the branch
                                            ' that submits any open bill and marks the day failed.
                                            If String.IsNullOrEmpty(xRef.QBListID) Then
                                                'QB Vendor Name is missing from the mapping file
                                                Dim tmpstr As String = lstUnmappedVendor.Find(Function(m) m = _pos.Vendor.Trim)
                                                If tmpstr Is Nothing Then
                                                    lstUnmappedVendor.Add(_pos.Vendor.Trim)
                                                End If
                                                lastQBVendor = ""
                                            Else

                                                '****************************************************************************
                                                ' Retrieve the QB Vendor Name for the BillVendorMap ListID
                                                '****************************************************************************
                                                Dim myVendorQuery = New VendorQuery
                                                ' Looks up the mapped vendor by ListID. The code
                                                ' treats a result with an empty Name as a ListID
                                                ' that no longer resolves.
                                                myVendorQuery.ListIDList.Add(xRef.QBListID)
                                                invalidQBVendor = myVendorQuery.QuerySingle(qbconn, qbResponse)

                                                ' Same handling as a missing ListID: the vendor is
                                                ' reported once at the end and this PO is not
                                                ' billed.
                                                If String.IsNullOrEmpty(invalidQBVendor.Name) Then
                                                    'QB Vendor ID is invalid. QB Vendor cannot be retrieved.

                                                    Dim tmpstr As String = lstUnmappedVendor.Find(Function(m) m = _pos.Vendor.Trim)
                                                    If tmpstr Is Nothing Then
                                                        lstUnmappedVendor.Add(_pos.Vendor.Trim)
                                                    End If
                                                    lastQBVendor = ""
                                                Else
                                                    'Valid QB Vendor ID for a Vendor Map.
                                                    lastQBVendor = invalidQBVendor.Name
                                                    ' The mapping is logged only when the mapped QB name
                                                    ' differs from the Meadow name ignoring case.
                                                    If Not _pos.Vendor.Trim.ToUpper = lastQBVendor.ToUpper Then
                                                        LogEntry(logFile, "Meadow Vendor " & _pos.Vendor.Trim & " is mapped to QuickBooks Vendor " & invalidQBVendor.Name, False)
                                                    End If
                                                End If
                                            End If
                                        End If

                                        ' The name lookup runs only when the vendor differs from
                                        ' the open bill's vendor. For repeated POs of the same
                                        ' vendor, invalidQBVendor keeps the previously resolved
                                        ' vendor.
                                        If Not String.IsNullOrEmpty(lastQBVendor) And lastMeadowvendor <> lastQBVendor Then
                                            '***************************************************************************************
                                            ' Current vendor is different from previous one. Check if the Mapped QB Vendor exists
                                            ' Create a new vendor in QB if not found
                                            '***************************************************************************************

                                            Dim myVendorQuery = New VendorQuery
                                            ' Looks up by full name. An empty Name in the result
                                            ' means the vendor is missing and is added below.
                                            myVendorQuery.FullNameList.Add(lastQBVendor)
                                            invalidQBVendor = myVendorQuery.QuerySingle(qbconn, qbResponse)

                                            If String.IsNullOrEmpty(invalidQBVendor.Name) Then

                                                'Vendor is not in QB. Log this for information and add the vendor
                                                If Not _pos.Vendor.Trim = lastQBVendor Then
                                                    LogEntry(logFile, entity.EntityName & " Full Meadow Vendor '" _
                                                             & _pos.Vendor.Trim & "' is not in QuickBooks. Vendor will be added as '" _
                                                             & lastQBVendor & "'.", False)
                                                Else
                                                    LogEntry(logFile, entity.EntityName & " Vendor '" & lastQBVendor _
                                                             & "' is not in QuickBooks. Vendor will be added.", False)
                                                End If

                                                ' The new vendor is created active. When the
                                                ' adjusted name differs from the Meadow name, the
                                                ' full Meadow name is kept in a note on the vendor.
                                                invalidQBVendor = New Vendor
                                                invalidQBVendor.Name = lastQBVendor
                                                invalidQBVendor.IsActive = True
                                                If Not _pos.Vendor.Trim = lastQBVendor Then
                                                    Dim additionalnote As New QBAdditionalNote
                                                    additionalnote.Note = "Full Meadow Vendor Name: " & _pos.Vendor.Trim
                                                    invalidQBVendor.AdditionalNotesList.Add(additionalnote)
                                                End If


                                                Try
                                                    ' A failed response or an exception leaves
                                                    ' invalidQBVendor with a blank Name, so the bill
                                                    ' check below logs a warning instead of building a
                                                    ' bill for this vendor.
                                                    invalidQBVendor.Add(qbconn, qbResponse)
                                                    If qbResponse.isValidResponse Then
                                                        LogEntry(logFile, entity.EntityName & " Vendor '" & lastQBVendor & "' successfully added in QuickBooks.", False)
                                                    Else
                                                        invalidQBVendor = New Vendor
                                                        LogEntry(logFile, "Vendor not added: QuickBooks SDK error while processing " & entity.EntityName & ", Vendor " & lastQBVendor, False)
                                                        LogEntry(logFile, "Error Code: " & qbResponse.StatusCode.ToString & ", Message: " & qbResponse.StatusMessage, False)
                                                        LogEntry(logErrorFile, "Vendor not added: QuickBooks SDK error while processing " & entity.EntityName & ", Vendor " & lastQBVendor, True)
                                                        LogEntry(logErrorFile, "Error Code: " & qbResponse.StatusCode.ToString & ", Message: " & qbResponse.StatusMessage, True)
                                                    End If
                                                Catch ex As Exception
                                                    invalidQBVendor = New Vendor
                                                    LogEntry(logFile, "Vendor not added: Exception error while processing " & entity.EntityName & ", Vendor " & lastQBVendor, False)
                                                    LogEntry(logFile, "Error message: " & ex.Message, False)
                                                    LogEntry(logErrorFile, "Vendor not added: Exception error while processing " _
                                                             & entity.EntityName & ", Vendor " & lastQBVendor, True)
                                                    LogEntry(logErrorFile, "Error message: " & ex.Message, True)
                                                    If Not hideGUI Then MessageBox.Show("Error adding Vendor:" & vbLf & vbLf & ex.Message)
                                                    If ex.InnerException IsNot Nothing Then
                                                        If Not String.IsNullOrEmpty(ex.InnerException.Message) Then LogEntry(logErrorFile, vbTab & "Inner Exception: " & ex.InnerException.Message, True)
                                                    End If
                                                End Try

                                            End If

                                        End If

                                        '*****************************************************
                                        ' Meadow Vendor is final. Process the Meadow PO RecNo
                                        '*****************************************************

                                        If Not String.IsNullOrEmpty(lastQBVendor) Then

                                            ' Use Meadow PO Id or Vendor External Invoice as the QB Bill Ref
                                            If Not entity.BillMeadowIDRefNum.HasValue OrElse entity.BillMeadowIDRefNum.Value Then
                                                ' When BillMeadowIDRefNum is unset or True, the PO
                                                ' id is the reference and any external invoice goes
                                                ' into the memo. A PO without an id throws on .Value
                                                ' and ends the day through the day-level Catch.
                                                newBillRef = _pos.POId.Value.ToString
                                                If Not String.IsNullOrEmpty(_pos.ExternalInvoice) Then
                                                    newBillMemo = _pos.ExternalInvoice
                                                Else
                                                    newBillMemo = ""
                                                End If
                                            Else
                                                ' With the setting False, the external invoice
                                                ' becomes the reference and the PO id the memo,
                                                ' falling back to the PO id when no invoice is
                                                ' given.
                                                If String.IsNullOrEmpty(_pos.ExternalInvoice) Then
                                                    newBillRef = _pos.POId.Value.ToString
                                                    LogEntry(logFile, "Vendor Invoice (External Invoice) is not provided. Using the Meadow PO ID " _
                                                             & newBillRef & " as the Vendor Invoice", False)
                                                    newBillMemo = ""
                                                Else
                                                    'Bill Ref is truncated to 20 chars. Full Ref No is in memo.
                                                    newBillRef = _pos.ExternalInvoice
                                                    newBillMemo = _pos.POId.Value.ToString
                                                End If
                                            End If

                                            ' A new bill starts when no bill is open that day,
                                            ' when the vendor changes, or when the reference
                                            ' changes. For example, POs (X, 100), (X, 100), (X,
                                            ' 101) give two bills: the second PO's details join
                                            ' the first bill, and the third flushes it.
                                            If (String.IsNullOrEmpty(lastMeadowvendor) Or lastMeadowvendor <> lastQBVendor Or (newBillRefNumber Is Nothing OrElse newBillRefNumber <> newBillRef)) Then

                                                '***********************************
                                                'Add the BillLineItems to the Bill
                                                '***********************************
                                                If Not newQBBill Is Nothing And newQBBillCanBeCreated Then
                                                    ' AddBillToQB gets the open bill, its unfinished
                                                    ' last line, the excise and shipping totals and the
                                                    ' status flags.
                                                    AddBillToQB(nextBillProcessDate, newQBBill, newQBBillExpenseLine, newQBBillCanBeCreated, newQBBillCreated, _
                                                                billAlreadyLogged, excise, billTotalExcise, billTotalShipping)
                                                End If

                                                LogEntry(logFile, "Processing " & entity.EntityName & " Bill for " & nextBillProcessDate.ToShortDateString & ", Vendor " & lastQBVendor.ToString.Trim, False)
                                                lblStatus.Text = "Processing " & entity.EntityName & " Bill for " & nextBillProcessDate.ToShortDateString & ", Vendor " & lastQBVendor.ToString.Trim
                                                lblStatus.Refresh()

                                                ' Clears the accumulators for the bill about to
                                                ' start; this must happen after the flush above.
                                                newQBBill = Nothing
                                                newQBBillExpenseLine = Nothing
                                                newBillExpenseLineList = New List(Of BillExpenseLine)
                                                billTotalExcise = 0
                                                billTotalShipping = 0
                                                excise = 0
                                                newQBBillCanBeCreated = True


                                                '************************
                                                'create a new QB Bill header
                                                '***********************
                                                ' First check to see if the REF# is already entered into QB for this date



                                                Dim tmpQBbill As BillQuery = New BillQuery
                                                ' Looks for an existing bill for this vendor with
                                                ' this exact date and reference, using a reference
                                                ' range whose two ends are equal. Line items are
                                                ' included so their class can be checked.
                                                tmpQBbill.EntityFilter.FullNameList.Add(lastQBVendor)
                                                tmpQBbill.DateRangeFilter.FromTxnDate = nextBillProcessDate
                                                tmpQBbill.DateRangeFilter.ToTxnDate = nextBillProcessDate
                                                tmpQBbill.RefNumberFilter.FromRefNumber = newBillRef
                                                tmpQBbill.RefNumberFilter.ToRefNumber = newBillRef
                                                tmpQBbill.IncludeLineItems = True


                                                Dim isBillExist As Boolean = False
                                                Dim compareClass As String
                                                ' An existing bill counts as a duplicate only when
                                                ' one of its expense lines carries this entity's
                                                ' class, so a bill with the same vendor, date and
                                                ' reference but another class does not block this
                                                ' one.
                                                compareClass = entity.QBClassID

                                                If Not String.IsNullOrEmpty(newBillRef) Then
                                                    ' If the query throws, it is not known whether the
                                                    ' bill exists: the error is logged and both flags are
                                                    ' cleared, so the bill is not added and the day is
                                                    ' not recorded.
                                                    Try
                                                        ' The for-each loops stop at the first expense line
                                                        ' with a matching class.
                                                        Dim lstBills As List(Of Bill) = tmpQBbill.QueryList(qbconn, qbResponse)
                                                        If lstBills.Count > 0 Then

                                                            For Each srchbil As Bill In lstBills

                                                                'Check all QB Line Items have Bill Date = podate and Vendor = QB vendor and RefNum Like newBillRef 
                                                                'that has same class as hotel as well in order to skip from processing again
                                                                For Each billLine As BillExpenseLine In srchbil.LineExpenseList
                                                                    If billLine.ClassRef.ListID = compareClass Then
                                                                        isBillExist = True
                                                                        Exit For
                                                                    End If
                                                                Next
                                                                If isBillExist Then Exit For
                                                            Next
                                                        End If
                                                    Catch exbill As Exception
                                                        LogEntry(logFile, "Bill is not created: Exception error checking for an existing QuickBooks Bill for Vendor " & lastQBVendor & ", Bill Ref " & newBillRef & ": " & exbill.Message, False)
                                                        LogEntry(logErrorFile, "Bill is not created: Exception error checking for an existing QuickBooks Bill for Vendor " & lastQBVendor & ", Bill Ref " & newBillRef & ": " & exbill.Message, True)
                                                        newQBBillCreated = False
                                                        newQBBillCanBeCreated = False
                                                    End Try

                                                    ' If the duplicate query threw, isBillExist is still
                                                    ' False and a bill is built, but the cleared
                                                    ' newQBBillCanBeCreated keeps it from being
                                                    ' submitted.
                                                    If Not isBillExist And Not String.IsNullOrEmpty(invalidQBVendor.Name) Then
                                                        newQBBill = New Bill
                                                        newQBBill.VendorRef.FullName = invalidQBVendor.Name
                                                        ' The AP account comes from the entity settings; the
                                                        ' vendor is set by full name from the resolved QB
                                                        ' vendor.
                                                        newQBBill.APAccountRef.ListID = entity.QBBillAPAccountID

                                                        newQBBill.TxnDate = nextBillProcessDate.Date
                                                        ' Same setting test as where the reference was
                                                        ' chosen: here the reference is the PO id and the
                                                        ' memo labels the external invoice.
                                                        If Not entity.BillMeadowIDRefNum.HasValue OrElse entity.BillMeadowIDRefNum.Value Then
                                                            newQBBill.RefNumber = newBillRef
                                                            If Not String.IsNullOrEmpty(newBillMemo) Then
                                                                newQBBill.Memo = "Vendor Invoice: " & newBillMemo
                                                            End If
                                                        Else
                                                            'If the vendor invoice is longer than 20 chars
                                                            If newBillRef.Length > 20 Then
                                                                'SL-28731: Quickbooks RefNumber is limited to 20 or less characters. Test for that and create Memo with full numbers where they are part of it.
                                                                Dim newMemo As String = ""
                                                                ' Example: a 24-character vendor invoice with PO id
                                                                ' 5512 gives the memo "Full Vendor Invoice <all 24
                                                                ' characters>, Internal ID: 5512", and RefNumber
                                                                ' keeps only the last 20 characters.
                                                                If newBillRef <> newBillMemo Then
                                                                    newMemo = newMemo & ("Full Vendor Invoice " & newBillRef)
                                                                    If Not String.IsNullOrEmpty(newBillMemo) Then
                                                                        newMemo = newMemo & (", Internal ID: " & newBillMemo)
                                                                    End If
                                                                ElseIf Not String.IsNullOrEmpty(newBillMemo) Then
                                                                    newMemo = newMemo & ("Full Internal ID: " & newBillMemo)
                                                                End If
                                                                ' Strings.Right drops leading characters, so the
                                                                ' full value survives only in the memo.
                                                                newQBBill.RefNumber = Strings.Right(newBillRef, 20)
                                                                newQBBill.Memo = newMemo
                                                            Else
                                                                ' References of 20 characters or fewer are used
                                                                ' unchanged, with the PO id labelled as an internal
                                                                ' ID in the memo.
                                                                newQBBill.RefNumber = newBillRef
                                                                If Not String.IsNullOrEmpty(newBillMemo) Then
                                                                    newQBBill.Memo = "Internal ID: " & newBillMemo
                                                                End If
                                                            End If
                                                        End If

                                                        ' Excise and shipping totals come only from the PO
                                                        ' that starts the bill; POs merged into it later add
                                                        ' only their detail amounts.
                                                        billTotalExcise = Math.Round(_pos.ExciseTaxAmount.Value, 2)
                                                        billTotalShipping = _pos.ShipHandleAmount.Value
                                                    Else
                                                        ' Neither flag is changed here. newQBBill stays
                                                        ' Nothing, so this group's details are skipped, and
                                                        ' if this is the day's last group the day is not
                                                        ' recorded.
                                                        If isBillExist Then
                                                            LogEntry(logFile, "WARNING - Bill is not created: QuickBooks Bill exists for Vendor " & lastQBVendor & ", Bill Ref " & newBillRef & " on " & nextBillProcessDate.ToShortDateString, False)
                                                        Else
                                                            LogEntry(logFile, "WARNING - Bill is not created: Vendor " & lastQBVendor & " is not in QuickBooks and could not be added.", False)
                                                        End If

                                                    End If
                                                Else
                                                    LogEntry(logFile, "Bill Is Not created: Meadow data for Vendor " & lastQBVendor & " on " _
                                                             & nextBillProcessDate.ToShortDateString & " does not have a PO ID", False)
                                                    LogEntry(logErrorFile, "Bill is not created: Meadow data for Vendor " & lastQBVendor _
                                                             & " on " & nextBillProcessDate.ToShortDateString & " does not have a PO ID", True)
                                                    newQBBillCreated = False
                                                    newQBBillCanBeCreated = False
                                                End If


                                                ' Recording the open bill's reference and vendor
                                                ' lets the next PO decide whether to merge.
                                                ' Resetting PODetailProductType makes the first
                                                ' detail row open a new line.
                                                newBillRefNumber = newBillRef
                                                lastMeadowvendor = lastQBVendor
                                                PODetailProductType = Nothing

                                            End If

                                            '****************************
                                            'create a new QB Bill Vendor Details
                                            '****************************
                                            If Not newQBBill Is Nothing Then


                                                ' Runs only when a bill is open; POs of a skipped
                                                ' group add nothing.
                                                For Each podet As PODetail In _pos.PODetail


                                                    ' Each Meadow ProductType Total will become a unique QB BillLine Item
                                                    ' so create a new BillLine Item whenever ProductName changes
                                                    If Not PODetailProductType Is Nothing AndAlso PODetailProductType <> podet.ProductType Then

                                                        ' The finished line is added only when the product
                                                        ' type changes. Types Flower, Flower, Edible, Flower
                                                        ' give three lines (Flower, Edible, Flower), and the
                                                        ' last one stays pending for AddBillToQB.
                                                        newQBBill.LineExpenseList.Add(newQBBillExpenseLine)
                                                        newQBBillExpenseLine = Nothing
                                                    End If
                                                    If newQBBillExpenseLine Is Nothing Then

                                                        newQBBillExpenseLine = New BillExpenseLine

                                                        ' Starts at zero because the detail amounts below
                                                        ' are added to it.
                                                        newQBBillExpenseLine.Amount = 0

                                                        ' This class is what the duplicate check compares
                                                        ' against when a later run looks for an existing
                                                        ' bill.
                                                        If Not String.IsNullOrEmpty(entity.QBClassID) Then newQBBillExpenseLine.ClassRef.ListID = entity.QBClassID

                                                        ' BillableStatus is set only when the line already
                                                        ' carries a customer reference by ListID or full
                                                        ' name.
                                                        If Not (String.IsNullOrEmpty(newQBBillExpenseLine.CustomerRef.ListID) And String.IsNullOrEmpty(newQBBillExpenseLine.CustomerRef.FullName)) Then
                                                            newQBBillExpenseLine.BillableStatus = "NotBillable"
                                                        End If

                                                        'determine account to be used based on unique id for product type. Product can have many account mappings but the unique id is the key to map to different mapped accounts.
                                                        'if a product type mapping is also given, case insensitive search
                                                        Dim tmpProductTxr = From p In entity.ProductXref
                                                                            Where p.MeadowValue = podet.ProductType

                                                        ' The expense account is taken only when exactly one
                                                        ' ProductXref entry matches the product type. Zero
                                                        ' or several matches clear both flags, so this bill
                                                        ' is not submitted and the day is not recorded.
                                                        If tmpProductTxr.Count = 1 Then
                                                            newQBBillExpenseLine.AccountRef.ListID = tmpProductTxr.Single.QBInventoryAssetListID
                                                        Else
                                                            'There is a problem with mapping if Inventory Asset (COGS) is not mapped, or if multiple mapping. 
                                                            LogEntry(logFile, "Bill Is Not created for Vendor " & lastMeadowvendor & " on " & nextBillProcessDate.ToShortDateString, False)
                                                            LogEntry(logErrorFile, "Bill Is Not created for Vendor " & lastMeadowvendor & " on " & nextBillProcessDate.ToShortDateString, True)
                                                            'Product type not mapped, or mapped multiple times
                                                            If tmpProductTxr.Count = 0 Then
                                                                LogEntry(logFile, "Inventory Asset for '" & podet.ProductType & "' is missing.", False)
                                                                LogEntry(logFile, "  Bill line will use QuickBooks default.", False)
                                                            Else
                                                                LogEntry(logFile, "Multiple Inventory Asset entries for '" & podet.ProductType & "'.", False)
                                                                LogEntry(logFile, "  Bill line will use QuickBooks default.", False)
                                                            End If

                                                            LogEntry(logFile, "Bill Not created. Product Type '" & podet.ProductType & "' is mapped incorrectly.", False)
                                                            LogEntry(logErrorFile, "Bill Not created. Product Type '" & podet.ProductType & "' is mapped incorrectly.", True)
                                                            newQBBillCreated = False
                                                            newQBBillCanBeCreated = False


                                                        End If

                                                        ' Remembering the type lets the next detail row
                                                        ' decide whether to keep adding to this line.
                                                        PODetailProductType = podet.ProductType

                                                    End If

                                                    ' Each detail amount is rounded to two places before
                                                    ' it is added, with Math.Round's default
                                                    ' round-half-to-even. For example, subtotal 10.005
                                                    ' and excise 1.234 add 10.00 and 1.23; with
                                                    ' ExciseInCOGS on the line grows by 11.23, and
                                                    ' excise grows by 1.23 either way.
                                                    Dim tmpSubtotalAmount As Decimal = podet.SubtotalAmount.Value
                                                    Dim tmpETA As Decimal = podet.ExciseTaxAmount.Value
                                                    excise = excise + Math.Round(tmpETA, 2)
                                                    newQBBillExpenseLine.Amount += Math.Round(tmpSubtotalAmount, 2)
                                                    If entity.ExciseInCOGS.HasValue AndAlso entity.ExciseInCOGS.Value Then
                                                        newQBBillExpenseLine.Amount += Math.Round(tmpETA, 2)
                                                    End If

                                                    'Check if amount difference due to units ordered and receive difference. 
                                                    If podet.Units.Value <> podet.UnitsReceived.Value Then
                                                        ' The message shows the running line amount, which
                                                        ' can include earlier rows of the same product type,
                                                        ' under the reference of the open bill.
                                                        Dim msg As String = "Vendor " & lastQBVendor & " Bill " & newBillRefNumber & " on " & nextBillProcessDate.ToShortDateString & " '" & PODetailProductType & "' line amount is adjusted to " & newQBBillExpenseLine.Amount.Value.ToString("C2") & " due to Units Ordered and Received difference."
                                                        ' The extra sentence is added only when ExciseInCOGS
                                                        ' is explicitly False; an unset value leaves it out.
                                                        If entity.ExciseInCOGS.HasValue AndAlso Not entity.ExciseInCOGS.Value Then
                                                            msg = msg & " Bill Expense line is also adjusted."
                                                        End If
                                                        ' Note: Write this only to the log file, the GUI message may be too discouraging to be shown
                                                        'Logic changed to put into the error log file too.
                                                        LogEntry(logFile, msg, False)
                                                        ' Written to both the log and the error log, never
                                                        ' shown in a message box.
                                                        LogEntry(logErrorFile, msg, True)

                                                    End If
                                                Next
                                            End If
                                        Else
                                            ' Reached when no QB vendor name is left, which
                                            ' includes an unmapped or unresolved vendor. The open
                                            ' bill is submitted first so earlier POs are not lost,
                                            ' and the day is then marked failed.
                                            If Not newQBBill Is Nothing And newQBBillCanBeCreated Then
                                                AddBillToQB(nextBillProcessDate, newQBBill, newQBBillExpenseLine, newQBBillCanBeCreated, newQBBillCreated, _
                                                            billAlreadyLogged, excise, billTotalExcise, billTotalShipping)
                                            End If
                                            LogEntry(logFile, "Meadow 'Purchase Order' vendor is blank (or starts with "":""?). PO ID " & _pos.POId.Value.ToString & " is not processed", False)
                                            LogEntry(logErrorFile, "Meadow 'Purchase Order' vendor is blank or (starts with "":""?). PO ID " & _pos.POId.Value.ToString & " is not processed", True)
                                            newQBBillCreated = False
                                            newQBBillCanBeCreated = False
                                        End If
                                    Else
                                        ' A vendor that is blank after trimming is skipped, and
                                        ' the day is marked failed.
                                        LogEntry(logFile, "Meadow Vendor Name is blank or starts with "":"". PO ID " & _pos.POId.Value.ToString & " is not processed", False)
                                        LogEntry(logErrorFile, "Meadow Vendor Name is blank or starts with "":"". PO ID " & _pos.POId.Value.ToString & " is not processed", True)
                                        newQBBillCreated = False
                                        newQBBillCanBeCreated = False

                                    End If
                                Next
                                ' Write a complete transaction to end the loop
                                If Not newQBBill Is Nothing And newQBBillCanBeCreated Then
                                    ' Submits the last bill of the day, which no vendor or
                                    ' reference change has flushed.
                                    AddBillToQB(nextBillProcessDate, newQBBill, newQBBillExpenseLine, newQBBillCanBeCreated, newQBBillCreated, _
                                                billAlreadyLogged, excise, billTotalExcise, billTotalShipping)
                                End If
                            Else
                                ' With no POs the flags are unchanged, but newQBBill is Nothing,
                                ' so the day is not recorded.
                                LogEntry(logFile, "No PO's in Meadow on " & nextBillProcessDate.ToShortDateString & ". Bills are not added.", False)
                            End If


                            ' A day is recorded only when no failure was flagged, a bill object
                            ' exists at the end of the day, the dtBills picker is unchecked or
                            ' hidden, and no unmapped vendor has been seen so far in this run.
                            ' Because lstUnmappedVendor spans all days, one unmapped vendor stops
                            ' every later day from being recorded.
                            If newQBBillCreated AndAlso newQBBill IsNot Nothing Then
                                'And All selected meadow records data created for the given date then
                                'only when collectively all possible vendor bills are created, app can register with appSettings.xml to not create bill for the date again

                                If (Not dtBills.Checked Or Not dtBills.Visible) AndAlso lstUnmappedVendor.Count = 0 Then

                                    Dim newEntity = From e In appSettings.MeadowEntitySettings Where e.EntityName = entity.EntityName

                                    If newEntity.Count = 1 Then
                                        ' Only the matching settings entity gets
                                        ' BillLastProcessed, and only when exactly one entity has
                                        ' this name.
                                        newEntity.Single.BillLastProcessed = nextBillProcessDate

                                        strXMLAppSettingsFullFileName = Path.Combine(My.Settings.CommonDataFolder, My.Application.Info.ProductName & ".XML")
                                        Try
                                            appSettings.Save(strXMLAppSettingsFullFileName)
                                            ' After a successful save, the settings are reloaded
                                            ' from the common data folder, so the in-memory
                                            ' settings match the file; if the save fails, the
                                            ' reload is skipped.
                                            appSettings = New AppSettings(My.Settings.CommonDataFolder)
                                        Catch ex As Exception
                                            LogEntry(logErrorFile, "Exception while updating Last Process Date: " & ex.Message, True)
                                            If Not hideGUI Then MessageBox.Show("Error saving the updated Settings data", "Settings File Save Error", MessageBoxButtons.OK)
                                        End Try
                                    Else
                                        'shouldn't get here
                                        'if we do, meadow and appsettings.xml is not synchronized
                                    End If

                                End If

                            End If

                        Catch ex As Exception
                            ' The day ends here, but the loop goes on; the day is not recorded
                            ' because the recording step is inside this Try.
                            LogEntry(logErrorFile, "Exception while processing Bills on " & nextBillProcessDate.ToShortDateString & ": " & ex.Message, True)
                            If Not hideGUI Then MessageBox.Show("Error processing Bills on " & nextBillProcessDate.ToShortDateString & ":" & vbLf & vbLf & ex.Message)
                        End Try

                        ' Advancing outside the day-level Try means a failed day never repeats and
                        ' never stops the loop.
                        nextBillProcessDate = nextBillProcessDate.AddDays(1)


                    End While

                    If lstUnmappedVendor.Count > 0 Then
                        ' msg is shared with the rest of the form rather than declared here. Each
                        ' unmapped or invalid Meadow vendor is listed once, on its own line.
                        msg = "Vendor Mapping is enabled and one or more Meadow Vendors are not mapped to a QuickBooks Vendor or are invalid." & vbLf & vbLf _
                            & "Update the mapping settings and reprocess Bills." & vbLf
                        For Each strVendor As String In lstUnmappedVendor
                            msg &= vbLf & strVendor
                        Next
                        ' The message box appears only when the GUI is shown; the list always goes
                        ' to the log.
                        If Not hideGUI Then MessageBox.Show(msg, "Unmapped Vendors", MessageBoxButtons.OK)
                        LogEntry(logFile, msg, False)

                    End If


                    LogEntry(logFile, entity.EntityName & " Bills processing completed.", False)

                    lblQBFileStatus.ForeColor = Color.Red
                    lblQBFileStatus.Text = "Closing Connection to " & Path.GetFileName(ActiveQBFileAndPath)
                    lblQBFileStatus.Refresh()

                    ' The connection is closed after all days, and the active file is cleared so
                    ' the next run opens a fresh connection.
                    qbconn.Close()
                    qbComp = Nothing
                    ActiveQBFileAndPath = ""


                    lblQBFileStatus.ForeColor = Color.Red
                    lblQBFileStatus.Text = "Not connected"
                    lblQBFileStatus.Refresh()

                End If

            End If

            ' Runs whether or not a connection was made, leaving the status label empty.
            lblStatus.Text = ""
            lblStatus.Refresh()

            LogEntry(logFile, "-- Bill Transactions Processing is completed --", False)
        Catch ex As Exception
            ' Catches failures outside the day loop, such as no selected location or a failed
            ' connection attempt; per-day failures are handled inside the loop.
            LogEntry(logErrorFile, "Exception while processing Bills: " & ex.Message, True)
            If Not hideGUI Then MessageBox.Show("Error processing Bills:" & vbLf & vbLf & ex.Message)
        Finally
            'This is supposed to get around mouse pointer hour glass on errors even though NormalCursor resets it in subs that errored out
            NormalCursor()
        End Try

    End Sub

#End Region


End Class
