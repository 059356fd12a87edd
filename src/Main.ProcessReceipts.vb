' Posts each day's sales summaries from meadowData into a QuickBooks company file, covering an
' inclusive range of days. ProcessReceipts opens an SDK connection to the file named by the
' selected entity. For each day it checks for an existing receipt of the entity's class, then
' builds a sales receipt from product, fee, discount, credit, adjustment, loyalty, return, tax and
' payment lines, balances it to the payments and adds it. Once a receipt exists for the day, it
' adds an offset credit memo and a Sales COGS journal entry, each skipped when one of the same
' class already exists. Boolean flags carry the outcome of each step, and the entity's
' ReceiptLastProcessed is saved only when every flag reports success.
Partial Public Class Main
    Inherits Form


#Region "ProcessReceipts - Upload Sales Receipts to QBD"

    ''' <summary>
    ''' Walks each day from nextReceiptProcessDate to lastReceiptProcessDate inclusive, comparing
    ''' only the date parts; when the start is after the end, no day is processed and the connection
    ''' is only opened and closed. The start date is passed ByVal, so advancing it day by day leaves
    ''' the caller's value alone. The method reads form-level state (cmbSelectLocation, meadowData,
    ''' appSettings, connInfo, logFile, logErrorFile, hideGUI) and writes qbconn,
    ''' ActiveQBFileAndPath, checkedIn and appSettings.
    ''' </summary>
    Private Sub ProcessReceipts(ByVal nextReceiptProcessDate As Date, ByVal lastReceiptProcessDate As Date)
        ' Created afresh for each day that has sales rows. Its TxnDate comes from the first sales
        ' row and later dates the credit memo, the COGS journal entry and the duplicate queries
        ' for both.
        Dim salesReceipt As QBSDKHelperV2.QBSDKHelper.SalesReceipt = Nothing
        ' Reset to True at the start of each day. It is cleared when any product type on the day
        ' has no valid QuickBooks item, and that stops the whole receipt for the day.
        Dim bProcessError As Boolean = True
        ' Set True only here and never set back to True. Once any day clears it (unmapped item,
        ' failed receipt add, invalid COGS setup or failed COGS entry), no later day in the same
        ' run can advance ReceiptLastProcessed.
        Dim bAddReceiptError As Boolean = True
        Dim bAddJournalDCError As Boolean = False
        Dim bAddJournalEntryError As Boolean = False
        ' True when a receipt of the entity's class already existed for the day or one was added
        ' in this run. It gates the credit memo step, the COGS step and the settings update.
        Dim bReceiptAdded As Boolean = False
        ' True means the credit memo step is finished: a memo of the same class already exists,
        ' one was added, or no memo lines were needed.
        Dim bAddCMError As Boolean = False
        ' Uses the same sense as bAddCMError. It is True when the Sales COGS entry already exists,
        ' was added, or is not needed because COGS is zero.
        Dim bAddJournalCOGSError As Boolean = False
        ' Running total of the rates posted on the receipt, in the same sign as the lines. It is
        ' compared with decPayTotal before the receipt is added.
        Dim decInvReceiptTotal As Decimal = 0.0
        ' Sum of Amount plus FeeAmount over the day's payment items, in the same units as
        ' decInvReceiptTotal.
        Dim decPayTotal As Decimal = 0.0
        ' Tracks receipt lines minus payments. Any non-zero remainder becomes the Total Sales
        ' Adjustment line, which brings the value back to zero.
        Dim decTotalPayCreditDiff As Decimal? = 0.0
        ' Holds a single payment item's amount at a time. It is reused by the undeposited cash
        ' receipt lines and again by the credit memo lines.
        Dim decPayOffsetDiff As Decimal = 0.0
        ' Total of DebitRoundUpAmount over all of the day's payment items. This amount is shifted
        ' from the CASH line onto the DEBIT line.
        Dim decRoundUp As Decimal = 0.0
        ' Sum of TxnLineCOGS over the day's sales rows. It feeds the summary COGS entry and
        ' decides whether any COGS entry is needed at all.
        Dim decCOGS As Decimal = 0.0

        ' An empty selection yields Nothing here. It first fails on entity.QBFullFileName inside
        ' the Try, and the outer Catch logs that failure.
        entity = CType(cmbSelectLocation.SelectedItem, AppClassHelper.MeadowEntity)

        Try
            CommonMethod.LogEntry(logFile, "-- Sales Receipt Processing is started --", False)
            'Check if we have a connection to QBD or not
            If Not qbconn Is Nothing Then
                ' An open connection to a different company file is closed before reconnecting.
                ' String.Equals compares the full paths exactly, including letter case.
                If Not entity.QBFullFileName.Equals(ActiveQBFileAndPath) Then
                    lblQBFileStatus.ForeColor = System.Drawing.Color.Red
                    lblQBFileStatus.Text = "Closing Connection to " & System.IO.Path.GetFileName(ActiveQBFileAndPath)
                    lblQBFileStatus.Refresh()
                    qbconn.Close()
                    qbComp = Nothing
                    ActiveQBFileAndPath = ""
                End If
            End If
            ' Without a company file name no day is processed, and only the status label is
            ' cleared.
            If Not String.IsNullOrEmpty(entity.QBFullFileName) Then
                ' The Finally block sets the cursor back, whichever path the method leaves by.
                Me.WaitCursor()

                lblQBFileStatus.ForeColor = System.Drawing.Color.Red
                lblQBFileStatus.Text = "Connecting to " & System.IO.Path.GetFileName(entity.QBFullFileName)
                lblQBFileStatus.Refresh()

                ' A new connection object is made on every call. connInfo is shared form state, so
                ' the two settings written into it also carry over to later calls.
                qbconn = New QBSDKHelperV2.QBSDKHelper.QBConnection
                connInfo.UseCurrentOpenQBFile = useCurrentOpenQBFile
                connInfo.QbFileAndPath = entity.QBFullFileName
                qbconn.Open(connInfo)
                ' An invalid connection processes no day; the status label is the only report, and
                ' nothing goes to the logs.
                If Not qbconn.isValidQBConnection(connInfo) Then
                    lblQBFileStatus.ForeColor = System.Drawing.Color.Red
                    lblQBFileStatus.Text = "Not connected to QuickBooks"
                    lblQBFileStatus.Refresh()
                Else
                    ' Records which file is open so that a later call can decide whether to close
                    ' it first.
                    ActiveQBFileAndPath = entity.QBFullFileName
                    lblQBFileStatus.ForeColor = System.Drawing.Color.Green
                    lblQBFileStatus.Text = System.IO.Path.GetFileName(ActiveQBFileAndPath)
                    lblQBFileStatus.Refresh()

                    ' Runs only when the entity has a MeadowID. checkedIn is set only on a True
                    ' result and is never cleared in this method.
                    If entity.MeadowID IsNot Nothing Then
                        Dim Comments As String = "Meadow - " & entity.MeadowID
                        If APIHelper.CheckinModule.GeneralProductActivity(Comments, "56", isTestWebAPI, My.Settings.ZALROVIOUserName, "https://vendor-services.example") Then
                            checkedIn = True
                        End If

                    End If

                    ' Each pass handles one day inside its own Try. A failure is logged, and the
                    ' loop still moves on to the next day at the AddDays call.
                    While nextReceiptProcessDate.Date <= lastReceiptProcessDate.Date
                        ' Totals are cleared for each day. decRoundUp is cleared later, and only
                        ' for days that have sales rows.
                        decInvReceiptTotal = 0.0
                        decPayTotal = 0.0
                        decTotalPayCreditDiff = 0.0
                        decCOGS = 0.0
                        CommonMethod.LogEntry(logFile, "Processing " & entity.EntityName & " Sales Receipt for " & nextReceiptProcessDate.ToShortDateString(), False)
                        lblStatus.Text = "Processing " & entity.EntityName & " Sales Receipt for " & nextReceiptProcessDate.ToShortDateString()
                        lblStatus.Refresh()

                        Try
                            Dim receiptCreated As Boolean = False

                            ' Per-day outcome flags start at False; only the step that finishes
                            ' sets its flag to True.
                            bReceiptAdded = False
                            bAddCMError = False
                            bAddJournalCOGSError = False

                            'Add Sales Receipt Line Items
                            Dim selectedClassID As String = entity.QBClassID
                            ' Looks up receipts already in the file for this exact day, of any
                            ' class. Only those whose ClassRef.ListID equals the entity's
                            ' QBClassID count as duplicates.
                            Dim qbQuery As QBSDKHelperV2.QBSDKHelper.SalesReceiptQuery = New QBSDKHelperV2.QBSDKHelper.SalesReceiptQuery
                            qbQuery.DateRangeFilter.FromTxnDate = nextReceiptProcessDate
                            qbQuery.DateRangeFilter.ToTxnDate = nextReceiptProcessDate
                            Dim SalesReceiptList As Generic.List(Of QBSDKHelperV2.QBSDKHelper.SalesReceipt) = qbQuery.QueryList(qbconn, qbResponse)
                            If SalesReceiptList.Count > 0 Then
                                For Each rcpt As QBSDKHelperV2.QBSDKHelper.SalesReceipt In SalesReceiptList
                                    If rcpt.ClassRef.ListID = selectedClassID Then
                                        ' A matching receipt counts as added, so the credit memo
                                        ' and COGS steps still run for the day and can create
                                        ' whichever of them is missing.
                                        receiptCreated = True
                                        bReceiptAdded = True
                                        Exit For
                                    End If
                                Next
                            End If

                            ' Only logs the existing receipt numbers. The new receipt is still
                            ' built so that its date and payment lines can drive the later steps,
                            ' but it is never sent.
                            If receiptCreated Then
                                'Sales Receipt already exists
                                Dim existingReceipts As String = String.Empty
                                Dim iSalesReceiptCount As Integer = 0

                                ' Joins the reference numbers of all matching receipts. For
                                ' example, 1001 and 1002 give "1001, 1002" with the plural label
                                ' "Sales Receipts".
                                For Each rcpt As QBSDKHelperV2.QBSDKHelper.SalesReceipt In SalesReceiptList
                                    If rcpt.ClassRef.ListID = selectedClassID Then
                                        If Not String.IsNullOrEmpty(existingReceipts) Then
                                            existingReceipts &= ", "
                                        End If
                                        existingReceipts &= rcpt.RefNumber
                                        iSalesReceiptCount += 1
                                    End If
                                Next

                                If iSalesReceiptCount > 1 Then
                                    existingReceipts = "Sales Receipts " & existingReceipts
                                Else
                                    existingReceipts = "Sales Receipt " & existingReceipts
                                End If
                                CommonMethod.LogEntry(logFile, SalesReceiptList(0).CustomerRef.FullName & " " & existingReceipts & " already exists for " & nextReceiptProcessDate.ToShortDateString() & ". New Sales Receipt is not added.", False)
                            End If

                            ' Reset for each day, so an unmapped product on an earlier day does
                            ' not block the receipt on this one.
                            bProcessError = True

                            Dim useLoc As String = demoLocation
                            If String.IsNullOrEmpty(useLoc) Then
                                useLoc = entity.MeadowID
                            End If

                            Dim bShowReturn As Boolean = False
                            ' ShowReturn is nullable; when it has no value, no Returns line is
                            ' posted.
                            If entity.ShowReturn.HasValue Then bShowReturn = entity.ShowReturn

                            ' A deferred LINQ query over meadowData.SalesSummaryList, evaluated
                            ' again at every Count and For Each below. Rows match only when
                            ' TxnDate equals nextReceiptProcessDate itself, time included.
                            ' Ordering by Medical then ProductType fixes the order of the product
                            ' lines on the receipt.
                            Dim SalesLineItems = From x In meadowData.SalesSummaryList
                                                 Where (x.TxnDate = nextReceiptProcessDate)
                                                 Order By x.Medical, x.ProductType

                            ' Days with no sales rows skip the receipt, credit memo and COGS
                            ' steps. Such days therefore never advance ReceiptLastProcessed.
                            If SalesLineItems.Count > 0 Then
                                salesReceipt = New QBSDKHelperV2.QBSDKHelper.SalesReceipt
                                Dim receiptLineItems As New List(Of QBSDKHelperV2.QBSDKHelper.SalesReceiptLine)
                                ' The round-up total and the journal flag start fresh for each
                                ' receipt.
                                decRoundUp = 0.0
                                bAddJournalEntryError = False

                                'Add sales receipt header
                                Dim CustomerRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                ' The customer and class references are built once and reused
                                ' as-is by the credit memo. Without a QBClassID, neither the
                                ' receipt nor the memo carries a class.
                                CustomerRef.ListID = entity.QBReceiptCustomerItemID
                                salesReceipt.CustomerRef = CustomerRef
                                Dim ClassRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                If Not String.IsNullOrEmpty(entity.QBClassID) Then
                                    ClassRef.ListID = entity.QBClassID
                                    salesReceipt.ClassRef = ClassRef
                                End If

                                Dim iLineIdx As Integer = 0
                                ' Line discounts and returns are summed across all rows. The sums
                                ' feed the Discounts and Returns lines once the payment summary
                                ' has been read.
                                Dim decDetLineDisc As Decimal = 0.0
                                Dim decDetReturn As Decimal = 0.0

                                For Each item As MeadowData.SalesDetail In SalesLineItems
                                    ' The receipt date is taken once, from the first row in the
                                    ' query order, with the time part dropped.
                                    If iLineIdx = 0 Then
                                        salesReceipt.TxnDate = item.TxnDate.Value.Date

                                        iLineIdx = 1
                                    End If
                                    Dim prodType As String = item.ProductType
                                    Dim itemFullName As String = ""
                                    Dim feeName As String = ""

                                    ' Find returns the first cross-reference whose MeadowValue
                                    ' equals the product type. With no match, itemFullName stays
                                    ' empty and the item check below fails for this row.
                                    Dim productXref As AppClassHelper.ProductXref = entity.ProductXref.Find(Function(x) x.MeadowValue = prodType)

                                    If productXref IsNot Nothing Then
                                        feeName = productXref.QBItemListID

                                        Dim qbItem As QBSDKHelperV2.QBSDKHelper.ItemNonInventory = New QBSDKHelperV2.QBSDKHelper.ItemNonInventory
                                        ' The cross-reference holds the item's ListID, and this
                                        ' query turns it into the FullName that the receipt line
                                        ' refers to. Any exception is swallowed, which leaves
                                        ' itemFullName empty so the validity check reports the row
                                        ' instead.
                                        Try
                                            'Query for fee item
                                            Dim itemQuery As QBSDKHelperV2.QBSDKHelper.ItemNonInventoryQuery = New QBSDKHelperV2.QBSDKHelper.ItemNonInventoryQuery
                                            itemQuery.ListIDList.Add(feeName)

                                            qbItem = itemQuery.QuerySingle(qbconn, qbResponse)

                                            If qbItem IsNot Nothing Then
                                                itemFullName = qbItem.FullName
                                            End If
                                        Catch ex As Exception
                                            'Item does not exist in QBD
                                        End Try

                                    End If
                                    ' Every row is checked, so each unmapped product type for the
                                    ' day is logged before the receipt is dropped. The line is
                                    ' still built and counted in the totals, but bProcessError
                                    ' then keeps the receipt from being added.
                                    If qbconn.isListItemValid(itemFullName, "Item") = False Then
                                        bProcessError = False
                                        bAddReceiptError = False
                                        CommonMethod.LogEntry(logErrorFile, entity.EntityName & " Sales Receipt for " & nextReceiptProcessDate.ToShortDateString(), True)
                                        CommonMethod.LogEntry(logErrorFile, "Meadow Product Type '" & item.ProductType & "' is not set up as a QuickBooks Item.", True)
                                    End If

                                    'Sales Receipt Line
                                    Dim salesReceiptLine As QBSDKHelperV2.QBSDKHelper.SalesReceiptLine = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLine
                                    Dim prcLevel As QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel = New QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel

                                    If If(entity.ShowDiscount, False) Then
                                        salesReceiptLine.isGroupItem = False
                                        Dim itemRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                        itemRef.FullName = itemFullName
                                        salesReceiptLine.ItemOrGroupRef = itemRef
                                        Dim rcptNongroupItem As QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem
                                        rcptNongroupItem.ItemRef = itemRef
                                        rcptNongroupItem.Desc = "Meadow " & prodType

                                        'Add Sales to item details
                                        prcLevel = New QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel
                                        prcLevel.Rate = item.TxnSales.Value
                                        rcptNongroupItem.RatePriceLevel = prcLevel
                                        rcptNongroupItem.Amount = item.TxnSales.Value
                                        ' The product, fee, discount, credit, adjustment, loyalty,
                                        ' return, tax and sales adjustment lines all use the sales
                                        ' tax code named NON; the subtotal and payment lines set
                                        ' none.
                                        rcptNongroupItem.SalesTaxCodeRef.FullName = "NON"
                                        salesReceiptLine.SalesReceiptNonGroup = rcptNongroupItem
                                    Else
                                        salesReceiptLine.isGroupItem = False
                                        Dim itemRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                        itemRef.FullName = itemFullName
                                        salesReceiptLine.ItemOrGroupRef = itemRef
                                        Dim rcptNongroupItem As QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem
                                        rcptNongroupItem.ItemRef = itemRef
                                        rcptNongroupItem.Desc = "Meadow " & prodType

                                        'Add Sales to item details
                                        prcLevel = New QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel
                                        ' Rounded to cents after the line discount is taken off.
                                        ' For example, 49.99 less 5.00 gives 44.99.
                                        prcLevel.Rate = Math.Round(item.TxnSales.Value - item.TxnLineDiscount.Value, 2)
                                        rcptNongroupItem.RatePriceLevel = prcLevel
                                        rcptNongroupItem.Amount = Math.Round(item.TxnSales.Value - item.TxnLineDiscount.Value, 2)
                                        rcptNongroupItem.SalesTaxCodeRef.FullName = "NON"
                                        salesReceiptLine.SalesReceiptNonGroup = rcptNongroupItem
                                    End If

                                    ' Summed in both branches, but used only when ShowDiscount is
                                    ' set, where it joins the order discounts.
                                    decDetLineDisc += item.TxnLineDiscount.Value

                                    ' Zero-rate lines are left off the receipt but still pass
                                    ' through the totals below, where they add nothing.
                                    If prcLevel.Rate.Value <> 0 Then
                                        receiptLineItems.Add(salesReceiptLine)
                                    End If

                                    ' Returns are summed whether or not ShowReturn is set; the sum
                                    ' is posted as a line only when it is.
                                    decDetReturn += item.TxnReturns.Value

                                    iLineIdx += 1
                                    ' Both running totals take the rate actually posted on the
                                    ' line, which is gross or net depending on ShowDiscount.
                                    decInvReceiptTotal += prcLevel.Rate.Value

                                    'prep for the credit memo and journal entry
                                    decTotalPayCreditDiff += prcLevel.Rate.Value

                                    ' COGS is summed for every row, zero-rate rows included.
                                    decCOGS += item.TxnLineCOGS.Value
                                Next

                                ' Any unmapped product means no receipt is added for the day.
                                ' bAddReceiptError also stays False for the rest of the run, so
                                ' later days cannot save a processed date.
                                If bProcessError = False Then
                                    'Sales Receipt is not added. Error line items.
                                    CommonMethod.LogEntry(logErrorFile, entity.EntityName & " Sales Receipt for " & nextReceiptProcessDate.ToShortDateString(), True)
                                    CommonMethod.LogEntry(logErrorFile, "Sales Receipt was not created", True)
                                Else
                                    ' A subtotal line follows the product lines only when at least
                                    ' one product line was kept. It carries no amount of its own
                                    ' and comes before the fee, discount and other lines.
                                    If receiptLineItems.Count > 0 Then
                                        Dim salesReceiptLine As QBSDKHelperV2.QBSDKHelper.SalesReceiptLine = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLine
                                        salesReceiptLine.isGroupItem = False
                                        Dim itemRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                        itemRef.ListID = entity.QBSubtotalItemID
                                        salesReceiptLine.ItemOrGroupRef = itemRef
                                        Dim rcptNongroupItem As QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem
                                        rcptNongroupItem.ItemRef = itemRef
                                        salesReceiptLine.SalesReceiptNonGroup = rcptNongroupItem
                                        receiptLineItems.Add(salesReceiptLine)
                                    End If

                                    ' Deferred query for the day's payment summary. The branch
                                    ' below needs exactly one row; zero rows or several rows fall
                                    ' through to the "Payment information not found" branch.
                                    Dim PaymentList = From x In meadowData.PaymentSummaryList
                                                      Where (x.TxnDate = nextReceiptProcessDate)

                                    If PaymentList.Count = 1 Then
                                        ' Starts from the order-level discounts. Line discounts
                                        ' are added only under ShowDiscount, to match the gross
                                        ' product lines.
                                        Dim decTxnTotalDiscount As Decimal = PaymentList.Single.OrderDiscounts.Value

                                        If If(entity.ShowDiscount, False) Then
                                            decTxnTotalDiscount += decDetLineDisc
                                        End If


                                        ' Pay type fees are posted with their sign as given and
                                        ' are added to both running totals.
                                        If PaymentList.Single.PayTypeFees.Value <> 0 Then
                                            Dim salesReceiptLine As QBSDKHelperV2.QBSDKHelper.SalesReceiptLine = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLine
                                            salesReceiptLine.isGroupItem = False
                                            Dim itemRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                            itemRef.ListID = entity.QbFeesItemID
                                            salesReceiptLine.ItemOrGroupRef = itemRef
                                            Dim rcptNongroupItem As QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem
                                            rcptNongroupItem.ItemRef = itemRef
                                            rcptNongroupItem.Desc = "Pay Type Fees"
                                            Dim prcFeeLevel As QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel = New QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel
                                            prcFeeLevel.Rate = PaymentList.Single.PayTypeFees.Value
                                            rcptNongroupItem.RatePriceLevel = prcFeeLevel
                                            rcptNongroupItem.Amount = PaymentList.Single.PayTypeFees.Value
                                            rcptNongroupItem.SalesTaxCodeRef.FullName = "NON"
                                            salesReceiptLine.SalesReceiptNonGroup = rcptNongroupItem
                                            receiptLineItems.Add(salesReceiptLine)

                                            decInvReceiptTotal += prcFeeLevel.Rate.Value

                                            'prep for the credit memo and journal entry
                                            decTotalPayCreditDiff += prcFeeLevel.Rate.Value
                                        End If

                                        ' The Discounts line carries the rounded discount as a
                                        ' positive amount, while both running totals subtract it.
                                        ' For example, a 15.00 discount lowers decInvReceiptTotal
                                        ' by 15.00.
                                        If decTxnTotalDiscount <> 0 Then
                                            Dim salesReceiptLine As QBSDKHelperV2.QBSDKHelper.SalesReceiptLine = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLine
                                            salesReceiptLine.isGroupItem = False
                                            Dim itemRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                            itemRef.ListID = entity.QBDiscountItemID
                                            salesReceiptLine.ItemOrGroupRef = itemRef
                                            Dim rcptNongroupItem As QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem
                                            rcptNongroupItem.ItemRef = itemRef
                                            rcptNongroupItem.Desc = "Discounts"
                                            Dim prcDiscountLevel As QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel = New QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel
                                            prcDiscountLevel.Rate = Math.Round(decTxnTotalDiscount, 2)
                                            rcptNongroupItem.RatePriceLevel = prcDiscountLevel
                                            rcptNongroupItem.Amount = Math.Round(decTxnTotalDiscount, 2)
                                            rcptNongroupItem.SalesTaxCodeRef.FullName = "NON"
                                            salesReceiptLine.SalesReceiptNonGroup = rcptNongroupItem
                                            receiptLineItems.Add(salesReceiptLine)

                                            decInvReceiptTotal -= prcDiscountLevel.Rate.Value

                                            'prep for the credit memo and journal entry
                                            decTotalPayCreditDiff -= prcDiscountLevel.Rate.Value
                                        End If

                                        ' Credits are posted negated. A Credits value of 20.00
                                        ' becomes a line of -20.00 and lowers both totals by
                                        ' 20.00.
                                        If PaymentList.Single.Credits.Value <> 0 Then
                                            Dim salesReceiptLine As QBSDKHelperV2.QBSDKHelper.SalesReceiptLine = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLine
                                            salesReceiptLine.isGroupItem = False
                                            Dim itemRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                            itemRef.ListID = entity.QbCreditItemID
                                            salesReceiptLine.ItemOrGroupRef = itemRef
                                            Dim rcptNongroupItem As QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem
                                            rcptNongroupItem.ItemRef = itemRef
                                            rcptNongroupItem.Desc = "Credits"
                                            Dim prcLevel As QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel = New QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel
                                            prcLevel.Rate = Convert.ToDouble(PaymentList.Single.Credits.Value) * -1
                                            rcptNongroupItem.RatePriceLevel = prcLevel
                                            rcptNongroupItem.Amount = Convert.ToDouble(PaymentList.Single.Credits.Value) * -1
                                            rcptNongroupItem.SalesTaxCodeRef.FullName = "NON"
                                            salesReceiptLine.SalesReceiptNonGroup = rcptNongroupItem
                                            receiptLineItems.Add(salesReceiptLine)

                                            decInvReceiptTotal += prcLevel.Rate.Value

                                            'prep for the credit memo and journal entry
                                            decTotalPayCreditDiff += prcLevel.Rate.Value
                                        End If

                                        ' Adjustments keep their sign, unlike Credits and Loyalty.
                                        If PaymentList.Single.Adjustments.Value <> 0 Then
                                            Dim salesReceiptLine As QBSDKHelperV2.QBSDKHelper.SalesReceiptLine = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLine
                                            salesReceiptLine.isGroupItem = False
                                            Dim itemRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                            itemRef.ListID = entity.QbAdjustmentItemID
                                            salesReceiptLine.ItemOrGroupRef = itemRef
                                            Dim rcptNongroupItem As QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem
                                            rcptNongroupItem.ItemRef = itemRef
                                            rcptNongroupItem.Desc = "Adjustments"
                                            Dim prcLevel As QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel = New QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel
                                            prcLevel.Rate = PaymentList.Single.Adjustments.Value
                                            rcptNongroupItem.RatePriceLevel = prcLevel
                                            rcptNongroupItem.Amount = PaymentList.Single.Adjustments.Value
                                            rcptNongroupItem.SalesTaxCodeRef.FullName = "NON"
                                            salesReceiptLine.SalesReceiptNonGroup = rcptNongroupItem
                                            receiptLineItems.Add(salesReceiptLine)

                                            decInvReceiptTotal += prcLevel.Rate.Value

                                            'prep for the credit memo and journal entry
                                            decTotalPayCreditDiff += prcLevel.Rate.Value
                                        End If

                                        ' Loyalty is negated in the same way as Credits, so a
                                        ' positive Loyalty value lowers both totals.
                                        If PaymentList.Single.Loyalty.Value <> 0 Then
                                            Dim salesReceiptLine As QBSDKHelperV2.QBSDKHelper.SalesReceiptLine = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLine
                                            salesReceiptLine.isGroupItem = False
                                            Dim itemRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                            itemRef.ListID = entity.QBLoyaltyItemID
                                            salesReceiptLine.ItemOrGroupRef = itemRef
                                            Dim rcptNongroupItem As QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem
                                            rcptNongroupItem.ItemRef = itemRef
                                            rcptNongroupItem.Desc = "Loyalty"
                                            Dim prcLevel As QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel = New QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel
                                            prcLevel.Rate = Convert.ToDouble(PaymentList.Single.Loyalty.Value) * -1
                                            rcptNongroupItem.RatePriceLevel = prcLevel
                                            rcptNongroupItem.Amount = Convert.ToDouble(PaymentList.Single.Loyalty.Value) * -1
                                            rcptNongroupItem.SalesTaxCodeRef.FullName = "NON"
                                            salesReceiptLine.SalesReceiptNonGroup = rcptNongroupItem
                                            receiptLineItems.Add(salesReceiptLine)

                                            decInvReceiptTotal += prcLevel.Rate.Value

                                            'prep for the credit memo and journal entry
                                            decTotalPayCreditDiff += prcLevel.Rate.Value
                                        End If

                                        ' The day's returns are negated and rounded to cents. For
                                        ' example, returns of 7.25 post a Returns line of -7.25.
                                        If bShowReturn And decDetReturn <> 0 Then
                                            Dim salesReceiptLine As QBSDKHelperV2.QBSDKHelper.SalesReceiptLine = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLine
                                            salesReceiptLine.isGroupItem = False
                                            Dim itemRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                            itemRef.ListID = entity.QBReturnItemID
                                            salesReceiptLine.ItemOrGroupRef = itemRef
                                            Dim rcptNongroupItem As QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem
                                            rcptNongroupItem.ItemRef = itemRef
                                            rcptNongroupItem.Desc = "Returns"
                                            Dim prcReturnLevel As QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel = New QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel
                                            prcReturnLevel.Rate = Math.Round(Convert.ToDouble(decDetReturn) * -1, 2)
                                            rcptNongroupItem.RatePriceLevel = prcReturnLevel
                                            rcptNongroupItem.Amount = prcReturnLevel.Rate.Value
                                            rcptNongroupItem.SalesTaxCodeRef.FullName = "NON"
                                            salesReceiptLine.SalesReceiptNonGroup = rcptNongroupItem
                                            receiptLineItems.Add(salesReceiptLine)

                                            decInvReceiptTotal += prcReturnLevel.Rate.Value

                                            'prep for the credit memo and journal entry
                                            decTotalPayCreditDiff += prcReturnLevel.Rate.Value
                                        End If

                                        'add tax line items
                                        For Each itm As AppClassHelper.MeadowXref In PaymentList.Single.TaxList
                                            ' One line is added per non-zero tax amount,
                                            ' referencing that tax entry's own QBListID and
                                            ' described by its MeadowValue.
                                            If itm.Amount <> 0 Then
                                                Dim salesReceiptLine As QBSDKHelperV2.QBSDKHelper.SalesReceiptLine = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLine
                                                salesReceiptLine.isGroupItem = False
                                                Dim itemRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                                itemRef.ListID = itm.QBListID
                                                salesReceiptLine.ItemOrGroupRef = itemRef
                                                Dim rcptNongroupItem As QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem
                                                rcptNongroupItem.ItemRef = itemRef
                                                rcptNongroupItem.Desc = itm.MeadowValue
                                                Dim prcLevel As QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel = New QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel
                                                prcLevel.Rate = itm.Amount.Value
                                                rcptNongroupItem.RatePriceLevel = prcLevel
                                                rcptNongroupItem.Amount = itm.Amount.Value
                                                rcptNongroupItem.SalesTaxCodeRef.FullName = "NON"
                                                salesReceiptLine.SalesReceiptNonGroup = rcptNongroupItem
                                                receiptLineItems.Add(salesReceiptLine)

                                                decInvReceiptTotal += prcLevel.Rate

                                                'prep for the credit memo and journal entry
                                                decTotalPayCreditDiff += prcLevel.Rate
                                            End If
                                        Next

                                        For Each itm As AppClassHelper.PaymentXref In PaymentList.Single.PaymentList
                                            ' Payments are only totalled here, not posted.
                                            ' Subtracting amount plus fee leaves
                                            ' decTotalPayCreditDiff holding receipt lines minus
                                            ' payments.
                                            decPayTotal += itm.Amount.Value + itm.FeeAmount.Value
                                            decTotalPayCreditDiff -= (itm.Amount.Value + itm.FeeAmount.Value)
                                            decRoundUp += itm.DebitRoundUpAmount.Value
                                        Next

                                        ' Balances the receipt to the payments. Example: lines of
                                        ' 161.25 against payments of 161.00 leave 0.25, so a Total
                                        ' Sales Adjustment line of -0.25 is added and
                                        ' decInvReceiptTotal becomes 161.00. While
                                        ' receiptLineItems is empty, the difference is left as is.
                                        If decTotalPayCreditDiff <> 0 Then
                                            If receiptLineItems.Count > 0 Then
                                                'Add Total Sales Adjustment item
                                                Dim salesReceiptLine As QBSDKHelperV2.QBSDKHelper.SalesReceiptLine = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLine
                                                salesReceiptLine.isGroupItem = False
                                                Dim itemRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                                itemRef.ListID = entity.QBTotalSalesOffsetItemID
                                                salesReceiptLine.ItemOrGroupRef = itemRef
                                                Dim rcptNongroupItem As QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem
                                                rcptNongroupItem.ItemRef = itemRef
                                                rcptNongroupItem.Desc = "Total Sales Adjustment"
                                                Dim prcAdjLevel As QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel = New QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel
                                                prcAdjLevel.Rate = Convert.ToDouble(decTotalPayCreditDiff.Value) * -1
                                                rcptNongroupItem.RatePriceLevel = prcAdjLevel
                                                rcptNongroupItem.Amount = Convert.ToDouble(decTotalPayCreditDiff.Value) * -1
                                                rcptNongroupItem.SalesTaxCodeRef.FullName = "NON"
                                                salesReceiptLine.SalesReceiptNonGroup = rcptNongroupItem
                                                receiptLineItems.Add(salesReceiptLine)

                                                decInvReceiptTotal += prcAdjLevel.Rate

                                                'Since the total difference is going to Total Sales Adjustment don't add to Credit Memo
                                                decTotalPayCreditDiff += prcAdjLevel.Rate
                                            End If
                                        End If

                                        decPayOffsetDiff = 0.0

                                        'Handle Undeposited Cash
                                        For Each itm As AppClassHelper.PaymentXref In PaymentList.Single.PaymentList
                                            ' Each payment type becomes its own line, using that
                                            ' item's amount plus fee. The day's round-up is added
                                            ' to a DEBIT item and taken from a CASH item, compared
                                            ' without regard to case. Example: DEBIT 80.00 and
                                            ' CASH 71.00 with a 0.50 round-up give lines of 80.50
                                            ' and 70.50.
                                            decPayOffsetDiff = itm.Amount.Value + itm.FeeAmount.Value

                                            If itm.MeadowValue.ToUpper = "DEBIT" Then
                                                decPayOffsetDiff += decRoundUp
                                            ElseIf itm.MeadowValue.ToUpper = "CASH" Then
                                                decPayOffsetDiff -= decRoundUp
                                            End If

                                            ' Positive amounts post to the item's
                                            ' QBCMPaymentItemListID. A zero amount posts no line.
                                            If decPayOffsetDiff > 0 Then
                                                'Entry for Undeposited Cash - Positive
                                                Dim salesReceiptLine As QBSDKHelperV2.QBSDKHelper.SalesReceiptLine = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLine
                                                salesReceiptLine.isGroupItem = False
                                                Dim itemRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                                itemRef.ListID = itm.QBCMPaymentItemListID
                                                salesReceiptLine.ItemOrGroupRef = itemRef
                                                Dim rcptNongroupItem As QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem
                                                rcptNongroupItem.ItemRef = itemRef
                                                rcptNongroupItem.Desc = ("Meadow " & itm.MeadowValue).Trim
                                                Dim prcUPCPosLevel As QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel = New QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel
                                                prcUPCPosLevel.Rate = decPayOffsetDiff
                                                rcptNongroupItem.RatePriceLevel = prcUPCPosLevel
                                                rcptNongroupItem.Amount = decPayOffsetDiff
                                                salesReceiptLine.SalesReceiptNonGroup = rcptNongroupItem
                                                receiptLineItems.Add(salesReceiptLine)

                                            ElseIf decPayOffsetDiff < 0 Then
                                                'Entry for Undeposited Cash - Negative
                                                Dim salesReceiptLine As QBSDKHelperV2.QBSDKHelper.SalesReceiptLine = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLine
                                                salesReceiptLine.isGroupItem = False
                                                Dim itemRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                                itemRef.ListID = itm.QBCMPaymentOffsetListID
                                                salesReceiptLine.ItemOrGroupRef = itemRef
                                                Dim rcptNongroupItem As QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem = New QBSDKHelperV2.QBSDKHelper.SalesReceiptLineItem
                                                rcptNongroupItem.ItemRef = itemRef
                                                ' The date in the description comes from
                                                ' salesReceipt.TxnDate, which was set from the first
                                                ' sales row.
                                                rcptNongroupItem.Desc = ("Meadow " & itm.MeadowValue).Trim & " adjust for " & salesReceipt.TxnDate.Value.ToShortDateString & " Sales Receipt"
                                                Dim prcUPCNegLevel As QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel = New QBSDKHelperV2.QBSDKHelper.QBRatePriceLevel
                                                ' Negative amounts post to QBCMPaymentOffsetListID
                                                ' with the sign flipped, so a -25.00 payment type
                                                ' becomes a 25.00 line.
                                                prcUPCNegLevel.Rate = -decPayOffsetDiff
                                                rcptNongroupItem.RatePriceLevel = prcUPCNegLevel
                                                rcptNongroupItem.Amount = -decPayOffsetDiff
                                                salesReceiptLine.SalesReceiptNonGroup = rcptNongroupItem
                                                receiptLineItems.Add(salesReceiptLine)
                                            End If
                                        Next
                                        salesReceipt.LineItemList = receiptLineItems

                                        ' Cleared so the response check below reacts only to this
                                        ' day's add. When the add is skipped, it stays Nothing and
                                        ' that check does nothing.
                                        qbResponse = Nothing

                                        ' Blocks a negative receipt total that is below the
                                        ' payment total, for example -20.00 against payments of
                                        ' -5.00. Nothing is added here, but bReceiptAdded keeps
                                        ' its value, so for an existing receipt the later steps
                                        ' still run.
                                        If decInvReceiptTotal < 0 And decInvReceiptTotal < decPayTotal Then
                                            'Add only to error log
                                            CommonMethod.LogEntry(logFile, entity.EntityName & " Sales Receipt for " & nextReceiptProcessDate.ToShortDateString(), False)
                                            CommonMethod.LogEntry(logFile, "Payment total of " & decPayTotal.ToString("C2") & " exceeds receipt total of " & decInvReceiptTotal.ToString("C2") & " and receipt total is negative. Sales Receipt is not created.", False)
                                            CommonMethod.LogEntry(logErrorFile, entity.EntityName & " Sales Receipt for " & nextReceiptProcessDate.ToShortDateString(), True)
                                            CommonMethod.LogEntry(logErrorFile, "Payment total of " & decPayTotal.ToString("C2") & " exceeds receipt total of " & decInvReceiptTotal.ToString("C2") & " and receipt total is negative. Sales Receipt is not created.", True)
                                        Else
                                            If receiptLineItems.Count > 0 Then
                                                If receiptCreated Then
                                                    ' An existing receipt is not sent again, and
                                                    ' qbResponse stays Nothing so the response check
                                                    ' below is skipped.
                                                    qbResponse = Nothing
                                                Else
                                                    Try
                                                        salesReceipt.Add(qbconn, qbResponse)

                                                        ' An invalid response is logged here and reported
                                                        ' again, with its status code, by the check after
                                                        ' the add.
                                                        If qbResponse.isValidResponse Then
                                                            CommonMethod.LogEntry(logFile, "Sales Receipt Added. Receipt amount: " & decInvReceiptTotal.ToString("C2"), False)
                                                            bReceiptAdded = True
                                                        Else
                                                            CommonMethod.LogEntry(logFile, "QB SDK error adding Sales Receipt: " & qbResponse.StatusMessage, False)
                                                            CommonMethod.LogEntry(logErrorFile, "QB SDK error adding Sales Receipt: " & qbResponse.StatusMessage, True)
                                                            bReceiptAdded = False
                                                        End If
                                                    Catch excReceipt As Exception
                                                        ' An exception also clears bAddReceiptError, so no
                                                        ' later day in this run can advance the saved date.
                                                        bAddReceiptError = False
                                                        bReceiptAdded = False
                                                        CommonMethod.LogEntry(logFile, "QuickBooks SDK error while processing " & entity.EntityName & " Sales Receipt for " & nextReceiptProcessDate.ToShortDateString() & ". See Error Log for more information.", False)
                                                        CommonMethod.LogEntry(logErrorFile, "QuickBooks SDK error while processing " & entity.EntityName & " Sales Receipt for " & nextReceiptProcessDate.ToShortDateString(), True)
                                                        CommonMethod.LogEntry(logErrorFile, "Error message: " & excReceipt.Message, True)
                                                        If Not hideGUI Then
                                                            MessageBox.Show(excReceipt.Message)
                                                        End If
                                                        If excReceipt.InnerException IsNot Nothing AndAlso Not String.IsNullOrEmpty(excReceipt.InnerException.Message) Then
                                                            CommonMethod.LogEntry(logErrorFile, vbTab & "Inner Exception: " & excReceipt.InnerException.Message, True)
                                                        End If
                                                    End Try
                                                End If
                                            End If

                                        End If

                                        'Skip the remaining steps if the receipt is not added
                                        If qbResponse IsNot Nothing Then
                                            ' An invalid add response clears bAddReceiptError and
                                            ' shows a message box unless hideGUI is set. The later
                                            ' steps are skipped because bReceiptAdded was left
                                            ' False.
                                            If qbResponse.isValidResponse = False Then
                                                If Not hideGUI Then
                                                    System.Windows.Forms.MessageBox.Show("QB SDK error adding the Sales Receipt." & vbLf & vbLf & "   Code: " & qbResponse.StatusCode.ToString & vbLf & vbLf & "   Message: " & qbResponse.StatusMessage, "QB SDK Error", System.Windows.Forms.MessageBoxButtons.OK)
                                                End If
                                                CommonMethod.LogEntry(logFile, "QB SDK error adding the Sales Receipt. Code: " & qbResponse.StatusCode.ToString & " Message: " & qbResponse.StatusMessage, False)
                                                CommonMethod.LogEntry(logErrorFile, "QB SDK error adding the Sales Receipt. Code: " & qbResponse.StatusCode.ToString & " Message: " & qbResponse.StatusMessage, True)

                                                bAddReceiptError = False
                                            End If
                                        End If


                                        'Are there any Credit Memos for the receipt day?
                                        If bReceiptAdded Then
                                            Dim isDupCM As Boolean = False

                                            ' A credit memo dated on the receipt's day with the
                                            ' entity's class counts as done. Only each memo's
                                            ' class is compared, not its lines.
                                            Dim cmQuery As QBSDKHelperV2.QBSDKHelper.CreditMemoQuery = New QBSDKHelperV2.QBSDKHelper.CreditMemoQuery
                                            cmQuery.DateRangeFilter.FromTxnDate = salesReceipt.TxnDate.Value
                                            cmQuery.DateRangeFilter.ToTxnDate = salesReceipt.TxnDate.Value
                                            Dim CMList As Generic.List(Of QBSDKHelperV2.QBSDKHelper.CreditMemo) = cmQuery.QueryList(qbconn, qbResponse)
                                            If CMList.Count > 0 Then
                                                For Each existingCM As QBSDKHelperV2.QBSDKHelper.CreditMemo In CMList
                                                    If existingCM.ClassRef.ListID = selectedClassID Then
                                                        isDupCM = True
                                                        bAddCMError = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If

                                            ' The memo moves each negative payment type from the
                                            ' offset item back to its payment item, using amount
                                            ' plus fee without the round-up. For example, a
                                            ' payment type totalling -25.00 gives an offset line
                                            ' of 25.00 and a payment line of -25.00, netting to
                                            ' zero.
                                            If Not isDupCM Then
                                                Dim CM As QBSDKHelperV2.QBSDKHelper.CreditMemo
                                                CM = New QBSDKHelperV2.QBSDKHelper.CreditMemo
                                                Dim CMLineItems As New List(Of QBSDKHelperV2.QBSDKHelper.CreditMemoLine)
                                                ' Reuses the CustomerRef and ClassRef objects built
                                                ' for the receipt header.
                                                CM.CustomerRef = CustomerRef
                                                CM.TxnDate = salesReceipt.TxnDate.Value
                                                If Not String.IsNullOrEmpty(entity.QBClassID) Then
                                                    CM.ClassRef = ClassRef
                                                End If

                                                For Each itm As AppClassHelper.PaymentXref In PaymentList.Single.PaymentList
                                                    decPayOffsetDiff = itm.Amount.Value + itm.FeeAmount.Value

                                                    ' Positive and zero payment types add nothing to the
                                                    ' memo.
                                                    If decPayOffsetDiff < 0 Then
                                                        'Entry for Undeposited Cash - Negative
                                                        Dim CMLine As QBSDKHelperV2.QBSDKHelper.CreditMemoLine = New QBSDKHelperV2.QBSDKHelper.CreditMemoLine
                                                        CMLine.isGroupItem = False
                                                        Dim itemRef As QBSDKHelperV2.QBSDKHelper.QBRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                                        itemRef.ListID = itm.QBCMPaymentOffsetListID
                                                        CMLine.ItemOrGroupRef = itemRef

                                                        Dim cmNongroupItem As QBSDKHelperV2.QBSDKHelper.CreditMemoLineItem = New QBSDKHelperV2.QBSDKHelper.CreditMemoLineItem
                                                        cmNongroupItem.ItemRef = itemRef
                                                        cmNongroupItem.Desc = itm.MeadowValue & " adjust for " & salesReceipt.TxnDate.Value.ToShortDateString & " Sales Receipt"
                                                        ' Memo lines use QBRate rather than the price-level
                                                        ' rate used on receipt lines, and set no amount or
                                                        ' tax code of their own.
                                                        Dim prcSubLevel As QBSDKHelperV2.QBSDKHelper.QBRate = New QBSDKHelperV2.QBSDKHelper.QBRate
                                                        prcSubLevel.Rate = -decPayOffsetDiff
                                                        cmNongroupItem.Rate = prcSubLevel

                                                        CMLine.CreditMemoNonGroup = cmNongroupItem
                                                        CMLineItems.Add(CMLine)

                                                        'Entry for Undeposited Cash - Positive
                                                        CMLine = New QBSDKHelperV2.QBSDKHelper.CreditMemoLine
                                                        CMLine.isGroupItem = False
                                                        itemRef = New QBSDKHelperV2.QBSDKHelper.QBRef
                                                        itemRef.ListID = itm.QBCMPaymentItemListID
                                                        CMLine.ItemOrGroupRef = itemRef

                                                        cmNongroupItem = New QBSDKHelperV2.QBSDKHelper.CreditMemoLineItem
                                                        cmNongroupItem.ItemRef = itemRef
                                                        cmNongroupItem.Desc = itm.MeadowValue & " adjust for " & salesReceipt.TxnDate.Value.ToShortDateString & " Sales Receipt"
                                                        prcSubLevel = New QBSDKHelperV2.QBSDKHelper.QBRate
                                                        prcSubLevel.Rate = decPayOffsetDiff
                                                        cmNongroupItem.Rate = prcSubLevel

                                                        CMLine.CreditMemoNonGroup = cmNongroupItem
                                                        CMLineItems.Add(CMLine)
                                                    End If
                                                Next
                                                CM.LineItemList = CMLineItems

                                                'Make sure the credit memo is not created when all payment items are positive
                                                If CMLineItems.Count > 0 Then
                                                    Try
                                                        CM.Add(qbconn, qbResponse)

                                                        ' A successful add, or having no lines to add, sets
                                                        ' bAddCMError True. An exception leaves it at the
                                                        ' False set at the start of the day.
                                                        If qbResponse.isValidResponse Then
                                                            CommonMethod.LogEntry(logFile, "Offset Credit Memo Added", False)
                                                            bAddCMError = True
                                                        Else
                                                            CommonMethod.LogEntry(logFile, "QB SDK error adding adjustment Credit Memo: " & qbResponse.StatusMessage, False)
                                                            CommonMethod.LogEntry(logErrorFile, "QB SDK error adding adjustment Credit Memo: " & qbResponse.StatusMessage, True)
                                                            If Not hideGUI Then
                                                                System.Windows.Forms.MessageBox.Show("QB SDK error adding adjustment Credit Memo. " & vbLf & "Credit Memo is not added to QuickBooks" & vbLf & vbLf & "   Code: " & qbResponse.StatusCode.ToString & vbLf & vbLf & "   Message: " & qbResponse.StatusMessage, "QB SDK Error", System.Windows.Forms.MessageBoxButtons.OK)
                                                            End If
                                                            bAddCMError = False
                                                        End If
                                                    Catch exCM As Exception
                                                        CommonMethod.LogEntry(logFile, "QB SDK error adding adjustment Credit Memo: " & exCM.Message, False)
                                                        CommonMethod.LogEntry(logErrorFile, "QB SDK error adding adjustment Credit Memo: " & exCM.Message, True)
                                                        If exCM.InnerException IsNot Nothing AndAlso Not String.IsNullOrEmpty(exCM.InnerException.Message) Then
                                                            CommonMethod.LogEntry(logErrorFile, vbTab & "Inner Exception: " & exCM.InnerException.Message, True)
                                                        End If
                                                        If Not hideGUI Then
                                                            MessageBox.Show("Exception error adding adjustment Credit Memo. " & vbLf & "Credit Memo is not added to QuickBooks" & vbLf & vbLf & exCM.Message, "Exception Error", MessageBoxButtons.OK)
                                                        End If
                                                    End Try
                                                Else
                                                    bAddCMError = True
                                                End If
                                            End If
                                        End If

                                        'Are there any Journal Entries for the receipt day?
                                        '   Sales COGS Offset for Credit Memo and Undeposited Cash
                                        If bReceiptAdded Then
                                            Dim jeDCCreated As Boolean = False

                                            ' Line items are requested because the duplicate test
                                            ' reads the class from the first debit/credit line of
                                            ' each entry.
                                            Dim ccQuery As QBSDKHelperV2.QBSDKHelper.JournalEntryQuery = New QBSDKHelperV2.QBSDKHelper.JournalEntryQuery
                                            ccQuery.DateRangeFilter.FromTxnDate = salesReceipt.TxnDate.Value
                                            ccQuery.DateRangeFilter.ToTxnDate = salesReceipt.TxnDate.Value
                                            ccQuery.IncludeLineItems = True
                                            Dim JEList As Generic.List(Of QBSDKHelperV2.QBSDKHelper.JournalEntry) = ccQuery.QueryList(qbconn, qbResponse)
                                            If JEList.Count > 0 Then
                                                For Each je As QBSDKHelperV2.QBSDKHelper.JournalEntry In JEList
                                                    ' Only entries with RefNumber "Sales COGS" whose
                                                    ' first line carries the entity's class count as
                                                    ' existing.
                                                    If je.RefNumber = "Sales COGS" Then
                                                        If je.DebitCreditList(0).ClassRef.ListID = selectedClassID Then
                                                            jeDCCreated = True
                                                            bAddJournalCOGSError = True
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If

                                            ' Zero total COGS needs no entry and counts as done.
                                            ' The test uses the day's summed total, even when
                                            ' detail mode would post per-row lines.
                                            If decCOGS = 0.0 Then
                                                bAddJournalCOGSError = True
                                            ElseIf jeDCCreated Then
                                                CommonMethod.LogEntry(logFile, "COGS Journal Entry already exists for " & nextReceiptProcessDate.ToShortDateString & ". New Sales COGS Journal Entry is not added.", False)
                                            Else
                                                Dim isCOGSValid As Boolean = True

                                                Dim jeDC As QBSDKHelperV2.QBSDKHelper.JournalEntry
                                                jeDC = New QBSDKHelperV2.QBSDKHelper.JournalEntry
                                                ' Dated from the receipt rather than from
                                                ' nextReceiptProcessDate. The RefNumber set below is
                                                ' the fixed text the duplicate check looks for.
                                                jeDC.TxnDate = salesReceipt.TxnDate
                                                jeDC.RefNumber = "Sales COGS"
                                                jeDC.IsAdjustment = False
                                                jeDC.DebitCreditList = New List(Of QBSDKHelperV2.QBSDKHelper.QBDebitCredit)

                                                'Add details
                                                If entity.DetailSalesCOGS Then
                                                    For Each itm As MeadowData.SalesDetail In SalesLineItems
                                                        Dim decItemTotal As Decimal = itm.TxnLineCOGS.Value

                                                        If decItemTotal <> 0 Then
                                                            Dim cogsAcct As String
                                                            Dim invatAcct As String

                                                            ' Here the cross-reference must match exactly once,
                                                            ' which is stricter than the Find used for receipt
                                                            ' lines that takes the first match.
                                                            Dim prodXref = entity.ProductXref.Where(Function(x) x.MeadowValue = itm.ProductType)

                                                            If prodXref.Count = 1 Then
                                                                ' Amounts always stay positive. Positive COGS
                                                                ' credits the cost-of-goods account and debits
                                                                ' inventory asset; negative COGS swaps the accounts
                                                                ' and negates the amount. For example, -12.50
                                                                ' credits inventory asset 12.50 and debits cost of
                                                                ' goods 12.50.
                                                                If decItemTotal > 0 Then
                                                                    'positive Sales COGS
                                                                    invatAcct = prodXref.Single.QBInventoryAssetListID
                                                                    cogsAcct = prodXref.Single.QBCostOfGoodsSoldListID
                                                                Else
                                                                    'negative Sales COGS
                                                                    decItemTotal = -decItemTotal
                                                                    cogsAcct = prodXref.Single.QBInventoryAssetListID
                                                                    invatAcct = prodXref.Single.QBCostOfGoodsSoldListID
                                                                End If

                                                                Dim DCLine As QBSDKHelperV2.QBSDKHelper.QBDebitCredit = New QBSDKHelperV2.QBSDKHelper.QBDebitCredit
                                                                DCLine.LineType = QBSDKHelperV2.QBSDKHelper.DebitCreditType.Credit
                                                                DCLine.AccountRef.ListID = cogsAcct
                                                                DCLine.Amount = decItemTotal
                                                                DCLine.Memo = "Sales Receipts COGS for " & salesReceipt.TxnDate.Value.ToShortDateString
                                                                ' Both lines of each pair carry the entity's class
                                                                ' when one is set, matching the class the duplicate
                                                                ' check compares.
                                                                If Not String.IsNullOrEmpty(entity.QBClassID) Then
                                                                    DCLine.ClassRef.ListID = entity.QBClassID
                                                                End If
                                                                jeDC.DebitCreditList.Add(DCLine)

                                                                Dim DCDebitLine As QBSDKHelperV2.QBSDKHelper.QBDebitCredit = New QBSDKHelperV2.QBSDKHelper.QBDebitCredit
                                                                DCDebitLine.LineType = QBSDKHelperV2.QBSDKHelper.DebitCreditType.Debit
                                                                DCDebitLine.AccountRef.ListID = invatAcct
                                                                DCDebitLine.Amount = decItemTotal
                                                                DCDebitLine.Memo = "Sales Receipts COGS for " & salesReceipt.TxnDate.Value.ToShortDateString
                                                                If Not String.IsNullOrEmpty(entity.QBClassID) Then
                                                                    DCDebitLine.ClassRef.ListID = entity.QBClassID
                                                                End If
                                                                jeDC.DebitCreditList.Add(DCDebitLine)

                                                            Else
                                                                ' Any missing or repeated cross-reference stops the
                                                                ' whole entry, but the loop continues so that every
                                                                ' bad product type gets logged.
                                                                isCOGSValid = False

                                                                If prodXref.Count = 0 Then
                                                                    CommonMethod.LogEntry(logFile, "Inventory Asset and COGS Account settings entry for '" & itm.ProductType & "' is missing.", False)
                                                                    CommonMethod.LogEntry(logFile, "  COGS Journal entry is not created.", False)
                                                                    CommonMethod.LogEntry(logErrorFile, "Inventory Asset and COGS Account settings entry for '" & itm.ProductType & "' is missing.", True)
                                                                    CommonMethod.LogEntry(logErrorFile, "  COGS Journal entry is not created.", True)

                                                                    If Not hideGUI Then MessageBox.Show("Inventory Asset and COGS Account settings entry for '" & itm.ProductType & "' is missing. " & "Sales COGS Journal entry is not added", "Product Error", MessageBoxButtons.OK)
                                                                Else
                                                                    CommonMethod.LogEntry(logFile, "Multiple Inventory Asset and COGS Account settings entries for '" & itm.ProductType & "'.", False)
                                                                    CommonMethod.LogEntry(logFile, "  COGS Journal entry is not created.", False)
                                                                    CommonMethod.LogEntry(logErrorFile, "Multiple Inventory Asset and COGS Account settings entries for '" & itm.ProductType & "'.", True)
                                                                    CommonMethod.LogEntry(logErrorFile, "  COGS Journal entry is not created.", True)

                                                                    If Not hideGUI Then MessageBox.Show("Multiple Inventory Asset and COGS Account settings entries for '" & itm.ProductType & "'. " & "Sales COGS Journal entry is not added", "Product Error", MessageBoxButtons.OK)
                                                                End If

                                                                ' The message is added to
                                                                ' meadowData.ValidationErrors at most once, however
                                                                ' many rows fail.
                                                                msg = "COGS Journal entry is not created"
                                                                Dim qCnt = (From x In meadowData.ValidationErrors
                                                                            Where x = msg)
                                                                If qCnt.Count = 0 Then
                                                                    meadowData.ValidationErrors.Add(msg)
                                                                End If
                                                            End If
                                                        End If

                                                    Next
                                                Else
                                                    'not adding details
                                                    Dim cogsAcct As String
                                                    Dim invatAcct As String

                                                    ' Summary mode posts one pair for the whole day,
                                                    ' using the entity's inventory adjustment accounts
                                                    ' and the same sign rule as detail mode. decCOGS
                                                    ' itself is negated when negative, so the success
                                                    ' log shows its absolute value.
                                                    If decCOGS > 0 Then
                                                        'positive Sales COGS
                                                        invatAcct = entity.QBInvAdjustInvAssetAccountID
                                                        cogsAcct = entity.QBInvAdjustCOGSAccountID
                                                    Else
                                                        'negative Sales COGS
                                                        decCOGS = -decCOGS
                                                        cogsAcct = entity.QBInvAdjustInvAssetAccountID
                                                        invatAcct = entity.QBInvAdjustCOGSAccountID
                                                    End If

                                                    Dim DCLine As QBSDKHelperV2.QBSDKHelper.QBDebitCredit = New QBSDKHelperV2.QBSDKHelper.QBDebitCredit
                                                    DCLine.LineType = QBSDKHelperV2.QBSDKHelper.DebitCreditType.Credit
                                                    DCLine.AccountRef.ListID = cogsAcct
                                                    DCLine.Amount = decCOGS
                                                    DCLine.Memo = "Sales Receipts COGS for " & salesReceipt.TxnDate.Value.ToShortDateString
                                                    If Not String.IsNullOrEmpty(entity.QBClassID) Then
                                                        DCLine.ClassRef.ListID = entity.QBClassID
                                                    End If
                                                    jeDC.DebitCreditList.Add(DCLine)

                                                    Dim DCDebitLine As QBSDKHelperV2.QBSDKHelper.QBDebitCredit = New QBSDKHelperV2.QBSDKHelper.QBDebitCredit
                                                    DCDebitLine.LineType = QBSDKHelperV2.QBSDKHelper.DebitCreditType.Debit
                                                    DCDebitLine.AccountRef.ListID = invatAcct
                                                    DCDebitLine.Amount = decCOGS
                                                    DCDebitLine.Memo = "Sales Receipts COGS for " & salesReceipt.TxnDate.Value.ToShortDateString
                                                    If Not String.IsNullOrEmpty(entity.QBClassID) Then
                                                        DCDebitLine.ClassRef.ListID = entity.QBClassID
                                                    End If
                                                    jeDC.DebitCreditList.Add(DCDebitLine)
                                                End If

                                                ' An invalid setup adds no entry and clears both
                                                ' flags, which blocks the saved date for this day
                                                ' and for every later day in the run.
                                                If Not isCOGSValid Then
                                                    bAddJournalCOGSError = False
                                                    bAddReceiptError = False
                                                Else
                                                    Try
                                                        jeDC.Add(qbconn, qbResponse)
                                                        ' Success sets the COGS flag that the settings
                                                        ' update waits for.
                                                        If qbResponse.isValidResponse Then
                                                            bAddJournalEntryError = True
                                                            bAddJournalDCError = True
                                                            bAddJournalCOGSError = True
                                                            CommonMethod.LogEntry(logFile, "Sales COGS Journal Entry Ref Number '" & jeDC.RefNumber & "' is added. Total COGS:" & decCOGS.ToString("C2"), False)

                                                        Else
                                                            bAddJournalCOGSError = False
                                                            bAddReceiptError = False
                                                            CommonMethod.LogEntry(logFile, "QB SDK error adding the Sales COGS Journal. Code: " & qbResponse.StatusCode.ToString & " Message: " & qbResponse.StatusMessage, False)
                                                            CommonMethod.LogEntry(logErrorFile, "QB SDK error adding the Sales COGS Journal. Code: " & qbResponse.StatusCode.ToString & " Message: " & qbResponse.StatusMessage, True)

                                                            If Not hideGUI Then
                                                                System.Windows.Forms.MessageBox.Show("QB SDK error adding the Sales COGS Journal. " & vbLf & "Sales COGS Journal is not added to QuickBooks" & vbLf & vbLf & "   Code: " & qbResponse.StatusCode.ToString & vbLf & vbLf & "   Message: " & qbResponse.StatusMessage, "QB SDK Error", System.Windows.Forms.MessageBoxButtons.OK)
                                                            End If
                                                        End If
                                                    Catch exJE As Exception
                                                        ' An exception clears both flags in the same way as
                                                        ' an invalid response.
                                                        bAddJournalCOGSError = False
                                                        bAddReceiptError = False
                                                        CommonMethod.LogEntry(logFile, "QB SDK error adding the Journal Entry: " & exJE.Message, False)
                                                        CommonMethod.LogEntry(logErrorFile, "QB SDK error adding the Sales COGS Journal Entry: " & exJE.Message, True)
                                                        If exJE.InnerException IsNot Nothing AndAlso Not String.IsNullOrEmpty(exJE.InnerException.Message) Then
                                                            CommonMethod.LogEntry(logErrorFile, vbTab & "Inner Exception: " & exJE.InnerException.Message, True)
                                                        End If
                                                        If Not hideGUI Then
                                                            MessageBox.Show("Exception error adding the Sales COGS Journal. " & vbLf & "Sales COGS Journal is not added to QuickBooks" & vbLf & vbLf & exJE.Message, "Exception Error", MessageBoxButtons.OK)
                                                        End If
                                                    End Try
                                                End If
                                            End If
                                        End If
                                    Else
                                        'should never reach here
                                        bAddReceiptError = False
                                        ' Reached when the day has sales rows but not exactly one
                                        ' payment summary row. It clears bAddReceiptError, logs to
                                        ' both logs and shows the message unless hideGUI is set.
                                        Dim msg As String = "Error while processing " & entity.EntityName & " Sales Receipt for " & nextReceiptProcessDate.ToShortDateString() & ". Payment information not found. Sales receipt is not added to QuickBooks"
                                        CommonMethod.LogEntry(logFile, msg, True)
                                        CommonMethod.LogEntry(logErrorFile, msg, True)

                                        If Not hideGUI Then
                                            MessageBox.Show(msg)
                                        End If
                                    End If
                                End If
                            Else
                                'No items for the receipt
                                bAddJournalEntryError = False
                                ' Logged only. bReceiptAdded keeps whatever the duplicate check
                                ' set, and the day is not saved as processed.
                                CommonMethod.LogEntry(logFile, "No Sales for customer on " & nextReceiptProcessDate.ToShortDateString() & ". Sales Receipt is not added.", False)
                            End If

                            ' ReceiptLastProcessed advances only when the run-wide flag is still
                            ' True, the day's receipt, credit memo and COGS steps all finished,
                            ' and dtReceipts is unchecked or hidden. A day blocked only by a
                            ' per-day flag does not stop a later day from saving a later date.
                            If bAddReceiptError And bReceiptAdded And bAddCMError And bAddJournalCOGSError And (Not dtReceipts.Checked Or Not dtReceipts.Visible) Then
                                'update appsetting last process
                                Dim ent = (From x In appSettings.MeadowEntitySettings
                                           Where (x.EntityName = entity.EntityName))

                                ' Requires exactly one settings entry with the entity's name; with
                                ' none or several, nothing is saved.
                                If ent.Count = 1 Then
                                    ent.Single.ReceiptLastProcessed = nextReceiptProcessDate

                                    ' The settings path is rebuilt from
                                    ' My.Settings.CommonDataFolder and the application's product
                                    ' name on each save.
                                    strXMLAppSettingsFullFileName = System.IO.Path.Combine(My.Settings.CommonDataFolder, My.Application.Info.ProductName & ".XML")

                                    Try
                                        ' After saving, appSettings is reloaded from the folder,
                                        ' which replaces the object the query above read from.
                                        appSettings.Save(strXMLAppSettingsFullFileName)
                                        appSettings = New AppClassHelper.AppSettings(My.Settings.CommonDataFolder)
                                    Catch ex As Exception
                                        CommonMethod.LogEntry(logErrorFile, "Exception while updating Last Process Date: " & ex.Message, True)
                                        If Not hideGUI Then
                                            MessageBox.Show("Error saving the updated Settings data", "Settings File Save Error", MessageBoxButtons.OK)
                                        End If
                                    End Try
                                End If
                            End If
                        Catch ex As Exception
                            ' Logs the failure with the day's date and shows it unless hideGUI is
                            ' set. The loop then continues with the next day.
                            CommonMethod.LogEntry(logErrorFile, "Exception while processing Sales Receipts on " & nextReceiptProcessDate.ToShortDateString() & ": " & ex.Message, True)
                            If Not hideGUI Then
                                MessageBox.Show("Error processing Sales Receipts on " & nextReceiptProcessDate.ToShortDateString() & ":" & vbLf & vbLf & ex.Message)
                            End If
                        End Try
                        ' Sits outside the day's Try, so the loop still advances after an
                        ' exception.
                        nextReceiptProcessDate = nextReceiptProcessDate.AddDays(1)
                    End While

                    CommonMethod.LogEntry(logFile, entity.EntityName & " Sales Receipt processing completed.", False)

                    lblQBFileStatus.ForeColor = System.Drawing.Color.Red
                    lblQBFileStatus.Text = "Closing Connection to " & System.IO.Path.GetFileName(ActiveQBFileAndPath)
                    lblQBFileStatus.Refresh()
                    ' Closing after the range and clearing ActiveQBFileAndPath means the next call
                    ' opens a fresh connection.
                    qbconn.Close()
                    qbComp = Nothing
                    ActiveQBFileAndPath = ""
                    lblQBFileStatus.ForeColor = System.Drawing.Color.Red
                    lblQBFileStatus.Text = "Not connected to QuickBooks"
                    lblQBFileStatus.Refresh()
                End If

            End If

            ' Cleared on every path that finishes without an exception; after an exception, the
            ' outer Catch leaves the last day's text in place.
            lblStatus.Text = ""
            lblStatus.Refresh()
        Catch ex As Exception
            CommonMethod.LogEntry(logErrorFile, "Exception while processing Sales Receipts: " & ex.Message, True)
            If Not hideGUI Then
                MessageBox.Show("Error processing Sales Receipts:" & vbLf & vbLf & ex.Message)
            End If
        Finally
            ' Restores the normal cursor even when WaitCursor was never called.
            Me.NormalCursor()
        End Try

    End Sub

#End Region

End Class
