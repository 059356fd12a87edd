' Posts a prepared bill to QuickBooks through the SDK helper and reports the outcome through ByRef
' flags and two log files. AddBillToQB first appends the optional expense line. It then adds
' excise and shipping/handling expense lines using account and class IDs from the shared entity
' settings, checks the vendor against QuickBooks, and submits the bill through the shared qbconn
' connection, whose result lands in the shared qbResponse object. AdjustVendorName cuts a name to
' its first 41 characters and then to the part before the first colon. Dispose releases the
' designer's components.
Imports QBSDKHelperV2
Imports AppMethodHelper
Imports AppClassHelper

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

#Region "Function"

    ''' <summary>
    ''' Callers pass allBillsCreated and validBillItems in and get them cleared on failure;
    ''' someBillsCreated is only ever set True here, so it accumulates across calls.
    ''' totalExciseTaxAmount is changed in place, so the caller sees the adjusted total.
    ''' </summary>
    Private Sub AddBillToQB(ByVal nextBillProcessDate As Date, ByVal bill As QBSDKHelper.Bill, ByVal expenseLine As QBSDKHelper.BillExpenseLine, _
                            ByRef validBillItems As Boolean, ByRef allBillsCreated As Boolean, ByRef someBillsCreated As Boolean, _
                            ByVal lineExciseTaxAmount As Decimal, ByRef totalExciseTaxAmount As Decimal, ByVal shipHandleAmount As Decimal)
        ' A zero-amount expense line is dropped, so if the bill had no other expense lines it
        ' falls to the no-lines branch at the end.
        If expenseLine IsNot Nothing AndAlso expenseLine.Amount.Value <> 0 Then
            bill.LineExpenseList.Add(expenseLine)
        End If

        ' This check runs before the excise and shipping lines are added, so those lines alone
        ' never make a bill; a bill with only item lines also takes the no-lines branch.
        If bill.LineExpenseList.Count > 0 Then

            'Add Excise to COGS
            If entity.ExciseInCOGS.HasValue AndAlso entity.ExciseInCOGS.Value Then
                ' Subtracts rather than adds: a running total of 0 with a line excise of 12.50
                ' becomes -12.50, which then becomes the COGS line below.
                totalExciseTaxAmount -= lineExciseTaxAmount
            End If

            'Sum of excise tax in line items with -ve
            If totalExciseTaxAmount <> 0 Then
                ' Added only when the adjusted total is nonzero, and its amount keeps the total's
                ' sign, for example -12.50.
                Dim expenseExciseCOGS As New QBSDKHelper.BillExpenseLine
                expenseExciseCOGS.AccountRef.ListID = entity.QBBillExciseCOGSAccountID
                expenseExciseCOGS.Amount = totalExciseTaxAmount
                ' The class reference is set only when the entity has a class ID; otherwise it is
                ' left as constructed.
                If Not String.IsNullOrEmpty(entity.QBClassID) Then
                    expenseExciseCOGS.ClassRef.ListID = entity.QBClassID
                End If
                bill.LineExpenseList.Add(expenseExciseCOGS)
            End If

            'Ship Handle
            If shipHandleAmount <> 0 Then
                ' Any nonzero shipping/handling amount, negative included, becomes its own expense
                ' line.
                Dim expenseShipHandle As New QBSDKHelper.BillExpenseLine
                expenseShipHandle.AccountRef.ListID = entity.QBBillShipHandleAccountID
                expenseShipHandle.Amount = shipHandleAmount
                If Not String.IsNullOrEmpty(entity.QBClassID) Then
                    expenseShipHandle.ClassRef.ListID = entity.QBClassID
                End If
                bill.LineExpenseList.Add(expenseShipHandle)
            End If

            'Check that the vendor is a valid QB list item
            Try
                'If qb list item is not valid, log the error and don't submit the QB transaction
                If qbconn.isListItemValid(bill.VendorRef.FullName, "Vendor") = False Then
                    ' An unknown vendor clears both flags and exits before anything is sent, so no
                    ' partial bill reaches QuickBooks.
                    CommonMethod.LogEntry(logFile, "Vendor " & bill.VendorRef.FullName & " is not in QuickBooks. Bill Ref " & bill.RefNumber & " is not added", False)
                    CommonMethod.LogEntry(logErrorFile, "Vendor " & bill.VendorRef.FullName & "is not in QuickBooks. Bill Ref " & bill.RefNumber & " is not added", True)
                    allBillsCreated = False
                    validBillItems = False
                    Exit Sub
                End If

                If bill.LineItemList.Count > 0 Or bill.LineExpenseList.Count > 0 Then
                    ' Sends the request over qbconn and fills the shared qbResponse, which must be
                    ' read right after, before another call reuses it.
                    bill.Add(qbconn, qbResponse)
                    ' An SDK error is logged and clears both flags, as the vendor and exception
                    ' paths do.
                    If qbResponse.isValidResponse Then
                        ' Set only on success, so together with allBillsCreated the caller can
                        ' tell whole, partial or no success.
                        someBillsCreated = True
                        CommonMethod.LogEntry(logFile, "Bill created: Vendor " & bill.VendorRef.FullName & ", Bill Ref " & bill.RefNumber & " on " & nextBillProcessDate.ToShortDateString(), False)
                    Else
                        CommonMethod.LogEntry(logFile, "Bill not added: QuickBooks SDK error while processing Bill Ref " & bill.RefNumber & "for  Vendor " & bill.VendorRef.FullName & " on " & nextBillProcessDate.ToShortDateString(), False)
                        CommonMethod.LogEntry(logFile, "Error Code: " & qbResponse.StatusCode.ToString & ", Message: " & qbResponse.StatusMessage, False)

                        CommonMethod.LogEntry(logErrorFile, "Bill not added: QuickBooks SDK error while processing Bill Ref " & bill.RefNumber & "for  Vendor " & bill.VendorRef.FullName & " on " & nextBillProcessDate.ToShortDateString(), True)
                        CommonMethod.LogEntry(logErrorFile, "Error Code: " & qbResponse.StatusCode.ToString & ", Message: " & qbResponse.StatusMessage, True)
                        allBillsCreated = False
                        validBillItems = False
                    End If
                Else
                    ' This path logs but leaves every flag unchanged.
                    CommonMethod.LogEntry(logFile, "Vendor " & bill.VendorRef.FullName & ", bill " & bill.RefNumber & " on " & nextBillProcessDate.ToShortDateString & " is not added in QuickBooks. The adjusted Bill Amount Is $0.00", False)
                    CommonMethod.LogEntry(logErrorFile, "Vendor " & bill.VendorRef.FullName & ", bill " & bill.RefNumber & " on " & nextBillProcessDate.ToShortDateString & " is not added in QuickBooks. The adjusted Bill Amount Is $0.00", True)
                End If
            Catch ex As Exception
                ' Any exception from the vendor check or the submission ends here; both logs get
                ' the message, and the error log also gets the inner exception's message when
                ' present.
                CommonMethod.LogEntry(logFile, "Bill not created: Exception error while processing " & entity.EntityName & " Bill for Vendor " & bill.VendorRef.FullName & " on " & nextBillProcessDate.ToShortDateString, False)
                CommonMethod.LogEntry(logFile, "Error message: " & ex.Message, False)

                CommonMethod.LogEntry(logErrorFile, "Bill not created: Exception error while processing " & entity.EntityName & " Bill for Vendor " & bill.VendorRef.FullName & " on " & nextBillProcessDate.ToShortDateString, True)
                CommonMethod.LogEntry(logErrorFile, "Error message: " & ex.Message, True)
                If ex.InnerException IsNot Nothing AndAlso Not String.IsNullOrEmpty(ex.InnerException.Message) Then
                    CommonMethod.LogEntry(logErrorFile, vbTab & "Inner Exception: " & ex.InnerException.Message, True)
                End If

                allBillsCreated = False
                validBillItems = False
                ' The dialog is shown only when the GUI is visible, so unattended runs are not
                ' blocked by a modal message box.
                If Not hideGUI Then
                    MessageBox.Show(ex.Message)
                End If
                Exit Sub
            End Try

        Else
            ' No flags change here, so a bill without expense lines is logged but not counted as a
            ' failure.
            CommonMethod.LogEntry(logFile, "Bill not added: No valid expense lines were created while processing Bill Ref " & bill.RefNumber & " for Vendor " & bill.VendorRef.FullName & " on " & nextBillProcessDate.ToShortDateString, False)
            CommonMethod.LogEntry(logErrorFile, "Bill not added: No valid expense lines were created while processing Bill Ref " & bill.RefNumber & " for Vendor " & bill.VendorRef.FullName & " on " & nextBillProcessDate.ToShortDateString, True)
        End If

    End Sub
    ''' <summary>
    ''' Truncates to 41 characters first, then cuts at the first colon: "Parent:Child" becomes
    ''' "Parent", a name starting with ":" becomes empty, and a name with no colon in its first 41
    ''' characters is returned truncated.
    ''' </summary>
    Private Function AdjustVendorName(ByVal fullName As String) As String

        Dim adjustedVendorName As String = fullName
        If fullName.Length > 41 Then
            adjustedVendorName = fullName.Substring(0, 41)

        End If
        Dim pos As Integer = adjustedVendorName.IndexOf(":")

        If pos > 0 Then
            adjustedVendorName = adjustedVendorName.Substring(0, pos)
        ElseIf pos = 0 Then
            adjustedVendorName = ""
        End If

        Return adjustedVendorName
    End Function

#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
