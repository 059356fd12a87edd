' Pulls returns, orders and purchase orders for a date range from the API client at
' AppMethodHelper.MeadowAPI and rolls them into per-day summaries held in the public list
' properties at the end of the class. ReturnsData and SalesData both fill SalesSummaryList,
' grouped by date, product type and medical flag, and PaymentSummaryList, with one row per date
' that carries merged taxes and payments; PurchaseOrderData fills POList with one PO per purchase
' order. ReturnsData clears both summary lists but SalesData adds onto them, so running
' ReturnsData first and then SalesData puts sales and returns into the same rows, while the
' reverse order drops the sales totals. Each lookup against the entity's ProductXref, TaxItemXref
' and PaymentItemXref that finds no mapping is recorded once in ValidationErrors and in both log
' files, and processing goes on. API amounts are treated as cents and divided by 100, and each
' processing method clears Main.lblStatus when it ends, whether it succeeds or fails.
Imports APIHelper, AppClassHelper, System.Math

Public Class MeadowData
    Public Const EXCELMAPID As String = "56"

    Public Sub Close()



    End Sub
    ''' <summary>
    ''' Sets the bar to run from 1 to maxValue and shows it. IncrementProgressBar divides by Maximum
    ''' minus this Minimum of 1, so maxValue must be greater than 1 for its percent to be computed.
    ''' </summary>
    Private Sub SetupProgressBar(progressBar As ProgressBar, maxValue As Integer)
        progressBar.Minimum = 1
        progressBar.Maximum = maxValue
        progressBar.Value = 1
        Dim percent As Integer = 0
        progressBar.Visible = True

    End Sub
    ''' <summary>
    ''' Steps the bar by one and paints a "value of maximum (percent%)" caption centred on it. The
    ''' text is drawn through CreateGraphics, so it is not part of the control's own painting and
    ''' the next repaint of the bar can erase it.
    ''' </summary>
    Private Sub IncrementProgressBar(progressBar As ProgressBar)
        progressBar.Increment(1)
        ' Percent measures the distance from Minimum, not from zero. For example, with Minimum 1,
        ' Maximum 11 and Value 6 after the step, (6 − 1) / (11 − 1) × 100 gives 50.
        Dim percent As Integer = CInt((CDbl(progressBar.Value - progressBar.Minimum) / CDbl(progressBar.Maximum - progressBar.Minimum)) * 100)
        Dim strStatus As String = progressBar.Value.ToString & " of " & progressBar.Maximum.ToString & " (" & percent.ToString & "%)"
        Using gr As Graphics = progressBar.CreateGraphics()
            ' The caption's measured width and height are halved and subtracted from the bar's
            ' centre, which puts the middle of the text at the middle of the bar.
            gr.DrawString(strStatus, SystemFonts.DefaultFont, Brushes.Black, New PointF(CSng(progressBar.Width / 2 - (gr.MeasureString(strStatus, SystemFonts.DefaultFont).Width / 2.0F)), CSng(progressBar.Height / 2 - (gr.MeasureString(strStatus, SystemFonts.DefaultFont).Height / 2.0F))))
        End Using
    End Sub

    ''' <summary>
    ''' Loads the full product list into MeadowProducts. Any failure is rethrown as a new Exception
    ''' whose text carries the original message and stack trace, but the original exception is not
    ''' attached as InnerException.
    ''' </summary>
    Public Sub GetMeadowProducts()
        Try
            MeadowProducts = AppMethodHelper.MeadowAPI.GetProducts
        Catch ex As Exception
            Throw New Exception("Exception error while processing Sales Returns." & vbLf & vbLf & "Message: " & ex.Message & vbLf & vbLf & "Stack Trace: " & ex.StackTrace)
        Finally
            ' Runs in Finally, so the status label is cleared after both success and failure.
            ' Refresh repaints it at once instead of waiting for the message loop.
            Main.lblStatus.Text = ""
            Main.lblStatus.Refresh()
        End Try

    End Sub

    ''' <summary>
    ''' Turns each refunded return in the range into sales rows, one per returned line, and into a
    ''' payment row per date. Each return's order is fetched so that the price, quantity, category,
    ''' discounts and cost of every returned line can be taken from the matching order line.
    ''' </summary>
    Public Sub ReturnsData(entity As MeadowEntity, nextProcessDate As Date, lastProcessDate As Date)
        ' Both summary lists are replaced here, so rows left from an earlier run are dropped.
        ' SalesData does not reset them, which is why it has to run after this method for its rows
        ' to be kept.
        SalesSummaryList = New List(Of SalesDetail)
        PaymentSummaryList = New List(Of PaymentSummary)
        ' Chooses where a returned amount goes: as a positive TxnReturns value when set, or as a
        ' negative TxnSales value when not.
        Dim showReturn As Boolean = entity.ShowReturn

        Try
            Dim SalesSummary As SalesDetail
            Dim PaymentSummary As PaymentSummary
            ' The log text names nextProcessDate first, while the fetch below passes
            ' lastProcessDate first. The single-date message is used only when the two dates are
            ' equal.
            If lastProcessDate <> nextProcessDate Then
                CommonMethod.LogEntry(AppMethodHelper.logFile, "Processing dates from " & nextProcessDate.ToShortDateString & " to " & lastProcessDate.ToShortDateString, False)
            Else
                CommonMethod.LogEntry(AppMethodHelper.logFile, "Processing date " & nextProcessDate.ToShortDateString, False)
            End If
            Dim completedOrderIdList As New List(Of Integer)

            Dim returnsSummaries As List(Of MeadowAPIHelper.MeadowAPI.Returns.Return)
            ' If the fetch fails, the error is shown in a message box and the list is replaced by
            ' an empty one. The method then finishes with empty summary lists instead of throwing.
            Try
                returnsSummaries = AppMethodHelper.MeadowAPI.GetReturns(lastProcessDate, nextProcessDate, AppMethodHelper.adjustLocalTime)
            Catch ex As Exception
                Dim errorMessage As String = ""
                ' When there is an inner exception, its message is added to the text because the
                ' outer message alone may not say what failed.
                If ex.InnerException IsNot Nothing Then
                    errorMessage = ex.Message & vbLf & vbLf & ex.InnerException.Message & vbLf & vbLf & ex.StackTrace
                Else
                    errorMessage = "Exception Error: " & ex.Message & vbLf & vbLf & ex.StackTrace
                End If
                MessageBox.Show(errorMessage, "Exception Error", MessageBoxButtons.OK)
                returnsSummaries = New List(Of MeadowAPIHelper.MeadowAPI.Returns.Return)
            End Try
            For Each returnsSummary In returnsSummaries
                ' Returns with both the initial and the total refund at 0 produce no rows at all.
                If returnsSummary.refundInitial = 0 And returnsSummary.refundTotal = 0 Then
                    Continue For
                End If
                Dim meadowOrder As MeadowAPIHelper.MeadowAPI.Orders.Order
                ' If fetching the order fails, the error is shown to the user and a new Order
                ' object takes its place so the loop can go on to the checks below.
                Try
                    meadowOrder = AppMethodHelper.MeadowAPI.GetOrderById(returnsSummary.orderId)
                Catch ex As Exception
                    Dim errorMessage As String = ""
                    If ex.InnerException IsNot Nothing Then
                        errorMessage = ex.Message & vbLf & vbLf & ex.InnerException.Message & vbLf & vbLf & ex.StackTrace
                    Else
                        errorMessage = "Exception Error: " & ex.Message & vbLf & vbLf & ex.StackTrace
                    End If
                    MessageBox.Show(errorMessage, "Exception Error", MessageBoxButtons.OK)
                    meadowOrder = New MeadowAPIHelper.MeadowAPI.Orders.Order
                End Try
                Dim orderDiscountTotal As Integer = 0
                ' Returns whose order has no fulfilledAt value are skipped entirely, so they
                ' produce neither sales rows nor payment rows.
                If meadowOrder.fulfilledAt Is Nothing Then
                    Continue For
                End If
                ' Adds up the amountUsed of every order-level discount, in cents. The prorating
                ' formula below uses this total once for each returned line.
                For Each discount In meadowOrder.discounts
                    orderDiscountTotal += discount.amountUsed
                Next

                For Each returnLineitem In returnsSummary.lineItems
                    Dim usedLineDiscount As Integer = 0

                    ' Pairs the returned line with its order line by id. The order line supplies
                    ' the unit price, quantity, category, discounts and cost used in the steps
                    ' that follow.
                    Dim meadowOrderLineItem As MeadowAPIHelper.MeadowAPI.Orders.Lineitem = meadowOrder.lineItems.Find(Function(x) x.id = returnLineitem.orderLineItemId)

                    SalesSummary = New SalesDetail
                    ' OrderId stores the return's id, not the id of the order the return belongs
                    ' to.
                    SalesSummary.OrderId = returnsSummary.id

                    ' The return's creation time is converted to local time, shifted by
                    ' adjustLocalTime hours, and then cut to the date. For example, with
                    ' adjustLocalTime set to 2, a return created at 23:00 local time is dated the
                    ' following day.
                    SalesSummary.TxnDate = returnsSummary.createdAt.ToLocalTime.AddHours(AppMethodHelper.adjustLocalTime).Date
                    ' BreakoutAdultMedical is a nullable flag. When it is Nothing or False every
                    ' row is non-medical, so adult and medical returns for the same date and
                    ' product type merge into one row.
                    If entity.BreakoutAdultMedical IsNot Nothing AndAlso entity.BreakoutAdultMedical Then
                        SalesSummary.Medical = meadowOrder.isMedical
                    Else
                        SalesSummary.Medical = False
                    End If

                    ' A line with no category name is still processed, grouped under an empty
                    ' ProductType, and reported once as an invalid product.
                    If meadowOrderLineItem.primaryCategory Is Nothing OrElse String.IsNullOrEmpty(meadowOrderLineItem.primaryCategory.name) Then
                        SalesSummary.ProductType = ""
                        Dim errorItemMessage As String = "Order Returns Product is invalid. Returns ID: " & returnsSummary.id.ToString & " on " & returnsSummary.createdAt.ToLocalTime.AddHours(AppMethodHelper.adjustLocalTime).ToShortDateString & ", Order ID: " & meadowOrder.id.ToString & " on " & meadowOrder.createdAt.ToLocalTime.AddHours(AppMethodHelper.adjustLocalTime).ToShortDateString
                        ' A message that is already in ValidationErrors is not added or logged
                        ' again, so a problem that repeats across lines or days is reported only
                        ' once.
                        Dim listItemError = From itm In ValidationErrors Where itm = errorItemMessage

                        If listItemError.Count = 0 Then
                            ValidationErrors.Add(errorItemMessage)
                            CommonMethod.LogEntry(AppMethodHelper.logFile, errorItemMessage, False)
                            CommonMethod.LogEntry(AppMethodHelper.logErrorFile, errorItemMessage, True)

                        End If
                    Else
                        SalesSummary.ProductType = meadowOrderLineItem.primaryCategory.name.Trim
                    End If
                    ' Mapping names are compared trimmed and case-insensitively. The matched entry
                    ' is only tested for presence here; nothing else is read from it.
                    Dim productXrefItem As ProductXref = entity.ProductXref.Find(Function(x) x.MeadowValue.Trim.ToUpper = SalesSummary.ProductType.Trim.ToUpper)

                    If productXrefItem Is Nothing Then
                        Dim errorItemMessage = "Meadow Product Type """ & SalesSummary.ProductType & """ is not mapped. Update Products mapping in Settings and reprocess."
                        Dim listItemError = From itm In ValidationErrors Where itm = errorItemMessage
                        If listItemError.Count = 0 Then
                            ValidationErrors.Add(errorItemMessage)
                            CommonMethod.LogEntry(AppMethodHelper.logFile, errorItemMessage, False)
                            CommonMethod.LogEntry(AppMethodHelper.logErrorFile, errorItemMessage, True)

                        End If
                    End If

                    SalesSummary.TxnLineDiscount = 0

                    For Each discount In meadowOrderLineItem.discounts
                        usedLineDiscount += discount.amountUsed
                    Next

                    ' Order discount is prorated twice: by the returned share of the line quantity
                    ' and by the line's unit price share of the order total. The line's own
                    ' discount is added in full, not scaled by quantity. All inputs are cents.
                    ' Example: return 1 of 2, unitPrice 1000, totalPrice 4000, order discount 400,
                    ' line discount 50 gives (0.5 × 100 + 50) / 100 = 1.00. An order with a total
                    ' price of 0 has no order discount share, as in SalesData.
                    SalesSummary.TxnLineDiscount = (((returnLineitem.quantity / meadowOrderLineItem.quantity) * If(meadowOrder.totalPrice = 0, 0, meadowOrderLineItem.unitPrice / meadowOrder.totalPrice * orderDiscountTotal) + usedLineDiscount) / 100)
                    ' The split follows the order's isMedical flag, not the row's Medical value,
                    ' so it is still made when the breakout setting forces Medical to False.
                    If meadowOrder.isMedical Then
                        SalesSummary.TxnLineDiscountAdult = 0
                        SalesSummary.TxnLineDiscountMedical = SalesSummary.TxnLineDiscount
                    Else
                        SalesSummary.TxnLineDiscountAdult = SalesSummary.TxnLineDiscount
                        SalesSummary.TxnLineDiscountMedical = 0
                    End If
                    ' Store-credit refunds with no payment type name leave TxnSales and TxnReturns
                    ' at their default of 0. Their line is still costed and merged into a sales
                    ' row, but the matching test further down skips their payment row.
                    If Not (returnsSummary.refundType.Trim.ToUpper = "STORE-CREDIT" And String.IsNullOrEmpty(returnsSummary.paymentTypeName)) Then

                        If showReturn Then
                            ' The value of the returned units is reduced by their discount. For
                            ' example, returning 2 units at a unitPrice of 1500 with a discount of
                            ' 1.00 gives 2 × 15.00 − 1.00 = 29.00, which becomes −29.00 in
                            ' TxnSales when showReturn is off.
                            SalesSummary.TxnReturns = (returnLineitem.quantity * (meadowOrderLineItem.unitPrice / 100)) - SalesSummary.TxnLineDiscount
                            SalesSummary.TxnSales = 0
                        Else
                            SalesSummary.TxnReturns = 0
                            SalesSummary.TxnSales = (-returnLineitem.quantity * (meadowOrderLineItem.unitPrice / 100)) + SalesSummary.TxnLineDiscount
                        End If
                    End If
                    ' The discount has already been netted into TxnSales or TxnReturns, so it is
                    ' cleared here and return rows carry no separate discount.
                    SalesSummary.TxnLineDiscount = 0
                    SalesSummary.TxnLineDiscountAdult = 0
                    SalesSummary.TxnLineDiscountMedical = 0

                    Dim itemCost As Decimal = 0
                    If Not String.IsNullOrEmpty(meadowOrderLineItem.packageLineCost) Then
                        Decimal.TryParse(meadowOrderLineItem.packageLineCost, itemCost)
                        ' packageLineCost is the whole line's cost, so the returned share of the
                        ' line quantity is taken. The moving-average costs are per unit and are
                        ' multiplied by quantity. A failed parse leaves itemCost at 0, and with
                        ' none of the three set, COGS stays 0.
                        SalesSummary.TxnLineCOGS = -itemCost * returnLineitem.quantity / meadowOrderLineItem.quantity
                    ElseIf Not String.IsNullOrEmpty(meadowOrderLineItem.productMovingAverageCostPerUnit) Then
                        Decimal.TryParse(meadowOrderLineItem.productMovingAverageCostPerUnit, itemCost)
                        SalesSummary.TxnLineCOGS = -returnLineitem.quantity * itemCost
                    ElseIf Not String.IsNullOrEmpty(meadowOrderLineItem.optionMovingAverageCostPerUnit) Then
                        Decimal.TryParse(meadowOrderLineItem.optionMovingAverageCostPerUnit, itemCost)
                        SalesSummary.TxnLineCOGS = -returnLineitem.quantity * itemCost
                    End If

                    ' The grouping key is the date, ProductType (an exact, case-sensitive match)
                    ' and the Medical flag, the same key SalesData uses. A new row is added only
                    ' when no row has the key, so each key stays unique.
                    Dim listItem = From itm In SalesSummaryList Where itm.TxnDate.Value = SalesSummary.TxnDate.Value And itm.ProductType = SalesSummary.ProductType And itm.Medical = SalesSummary.Medical
                    If listItem.Count = 1 Then
                        Dim selectedItem As SalesDetail = listItem.Single
                        selectedItem.TxnSales += SalesSummary.TxnSales
                        selectedItem.TxnReturns += SalesSummary.TxnReturns
                        selectedItem.TxnLineCOGS += SalesSummary.TxnLineCOGS
                        ' The discount fields are assigned rather than added, but both sides are 0
                        ' at this point, because each return row has its discounts cleared above.
                        listItem.Single.TxnLineDiscount = SalesSummary.TxnLineDiscount
                        listItem.Single.TxnLineDiscountAdult = SalesSummary.TxnLineDiscountAdult
                        listItem.Single.TxnLineDiscountMedical = SalesSummary.TxnLineDiscountMedical

                    Else
                        SalesSummaryList.Add(SalesSummary)
                    End If

                    If Not (returnsSummary.refundType.Trim.ToUpper = "STORE-CREDIT" And String.IsNullOrEmpty(returnsSummary.paymentTypeName)) Then
                        Dim selectedItem As PaymentXref

                        PaymentSummary = New PaymentSummary
                        ' The payment row takes the same adjusted local date as the sales row for
                        ' this line.
                        PaymentSummary.TxnDate = returnsSummary.createdAt.ToLocalTime.AddHours(AppMethodHelper.adjustLocalTime).Date
                        PaymentSummary.Medical = meadowOrder.isMedical
                        ' The refund, credits, adjustments, loyalty and taxes are the return's,
                        ' not a line's, so they count with its first line only.
                        Dim firstLine As Boolean = returnLineitem Is returnsSummary.lineItems(0)
                        If firstLine Then
                            PaymentSummary.Subtotal = returnsSummary.refundInitial / 100
                            PaymentSummary.AmtPaid = returnsSummary.refundTotal / 100
                            PaymentSummary.Credits = returnsSummary.creditsTotal / 100
                            PaymentSummary.Adjustments = returnsSummary.adjustmentAmount / 100
                            PaymentSummary.Loyalty = returnsSummary.loyaltyTotal / 100
                        End If
                        ' OrderCOGS takes this line's COGS, which is negative for returns. Once
                        ' merged, a day's OrderCOGS therefore nets returned cost against the sales
                        ' cost that SalesData adds.
                        PaymentSummary.OrderCOGS = SalesSummary.TxnLineCOGS

                        PaymentSummary.TaxList = New List(Of MeadowXref)
                        For Each taxItem In returnsSummary.taxes
                            ' On lines after the first, the loop exits at once and TaxList stays
                            ' empty, which keeps a return's taxes from being counted once per
                            ' line.
                            If Not firstLine Then Exit For
                            Dim meadowXrefItem = New MeadowXref
                            ' The tax key joins description, rate, type and included with hyphens.
                            ' For example, "City", 2, "sales" and False give "City-2-sales-False",
                            ' and it is matched against the mappings case-insensitively.
                            Dim taxItemValue As String = taxItem.description & "-" & taxItem.rate & "-" & taxItem.type & "-" & taxItem.included.ToString
                            Dim foundMeadowXrefItem = entity.TaxItemXref.Find(Function(x) x.MeadowValue.ToUpper = taxItemValue.ToUpper)


                            ' An unmapped tax is reported but still added to TaxList, only without
                            ' a mapping value or list id, so its amount is still counted.
                            If foundMeadowXrefItem Is Nothing Then
                                Dim errorItemMessage = "Meadow Tax Item """ & taxItemValue & """ is not mapped. Update Taxes mapping in Settings and reprocess."
                                Dim listItemError = From itm In ValidationErrors Where itm = errorItemMessage
                                If listItemError.Count = 0 Then
                                    ValidationErrors.Add(errorItemMessage)
                                    CommonMethod.LogEntry(AppMethodHelper.logFile, errorItemMessage, False)
                                    CommonMethod.LogEntry(AppMethodHelper.logErrorFile, errorItemMessage, True)

                                End If
                            Else
                                meadowXrefItem.MeadowValue = foundMeadowXrefItem.MeadowValue
                                meadowXrefItem.QBListID = foundMeadowXrefItem.QBListID
                            End If
                            meadowXrefItem.Amount = taxItem.amount / 100

                            PaymentSummary.TaxList.Add(meadowXrefItem)

                        Next

                        selectedItem = New PaymentXref
                        ' The payment amount is AmtPaid, which is the return's refund total on the
                        ' first line and 0 on every other line, so each refund enters a payment
                        ' list only once.
                        selectedItem.Amount = PaymentSummary.AmtPaid
                        ' A missing payment type name is turned into the empty string so that the
                        ' ToUpper comparison below can run. The empty name is then looked up like
                        ' any other name.
                        If String.IsNullOrEmpty(returnsSummary.paymentTypeName) Then
                            selectedItem.MeadowValue = ""
                        Else
                            selectedItem.MeadowValue = returnsSummary.paymentTypeName
                        End If

                        ' Exactly one mapping must match. If none or several do, the payment type
                        ' is reported as unmapped, but it is still added to the day's PaymentList
                        ' further down without list ids.
                        Dim tmpPaymentItem = From itm In entity.PaymentItemXref Where itm.MeadowValue.ToUpper = selectedItem.MeadowValue.ToUpper
                        If tmpPaymentItem.Count = 1 Then
                            selectedItem.QBCMPaymentItemListID = tmpPaymentItem.Single.QBCMPaymentItemListID
                            selectedItem.QBCMPaymentOffsetListID = tmpPaymentItem.Single.QBCMPaymentOffsetListID
                            selectedItem.QBDepositAccountListID = tmpPaymentItem.Single.QBDepositAccountListID
                            selectedItem.QBPaymentMethodListID = tmpPaymentItem.Single.QBPaymentMethodListID
                        Else
                            Dim errorItemMessage = "Meadow Payment Type """ & selectedItem.MeadowValue & """ is not mapped. Update Payments mapping in Settings and reprocess."
                            Dim listItemError = From itm In ValidationErrors Where itm = errorItemMessage
                            If listItemError.Count = 0 Then
                                ValidationErrors.Add(errorItemMessage)
                                CommonMethod.LogEntry(AppMethodHelper.logFile, errorItemMessage, False)
                                CommonMethod.LogEntry(AppMethodHelper.logErrorFile, errorItemMessage, True)

                            End If
                        End If


                        ' Day rows are found by date alone, ignoring Medical, so each date has a
                        ' single PaymentSummary whose Medical value comes from the first row added
                        ' for that date.
                        Dim listItem1 = From itm In PaymentSummaryList Where itm.TxnDate.Value.Date = PaymentSummary.TxnDate.Value.Date
                        If listItem1.Count = 1 Then
                            Dim selectedItemPaymentSummary As PaymentSummary = listItem1.Single
                            selectedItemPaymentSummary.Subtotal += PaymentSummary.Subtotal
                            selectedItemPaymentSummary.Credits += PaymentSummary.Credits
                            selectedItemPaymentSummary.Adjustments += PaymentSummary.Adjustments
                            ' The OrderDiscounts fields are never set in this method, so these
                            ' sums add 0.
                            selectedItemPaymentSummary.OrderDiscounts += PaymentSummary.OrderDiscounts
                            selectedItemPaymentSummary.OrderDiscountsAdult += PaymentSummary.OrderDiscountsAdult
                            selectedItemPaymentSummary.OrderDiscountsMedical += PaymentSummary.OrderDiscountsMedical
                            selectedItemPaymentSummary.Loyalty += PaymentSummary.Loyalty
                            selectedItemPaymentSummary.AmtPaid += PaymentSummary.AmtPaid
                            selectedItemPaymentSummary.OrderCOGS += PaymentSummary.OrderCOGS

                            For Each taxListItem In PaymentSummary.TaxList
                                ' Taxes merge by case-insensitive mapping value. A tax with no
                                ' match is added as the same object, so later sums for that name
                                ' go into that object.
                                Dim selectedPaymentSummaryXrefItem = From itm In listItem1.Single.TaxList Where itm.MeadowValue.ToUpper = taxListItem.MeadowValue.ToUpper
                                If selectedPaymentSummaryXrefItem.Count = 1 Then
                                    selectedPaymentSummaryXrefItem.Single.Amount += taxListItem.Amount
                                Else
                                    listItem1.Single.TaxList.Add(taxListItem)
                                End If
                            Next


                        Else
                            PaymentSummaryList.Add(PaymentSummary)
                        End If

                        ' After the add or merge above, this lookup finds exactly one row for as
                        ' long as the list keeps one row per date. The error branch records the
                        ' match count when it does not.
                        Dim listItem2 = From itm In PaymentSummaryList Where itm.TxnDate.Value.Date = PaymentSummary.TxnDate.Value.Date
                        If listItem2.Count = 1 Then
                            Dim selectedPaymentSummaryItem = listItem2.Single
                            ' Payment entries merge on a case-sensitive match of MeadowValue,
                            ' unlike the case-insensitive mapping lookup, so names that differ
                            ' only in letter case stay as separate entries.
                            Dim selectedPaymentSummaryXrefItem = From itm In selectedPaymentSummaryItem.PaymentList Where itm.MeadowValue = selectedItem.MeadowValue
                            If selectedPaymentSummaryXrefItem.Count = 1 Then
                                selectedPaymentSummaryXrefItem.Single.Amount += selectedItem.Amount
                            Else
                                selectedPaymentSummaryItem.PaymentList.Add(selectedItem)
                            End If
                        Else
                            Dim errorItemMessage = "Issue encountered looking up summary returns payment for " & PaymentSummary.TxnDate.Value.ToShortDateString & vbLf & vbLf & "Lookup found " & listItem2.Count.ToString & " matches."

                            Dim listItemError = From itm In ValidationErrors Where itm = errorItemMessage
                            If listItemError.Count = 0 Then
                                ValidationErrors.Add(errorItemMessage)
                                CommonMethod.LogEntry(AppMethodHelper.logFile, errorItemMessage, False)
                                CommonMethod.LogEntry(AppMethodHelper.logErrorFile, errorItemMessage, True)

                            End If

                        End If
                    End If
                Next

            Next
        Catch ex As Exception
            ' Any failure during processing is rethrown with the original message and stack trace
            ' included as text. The original exception is not attached as InnerException.
            Throw New Exception("Exception error while processing Sales Returns." & vbLf & vbLf & "Message: " & ex.Message & vbLf & vbLf & "Stack Trace: " & ex.StackTrace)
        Finally
            Main.lblStatus.Text = ""
            Main.lblStatus.Refresh()
        End Try

    End Sub

    ''' <summary>
    ''' Turns each order in the range into one sales row per line and one payment row per order,
    ''' then merges both into the per-date lists. The lists are not cleared here, so the rows add
    ''' onto whatever ReturnsData left. fulfilledAt.Value is read for every order, so each order
    ''' must have it set.
    ''' </summary>
    Public Sub SalesData(entity As MeadowEntity, nextProcessDate As Date, lastProcessDate As Date)
        Try
            Dim SalesSummary As SalesDetail
            Dim PaymentSummary As PaymentSummary
            If lastProcessDate <> nextProcessDate Then
                CommonMethod.LogEntry(AppMethodHelper.logFile, "Processing dates from " & nextProcessDate.ToShortDateString & " to " & lastProcessDate.ToShortDateString, False)
            Else
                CommonMethod.LogEntry(AppMethodHelper.logFile, "Processing date " & nextProcessDate.ToShortDateString, False)
            End If
            Dim completedOrderIdList As New List(Of Integer)
            Dim ordersSummaries As List(Of MeadowAPIHelper.MeadowAPI.Orders.Order)
            Try
                ' As in ReturnsData, a failed fetch is shown in a message box and processing goes
                ' on with an empty list.
                ordersSummaries = AppMethodHelper.MeadowAPI.GetOrders(lastProcessDate, nextProcessDate, 0, AppMethodHelper.adjustLocalTime)
            Catch ex As Exception
                Dim errorMessage As String = ""
                If ex.InnerException IsNot Nothing Then
                    errorMessage = ex.Message & vbLf & vbLf & ex.InnerException.Message & vbLf & vbLf & ex.StackTrace
                Else
                    errorMessage = "Exception Error: " & ex.Message & vbLf & vbLf & ex.StackTrace
                End If
                MessageBox.Show(errorMessage, "Exception Error", MessageBoxButtons.OK)
                ordersSummaries = New List(Of MeadowAPIHelper.MeadowAPI.Orders.Order)
            End Try
            For Each ordersSummary In ordersSummaries
                ' An order without payments is given a placeholder payment named "Missing Payment"
                ' for its customerGrandTotal, with no fees. This changes the fetched order's own
                ' payments list, and unless that name is mapped in PaymentItemXref it raises an
                ' unmapped payment error.
                If ordersSummary.payments.Count = 0 Then
                    Dim meadowPayment = New MeadowAPIHelper.MeadowAPI.Orders.Payment With {.name = "Missing Payment", .amount = ordersSummary.customerGrandTotal, .finalAmount = ordersSummary.customerGrandTotal, .fee = 0, .feePercent = 0, .feeAmount = 0}
                    ordersSummary.payments.Add(meadowPayment)
                End If
                ' Order-level adjustments, credits, discounts and loyalty redemptions are each
                ' summed in cents before the lines are processed. The discount total is prorated
                ' across the lines, and the other three go into the payment row.
                Dim orderAdjustmentTotal As Integer = 0
                Dim orderCreditTotal As Integer = 0
                Dim orderDiscountTotal As Integer = 0
                Dim orderLoyaltyRemptionTotal As Integer = 0
                For Each adjustment In ordersSummary.adjustments
                    orderAdjustmentTotal += adjustment.amount
                Next
                For Each credit In ordersSummary.credits
                    orderCreditTotal += credit.amountUsed
                Next
                For Each discount In ordersSummary.discounts
                    orderDiscountTotal += discount.amountUsed
                Next
                For Each loyaltyRedemption In ordersSummary.loyaltyRedemptions
                    orderLoyaltyRemptionTotal += loyaltyRedemption.amountUsed
                Next
                For Each lineItem In ordersSummary.lineItems
                    Dim lineitemDiscountTotal As Integer = 0
                    SalesSummary = New SalesDetail
                    SalesSummary.OrderId = ordersSummary.id
                    ' Sales are dated by fulfilledAt, while ReturnsData dates by the return's
                    ' createdAt, both with the same local-time shift.
                    SalesSummary.TxnDate = ordersSummary.fulfilledAt.Value.ToLocalTime.AddHours(AppMethodHelper.adjustLocalTime).Date
                    If entity.BreakoutAdultMedical IsNot Nothing AndAlso entity.BreakoutAdultMedical Then
                        SalesSummary.Medical = ordersSummary.isMedical
                    Else
                        SalesSummary.Medical = False
                    End If

                    If lineItem.primaryCategory Is Nothing OrElse String.IsNullOrEmpty(lineItem.primaryCategory.name) Then
                        SalesSummary.ProductType = ""
                        Dim errorItemMessage = "Order Product is invalid. Order ID: " & ordersSummary.id.ToString & " on " & ordersSummary.createdAt.ToLocalTime.AddHours(AppMethodHelper.adjustLocalTime).ToShortDateString
                        Dim listItemError = From itm In ValidationErrors Where itm = errorItemMessage

                        If listItemError.Count = 0 Then
                            ValidationErrors.Add(errorItemMessage)
                            CommonMethod.LogEntry(AppMethodHelper.logFile, errorItemMessage, False)
                            CommonMethod.LogEntry(AppMethodHelper.logErrorFile, errorItemMessage, True)

                        End If
                    Else
                        SalesSummary.ProductType = lineItem.primaryCategory.name.Trim
                    End If
                    Dim productXrefItem As ProductXref = entity.ProductXref.Find(Function(x) x.MeadowValue.Trim.ToUpper = SalesSummary.ProductType.Trim.ToUpper)

                    If productXrefItem Is Nothing Then
                        Dim errorItemMessage = "Meadow Product Type """ & SalesSummary.ProductType & """ is not mapped. Update Products mapping in Settings and reprocess."
                        Dim listItemError = From itm In ValidationErrors Where itm = errorItemMessage
                        If listItemError.Count = 0 Then
                            ValidationErrors.Add(errorItemMessage)
                            CommonMethod.LogEntry(AppMethodHelper.logFile, errorItemMessage, False)
                            CommonMethod.LogEntry(AppMethodHelper.logErrorFile, errorItemMessage, True)

                        End If
                    End If

                    SalesSummary.TxnReturns = 0
                    ' TxnSales is the gross amount before discount. For example, 3 units at a
                    ' unitPrice of 1250 give 37.50, and the discount is kept apart in
                    ' TxnLineDiscount instead of being netted as it is for returns.
                    SalesSummary.TxnSales = lineItem.quantity * (lineItem.unitPrice / 100)
                    For Each discount In lineItem.discounts
                        lineitemDiscountTotal += discount.amountUsed
                    Next

                    'Meadow changed order-level discounts after go-live from summation of all line item discounts to not share
                    'Change made was to eliminate the sharing of discounts with related items. In triggered tests the order level discounts did not come
                    'through in the orderid of the non-discount items. The order where the discount occurred is also the orderid where the deal item comes through.
                    'Expected change to logic is to evenly distribute the single discount amount across all of the involved items.
                    If ordersSummary.totalPrice = 0 Or orderDiscountTotal = 0 Then
                        SalesSummary.TxnLineDiscount = lineitemDiscountTotal / 100
                    Else
                        SalesSummary.TxnLineDiscount = ((lineItem.finalPrice / ordersSummary.totalPrice * orderDiscountTotal) + lineitemDiscountTotal) / 100
                    End If
                    ' Only one of the adult and medical fields is set; the other keeps its default
                    ' of 0. The choice follows the order's isMedical flag, whatever the breakout
                    ' setting.
                    If ordersSummary.isMedical Then
                        SalesSummary.TxnLineDiscountMedical = SalesSummary.TxnLineDiscount
                    Else
                        SalesSummary.TxnLineDiscountAdult = SalesSummary.TxnLineDiscount
                    End If
                    Dim itemCost As Decimal = 0
                    ' packageLineCost is taken as the cost of the whole line, while the
                    ' moving-average costs are per unit. For example, 4 units at a per-unit cost
                    ' of "2.50" give 10.00. Sales COGS is positive, against the negative COGS of
                    ' returns.
                    If Not String.IsNullOrEmpty(lineItem.packageLineCost) Then
                        Decimal.TryParse(lineItem.packageLineCost, itemCost)
                        SalesSummary.TxnLineCOGS = itemCost
                    ElseIf Not String.IsNullOrEmpty(lineItem.productMovingAverageCostPerUnit) Then
                        Decimal.TryParse(lineItem.productMovingAverageCostPerUnit, itemCost)
                        SalesSummary.TxnLineCOGS = lineItem.quantity * itemCost
                    ElseIf Not String.IsNullOrEmpty(lineItem.optionMovingAverageCostPerUnit) Then
                        Decimal.TryParse(lineItem.optionMovingAverageCostPerUnit, itemCost)
                        SalesSummary.TxnLineCOGS = lineItem.quantity * itemCost
                    End If

                    ' This uses the same key as ReturnsData, so sales and returns for the same
                    ' date, product type and flag share a row. Here the discount fields are added
                    ' rather than assigned.
                    Dim listItem = From itm In SalesSummaryList Where itm.TxnDate.Value = SalesSummary.TxnDate.Value And itm.ProductType = SalesSummary.ProductType And itm.Medical = SalesSummary.Medical
                    If listItem.Count = 1 Then
                        Dim selectedItem As SalesDetail = listItem.Single
                        selectedItem.TxnSales += SalesSummary.TxnSales
                        selectedItem.TxnReturns += SalesSummary.TxnReturns
                        selectedItem.TxnLineCOGS += SalesSummary.TxnLineCOGS
                        listItem.Single.TxnLineDiscount += SalesSummary.TxnLineDiscount
                        listItem.Single.TxnLineDiscountAdult += SalesSummary.TxnLineDiscountAdult
                        listItem.Single.TxnLineDiscountMedical += SalesSummary.TxnLineDiscountMedical
                    Else
                        SalesSummaryList.Add(SalesSummary)
                    End If

                Next

                ' A payment row is built for each order and then merged into the single row for
                ' its date.
                PaymentSummary = New PaymentSummary
                PaymentSummary.TxnDate = ordersSummary.fulfilledAt.Value.ToLocalTime.AddHours(AppMethodHelper.adjustLocalTime).Date

                PaymentSummary.Medical = ordersSummary.isMedical
                ' Subtotal comes from totalPrice and AmtPaid from netPrice, both divided from
                ' cents. The OrderDiscounts fields are left at their defaults.
                PaymentSummary.Subtotal = ordersSummary.totalPrice / 100
                PaymentSummary.AmtPaid = ordersSummary.netPrice / 100
                PaymentSummary.Adjustments = orderAdjustmentTotal / 100
                PaymentSummary.Credits = orderCreditTotal / 100
                PaymentSummary.Loyalty = orderLoyaltyRemptionTotal / 100
                ' PayTypeFees adds up the fees of every payment on the order, including the
                ' placeholder payment, whose fee is 0.
                For Each orderPayment In ordersSummary.payments
                    PaymentSummary.PayTypeFees += orderPayment.feeAmount / 100
                Next
                PaymentSummary.TaxList = New List(Of MeadowXref)
                ' Every tax on the order is added. Unmapped taxes are reported but still kept
                ' without a mapping value, as in ReturnsData.
                For Each taxItem In ordersSummary.taxes

                    Dim meadowXrefItem = New MeadowXref
                    Dim taxItemValue As String = taxItem.description & "-" & taxItem.rate & "-" & taxItem.type & "-" & taxItem.included.ToString
                    Dim foundMeadowXrefItem = entity.TaxItemXref.Find(Function(x) x.MeadowValue.ToUpper = taxItemValue.ToUpper)

                    If foundMeadowXrefItem Is Nothing Then
                        Dim errorItemMessage = "Meadow Tax Item """ & taxItemValue & """ is not mapped. Update Taxes mapping in Settings and reprocess."
                        Dim listItemError = From itm In ValidationErrors Where itm = errorItemMessage
                        If listItemError.Count = 0 Then
                            ValidationErrors.Add(errorItemMessage)
                            CommonMethod.LogEntry(AppMethodHelper.logFile, errorItemMessage, False)
                            CommonMethod.LogEntry(AppMethodHelper.logErrorFile, errorItemMessage, True)

                        End If
                    Else
                        meadowXrefItem.MeadowValue = foundMeadowXrefItem.MeadowValue
                        meadowXrefItem.QBListID = foundMeadowXrefItem.QBListID
                    End If
                    meadowXrefItem.Amount = taxItem.amount / 100

                    PaymentSummary.TaxList.Add(meadowXrefItem)

                Next

                Dim listItem1 = From itm In PaymentSummaryList Where itm.TxnDate.Value.Date = PaymentSummary.TxnDate.Value.Date
                If listItem1.Count = 1 Then
                    Dim selectedItem As PaymentSummary = listItem1.Single
                    selectedItem.Subtotal += PaymentSummary.Subtotal
                    selectedItem.Credits += PaymentSummary.Credits
                    selectedItem.Adjustments += PaymentSummary.Adjustments
                    ' PayTypeFees is set only by this method, so the fees that appear in a day row
                    ' come from sales alone.
                    selectedItem.PayTypeFees += PaymentSummary.PayTypeFees
                    selectedItem.OrderDiscounts += PaymentSummary.OrderDiscounts
                    selectedItem.OrderDiscountsAdult += PaymentSummary.OrderDiscountsAdult
                    selectedItem.OrderDiscountsMedical += PaymentSummary.OrderDiscountsMedical
                    selectedItem.Loyalty += PaymentSummary.Loyalty
                    selectedItem.AmtPaid += PaymentSummary.AmtPaid
                    selectedItem.OrderCOGS += PaymentSummary.OrderCOGS

                    For Each taxListItem In PaymentSummary.TaxList
                        Dim selectedPaymentSummaryXrefItem = From itm In listItem1.Single.TaxList Where itm.MeadowValue.ToUpper = taxListItem.MeadowValue.ToUpper
                        If selectedPaymentSummaryXrefItem.Count = 1 Then
                            selectedPaymentSummaryXrefItem.Single.Amount += taxListItem.Amount
                        Else
                            listItem1.Single.TaxList.Add(taxListItem)
                        End If
                    Next


                Else
                    PaymentSummaryList.Add(PaymentSummary)
                End If
                ' Each payment becomes a PaymentXref that carries its amount and fee. Only mapped
                ' payments reach the day's PaymentList; unmapped ones are reported and dropped,
                ' unlike in ReturnsData, where they are kept.
                For Each orderPayment In ordersSummary.payments
                    Dim selectedItem As PaymentXref
                    selectedItem = New PaymentXref
                    selectedItem.Amount = orderPayment.amount / 100
                    selectedItem.FeeAmount = orderPayment.feeAmount / 100
                    If String.IsNullOrEmpty(orderPayment.name) Then
                        selectedItem.MeadowValue = ""
                    Else
                        selectedItem.MeadowValue = orderPayment.name
                    End If
                    ' Exactly one case-insensitive mapping match is needed for the payment's list
                    ' ids to be copied.
                    Dim tmpPaymentItem = From itm In entity.PaymentItemXref Where itm.MeadowValue.ToUpper = selectedItem.MeadowValue.ToUpper
                    If tmpPaymentItem.Count = 1 Then
                        selectedItem.QBCMPaymentItemListID = tmpPaymentItem.Single.QBCMPaymentItemListID
                        selectedItem.QBCMPaymentOffsetListID = tmpPaymentItem.Single.QBCMPaymentOffsetListID
                        selectedItem.QBDepositAccountListID = tmpPaymentItem.Single.QBDepositAccountListID
                        selectedItem.QBPaymentMethodListID = tmpPaymentItem.Single.QBPaymentMethodListID

                        ' The row for this date was just added or merged above, so one match is
                        ' expected. Matching entries sum both Amount and FeeAmount on a
                        ' case-sensitive name.
                        Dim listItem = From itm In PaymentSummaryList Where itm.TxnDate.Value.Date = PaymentSummary.TxnDate.Value.Date
                        If listItem.Count = 1 Then
                            Dim selectedPaymentSummaryItem = listItem.Single
                            Dim selectedPaymentSummaryXrefItem = From itm In selectedPaymentSummaryItem.PaymentList Where itm.MeadowValue = selectedItem.MeadowValue
                            If selectedPaymentSummaryXrefItem.Count = 1 Then
                                selectedPaymentSummaryXrefItem.Single.Amount += selectedItem.Amount
                                selectedPaymentSummaryXrefItem.Single.FeeAmount += selectedItem.FeeAmount

                            Else
                                selectedPaymentSummaryItem.PaymentList.Add(selectedItem)
                            End If
                        Else
                            Dim errorItemMessage = "Issue encountered looking up summary payments for " & PaymentSummary.TxnDate.Value.ToShortDateString & vbLf & vbLf & "Lookup found " & listItem.Count.ToString & " matches."
                            Dim listItemError = From itm In ValidationErrors Where itm = errorItemMessage
                            If listItemError.Count = 0 Then
                                ValidationErrors.Add(errorItemMessage)
                                CommonMethod.LogEntry(AppMethodHelper.logFile, errorItemMessage, False)
                                CommonMethod.LogEntry(AppMethodHelper.logErrorFile, errorItemMessage, True)

                            End If

                        End If
                    Else
                        Dim errorItemMessage = "Meadow Payment Type """ & selectedItem.MeadowValue & """ is not mapped. Update Payments mapping in Settings and reprocess."
                        Dim listItemError = From itm In ValidationErrors Where itm = errorItemMessage
                        If listItemError.Count = 0 Then
                            ValidationErrors.Add(errorItemMessage)
                            CommonMethod.LogEntry(AppMethodHelper.logFile, errorItemMessage, False)
                            CommonMethod.LogEntry(AppMethodHelper.logErrorFile, errorItemMessage, True)

                        End If
                    End If

                Next


            Next
        Catch ex As Exception
            ' Rethrows with the original message and stack trace included as text, so the caller
            ' receives a single exception type.
            Throw New Exception("Exception error while processing Sales." & vbLf & vbLf & "Message: " & ex.Message & vbLf & vbLf & "Stack Trace: " & ex.StackTrace)
        Finally
            Main.lblStatus.Text = ""
            Main.lblStatus.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Builds POList with one PO for each purchase order in the range, with that purchase order's
    ''' lines merged by product type into the PO's own PODetail list. PODetailList is only cleared
    ''' here; no rows are added to it.
    ''' </summary>
    Public Sub PurchaseOrderData(entity As MeadowEntity, nextProcessDate As Date, lastProcessDate As Date)
        Dim detailItem As PODetail
        PODetailList = New List(Of PODetail)
        detailItem = New PODetail
        POList = New List(Of PO)
        Dim objPO As New PO
        Try
            If lastProcessDate <> nextProcessDate Then
                CommonMethod.LogEntry(AppMethodHelper.logFile, "Processing dates from " & nextProcessDate.ToShortDateString & " to " & lastProcessDate.ToShortDateString, False)
            Else
                CommonMethod.LogEntry(AppMethodHelper.logFile, "Processing date " & nextProcessDate.ToShortDateString, False)
            End If
            Dim completedOrderIdList As New List(Of Integer)
            Dim purchaseOrdersSummaries As List(Of MeadowAPIHelper.MeadowAPI.PurchaseOrders.PurchaseOrder)
            Try
                ' A failed fetch is shown to the user and processing goes on with an empty list,
                ' which leaves POList empty.
                purchaseOrdersSummaries = AppMethodHelper.MeadowAPI.GetPurchaseOrders(lastProcessDate, nextProcessDate, AppMethodHelper.adjustLocalTime)
            Catch ex As Exception
                Dim errorMessage As String = ""
                If ex.InnerException IsNot Nothing Then
                    errorMessage = ex.Message & vbLf & vbLf & ex.InnerException.Message & vbLf & vbLf & ex.StackTrace
                Else
                    errorMessage = "Exception Error: " & ex.Message & vbLf & vbLf & ex.StackTrace
                End If
                MessageBox.Show(errorMessage, "Exception Error", MessageBoxButtons.OK)
                purchaseOrdersSummaries = New List(Of MeadowAPIHelper.MeadowAPI.PurchaseOrders.PurchaseOrder)
            End Try
            For Each purchaseOrder In purchaseOrdersSummaries
                ' A fresh PO is made for each purchase order, so the objects created before the
                ' loop are replaced before they are used.
                objPO = New PO
                objPO.POId = purchaseOrder.id
                ' The same local-time shift and date cut as for sales is applied to the purchase
                ' order's creation time.
                objPO.TxnDate = purchaseOrder.createdAt.ToLocalTime.AddHours(AppMethodHelper.adjustLocalTime).Date
                ' The vendor name is trimmed when a vendor is present; otherwise Vendor keeps its
                ' default of "".
                If purchaseOrder.vendor IsNot Nothing Then objPO.Vendor = purchaseOrder.vendor.name.Trim
                ' Both the excise total and the shipping and handling fee are converted from
                ' cents.
                objPO.ExciseTaxAmount = purchaseOrder.caExciseTotal / 100
                objPO.ShipHandleAmount = purchaseOrder.shippingHandlingFee / 100
                objPO.ExternalInvoice = purchaseOrder.externalInvoiceNumber
                objPO.Alembic = purchaseOrder.locationId
                ' The estimated delivery date is optional. When it is present it is shifted and
                ' cut to the date like the other dates, and otherwise EstDeliveryDate stays
                ' Nothing.
                If purchaseOrder.estimatedDeliveryDate IsNot Nothing Then objPO.EstDeliveryDate = purchaseOrder.estimatedDeliveryDate.Value.ToLocalTime.AddHours(AppMethodHelper.adjustLocalTime).Date
                For Each lineItem In purchaseOrder.lineItems
                    detailItem = New PODetail
                    detailItem.POId = purchaseOrder.id
                    detailItem.TxnDate = lineItem.createdAt.ToLocalTime.AddHours(AppMethodHelper.adjustLocalTime).Date
                    ' A line with no category is grouped under "" and, unlike on the sales side,
                    ' raises no validation error.
                    detailItem.ProductType = If(lineItem.product.primaryCategory Is Nothing, "", lineItem.product.primaryCategory.name)
                    detailItem.SubtotalAmount = lineItem.subtotal / 100
                    detailItem.Units = lineItem.amount
                    detailItem.UnitsReceived = lineItem.amountReceived
                    detailItem.ExciseTaxAmount = lineItem.caExciseTotal / 100
                    ' costPerUnit is rounded to a whole number by CInt before it is divided by
                    ' 100. For example, 1234.6 becomes 1235 and then 12.35.
                    detailItem.UnitPrice = CInt(lineItem.costPerUnit) / 100
                    ' UnitExciseTax is copied as given, without the division by 100 that is
                    ' applied to ExciseTaxAmount.
                    detailItem.UnitExciseTax = lineItem.caExcisePerUnit

                    ' Lines merge on an exact, case-sensitive ProductType. Only the subtotal,
                    ' excise, units and units received are summed; the merged row keeps the first
                    ' line's date, unit price and unit excise.
                    Dim listItem = From itm In objPO.PODetail Where itm.ProductType = detailItem.ProductType
                    If listItem.Count = 1 Then
                        Dim selectedItem As PODetail = listItem.Single
                        selectedItem.SubtotalAmount += detailItem.SubtotalAmount
                        selectedItem.ExciseTaxAmount += detailItem.ExciseTaxAmount
                        selectedItem.Units += detailItem.Units
                        selectedItem.UnitsReceived += detailItem.UnitsReceived
                    Else
                        objPO.PODetail.Add(detailItem)
                    End If

                Next
                POList.Add(objPO)
            Next
        Catch ex As Exception
            ' Rethrows with the original message and stack trace included as text; the original
            ' exception is not attached as InnerException.
            Throw New Exception("Exception error while processing Sales Returns data." & vbLf & vbLf & "Message: " & ex.Message & vbLf & vbLf & "Stack Trace: " & ex.StackTrace)
        Finally
            Main.lblStatus.Text = ""
            Main.lblStatus.Refresh()
        End Try
    End Sub


    ''' <summary>
    ''' One sales row per adjusted date, ProductType and Medical flag, with amounts already
    ''' converted from cents. Status, TxnCost and TxnCostArmsLength are not set by any method here,
    ''' so they stay at their defaults.
    ''' </summary>
    Public Class SalesDetail
        Public Property OrderId As Long? = 0
        Public Property TxnDate As Date? = Nothing
        Public Property Status As String = ""
        Public Property Medical As Boolean = False
        Public Property ProductType As String = ""
        Public Property TxnSales As Decimal? = 0
        Public Property TxnReturns As Decimal? = 0
        Public Property TxnLineDiscount As Decimal? = 0
        Public Property TxnLineDiscountAdult As Decimal? = 0
        Public Property TxnLineDiscountMedical As Decimal? = 0
        Public Property TxnLineCOGS As Decimal? = 0
        Public Property TxnCost As Decimal? = 0
        Public Property TxnCostArmsLength As Decimal? = 0
    End Class

    ''' <summary>
    ''' One payment row per adjusted date. Each instance starts with its own empty PaymentList and
    ''' TaxList, so the merge code can add to a new row without creating the lists first.
    ''' </summary>
    Public Class PaymentSummary
        Public Property TxnDate As Date? = Nothing
        Public Property Status As String = ""
        Public Property Medical As Boolean = False
        Public Property Subtotal As Decimal? = 0
        Public Property Credits As Decimal? = 0
        Public Property Adjustments As Decimal? = 0
        Public Property OrderDiscounts As Decimal? = 0
        Public Property OrderDiscountsAdult As Decimal? = 0
        Public Property OrderDiscountsMedical As Decimal? = 0
        Public Property LineDiscounts As Decimal? = 0
        Public Property LineDiscountsAdult As Decimal? = 0
        Public Property LineDiscountsMedical As Decimal? = 0
        Public Property Loyalty As Decimal? = 0
        Public Property PayTypeFees As Decimal? = 0
        Public Property TotalTaxes As Decimal? = 0
        Public Property AmtPaid As Decimal? = 0
        Public Property OrderCOGS As Decimal? = 0
        Public Property RefundType As String = ""
        Public Property PaymentList As List(Of PaymentXref) = New List(Of PaymentXref)
        Public Property TaxList As List(Of MeadowXref) = New List(Of MeadowXref)

    End Class

    ''' <summary>
    ''' One row per purchase order. PODetail holds that order's lines merged by product type and
    ''' starts empty for each instance.
    ''' </summary>
    Public Class PO
        Public Property POId As Long? = 0
        Public Property TxnDate As Date? = Nothing
        Public Property Vendor As String = ""
        Public Property ExciseTaxAmount As Decimal? = 0
        Public Property ShipHandleAmount As Decimal? = 0
        Public Property ExternalInvoice As String = ""
        Public Property Alembic As String = ""
        Public Property EstDeliveryDate As Date? = Nothing
        Public Property PODetail As List(Of PODetail) = New List(Of PODetail)
    End Class

    ''' <summary>
    ''' Lines for one product type within a PO. SubtotalAmount, ExciseTaxAmount, Units and
    ''' UnitsReceived are totals over the merged lines, while the remaining fields come from the
    ''' first line.
    ''' </summary>
    Public Class PODetail
        Public Property POId As Long? = 0
        Public Property TxnDate As Date? = Nothing
        Public Property ProductType As String = ""
        Public Property SubtotalAmount As Decimal? = 0
        Public Property Units As Decimal? = 0
        Public Property UnitsReceived As Decimal? = 0
        Public Property ExciseTaxAmount As Decimal? = 0
        Public Property UnitPrice As Decimal? = 0
        Public Property UnitExciseTax As Decimal? = 0
    End Class


    ''' <summary>
    ''' Filled by both ReturnsData and SalesData; only ReturnsData clears it.
    ''' </summary>
    Public Property SalesSummaryList As List(Of SalesDetail) = New List(Of SalesDetail)
    ''' <summary>
    ''' Stays Nothing until GetMeadowProducts has run successfully.
    ''' </summary>
    Public Property MeadowProducts As List(Of MeadowAPIHelper.MeadowAPI.Products.Product)
    Public Property PaymentSummaryList As List(Of PaymentSummary) = New List(Of PaymentSummary)
    Public Property POList As List(Of PO) = New List(Of PO)
    Public Property PODetailList As List(Of PODetail) = New List(Of PODetail)
    ''' <summary>
    ''' Not cleared by any method in this class, so messages build up across calls. The duplicate
    ''' check scans the whole list each time a message is about to be added.
    ''' </summary>
    Public Property ValidationErrors As New List(Of String)

End Class
