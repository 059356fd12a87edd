Imports System.IO
Imports QBSDKHelperV2.QBSDKHelper
Imports Xunit

''' <summary>
''' Issue 4: the QuickBooks Desktop stand-in, through the program's list helpers
''' (AppMethodHelper.Get*List on the module's qbconn/qbResponse) and the QB calls that
''' Main.4, Main.5 and DeleteTransactions make. Each test works on a copy of SampleCompany.xml.
''' </summary>
Public Class QuickBooksTests

    Private Const CustomerID As String = "80000008-1609459200"
    Private Const ClassID As String = "80000007-1609459200"
    Private Const InventoryAccountID As String = "80000001-1609459200"
    Private Const COGSAccountID As String = "80000002-1609459200"
    Private Const APAccountID As String = "80000003-1609459200"
    Private Const CashItemID As String = "80000019-1609459200"
    Private Const PaymentOffsetItemID As String = "80000017-1609459200"

    ''' <summary>
    ''' A copy of the sample company file in a new temp folder.
    ''' </summary>
    Private Shared Function NewCompanyFile() As String
        Dim binFolder As String = Path.GetDirectoryName(New Uri(GetType(QuickBooksTests).Assembly.CodeBase).LocalPath)
        Dim file As String = Path.Combine(TestSupport.TempFolder(), "Company.xml")
        IO.File.Copy(Path.Combine(binFolder, "SampleCompany.xml"), file)
        Return file
    End Function

    ''' <summary>
    ''' Opens the module's qbconn on the file, as Main.4 does for an entity's QB file.
    ''' </summary>
    Private Shared Sub OpenCompany(file As String)
        AppMethodHelper.qbconn = New QBConnection
        AppMethodHelper.qbconn.Open(New QBConnectionInfo With {.QbApp = AppMethodHelper.QBApp, .QbFileAndPath = file})
    End Sub

    Private Shared Function ReceiptLine(ref As QBRef, amount As Decimal) As SalesReceiptLine
        Dim item As New SalesReceiptLineItem With {.ItemRef = ref, .Desc = "Meadow", .Amount = amount, .RatePriceLevel = New QBRatePriceLevel With {.Rate = amount}}
        item.SalesTaxCodeRef.FullName = "NON"
        Return New SalesReceiptLine With {.isGroupItem = False, .ItemOrGroupRef = ref, .SalesReceiptNonGroup = item}
    End Function

    Private Shared Function CogsLine(type As DebitCreditType, accountID As String, amount As Decimal) As QBDebitCredit
        Dim line As New QBDebitCredit With {.LineType = type, .Amount = amount, .Memo = "Sales Receipts COGS"}
        line.AccountRef.ListID = accountID
        line.ClassRef.ListID = ClassID
        Return line
    End Function

    <Fact>
    Public Sub ListHelpersReturnTheCompanyListsFilteredAsAsked()
        OpenCompany(NewCompanyFile())
        Try
            ' Active only by default; the inactive item comes back only when asked for.
            Assert.Equal({"Edibles", "Flower", "Pre-Rolls", "Vapes"}, AppMethodHelper.GetItemNonInventoryList().Select(Function(i) i.FullName))
            Assert.True(AppMethodHelper.qbResponse.isValidResponse)
            Assert.Equal({"Shake"}, AppMethodHelper.GetItemNonInventoryList(ActiveStatus.InactiveOnly).Select(Function(i) i.FullName))
            Assert.Equal(5, AppMethodHelper.GetItemNonInventoryList(ActiveStatus.All).Count)
            Assert.Equal({"8000000D-1609459200"}, AppMethodHelper.GetItemNonInventoryList(, New List(Of String) From {"Vapes"}).Select(Function(i) i.ListID))

            Assert.Equal({"6100 · Excise Tax Expense", "6200 · Shipping Expense"},
                         AppMethodHelper.GetAccountList(, New List(Of AccountType) From {AccountType.Expense}).Select(Function(a) a.AccountNumberName))
            Assert.Equal(6, AppMethodHelper.GetAccountList().Count)
            Assert.Equal({"Valley Supply"}, AppMethodHelper.GetVendorList(, New List(Of String) From {"Valley Supply"}).Select(Function(v) v.Name))
            Assert.Equal({"Meadow Sales"}, AppMethodHelper.GetCustomerList().Select(Function(c) c.Name))
            Assert.Empty(AppMethodHelper.GetClassList(, New List(Of String) From {"No Such Class"}))
            Assert.Equal({"Cash", "Debit"}, AppMethodHelper.GetItemPaymentList().Select(Function(i) i.Name))
            Assert.Contains("Sales Tax", AppMethodHelper.GetItemOtherChargeList().Select(Function(i) i.Name))
            Assert.Equal({"Subtotal"}, AppMethodHelper.GetItemSubtotalList().Select(Function(i) i.Name))
            Assert.Equal({"Discount"}, AppMethodHelper.GetItemDiscountList().Select(Function(i) i.FullyQualifiedName))
        Finally
            AppMethodHelper.qbconn.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AddedTransactionsComeBackFromTheirQueriesUntilDeleted()
        Dim file As String = NewCompanyFile()
        Dim day As Date = #3/5/2024#
        OpenCompany(file)
        Try
            ' Sales receipts of two days, built as Main.4 builds them (product item by name, the rest by ListID).
            For Each d As Date In {day, day.AddDays(1)}
                Dim receipt As New SalesReceipt With {.TxnDate = d}
                receipt.CustomerRef = New QBRef With {.ListID = CustomerID}
                receipt.ClassRef = New QBRef With {.ListID = ClassID}
                receipt.LineItemList.Add(ReceiptLine(New QBRef With {.FullName = "Flower"}, 100D))
                receipt.LineItemList.Add(ReceiptLine(New QBRef With {.FullName = "Sales Tax"}, 10D))
                AppMethodHelper.qbResponse = Nothing
                receipt.Add(AppMethodHelper.qbconn, AppMethodHelper.qbResponse)
                Assert.True(AppMethodHelper.qbResponse.isValidResponse, AppMethodHelper.qbResponse.StatusMessage)
            Next

            Dim memo As New CreditMemo With {.TxnDate = day}
            memo.CustomerRef.ListID = CustomerID
            memo.ClassRef.ListID = ClassID
            For Each line In {New With {.ID = PaymentOffsetItemID, .Rate = 20D}, New With {.ID = CashItemID, .Rate = -20D}}
                Dim ref As New QBRef With {.ListID = line.ID}
                memo.LineItemList.Add(New CreditMemoLine With {.ItemOrGroupRef = ref, .CreditMemoNonGroup = New CreditMemoLineItem With {.ItemRef = ref, .Desc = "Debit adjust", .Rate = New QBRate With {.Rate = line.Rate}}})
            Next
            memo.Add(AppMethodHelper.qbconn, AppMethodHelper.qbResponse)
            Assert.True(AppMethodHelper.qbResponse.isValidResponse, AppMethodHelper.qbResponse.StatusMessage)

            For Each ref As String In {"Sales COGS", "Other"}
                Dim entry As New JournalEntry With {.TxnDate = day, .RefNumber = ref, .IsAdjustment = False}
                entry.DebitCreditList.Add(CogsLine(DebitCreditType.Credit, InventoryAccountID, 15D))
                entry.DebitCreditList.Add(CogsLine(DebitCreditType.Debit, COGSAccountID, 15D))
                entry.Add(AppMethodHelper.qbconn, AppMethodHelper.qbResponse)
                Assert.True(AppMethodHelper.qbResponse.isValidResponse, AppMethodHelper.qbResponse.StatusMessage)
            Next
            Dim unbalanced As New JournalEntry With {.TxnDate = day, .RefNumber = "Sales COGS"}
            unbalanced.DebitCreditList.Add(CogsLine(DebitCreditType.Credit, InventoryAccountID, 15D))
            unbalanced.Add(AppMethodHelper.qbconn, AppMethodHelper.qbResponse)
            Assert.False(AppMethodHelper.qbResponse.isValidResponse)

            ' The vendor path of Main.5: a missing vendor reads as an empty Vendor, is added, and can't be added twice.
            Dim vendorQuery As New VendorQuery
            vendorQuery.FullNameList.Add("Hill Growers")
            Assert.Equal("", vendorQuery.QuerySingle(AppMethodHelper.qbconn, AppMethodHelper.qbResponse).Name)
            For Each expectValid As Boolean In {True, False}
                Dim vendor As New Vendor With {.Name = "Hill Growers", .IsActive = True}
                vendor.AdditionalNotesList.Add(New QBAdditionalNote With {.Note = "Full Meadow Vendor Name: Hill Growers LLC"})
                vendor.Add(AppMethodHelper.qbconn, AppMethodHelper.qbResponse)
                Assert.Equal(expectValid, AppMethodHelper.qbResponse.isValidResponse)
            Next
            Assert.True(AppMethodHelper.qbconn.isListItemValid("Hill Growers", "Vendor"))
            Assert.False(AppMethodHelper.qbconn.isListItemValid("", "Item"))
            Assert.True(AppMethodHelper.qbconn.isListItemValid("Flower", "Item"))

            For Each vendorName As String In {"Hill Growers", "Green Farms", "Nobody"}
                Dim bill As New Bill With {.TxnDate = day, .RefNumber = "PO-100", .Memo = "Vendor Invoice: 77"}
                bill.VendorRef.FullName = vendorName
                bill.APAccountRef.ListID = APAccountID
                Dim line As New BillExpenseLine With {.Amount = 50D}
                line.AccountRef.ListID = InventoryAccountID
                line.ClassRef.ListID = ClassID
                bill.LineExpenseList.Add(line)
                bill.Add(AppMethodHelper.qbconn, AppMethodHelper.qbResponse)
                Assert.Equal(vendorName <> "Nobody", AppMethodHelper.qbResponse.isValidResponse)
            Next
            AppMethodHelper.qbconn.Close()

            ' A later connection sees the first one's work.
            OpenCompany(file)
            Dim receiptQuery As New SalesReceiptQuery
            receiptQuery.DateRangeFilter.FromTxnDate = day
            receiptQuery.DateRangeFilter.ToTxnDate = day
            Dim receipts As List(Of SalesReceipt) = receiptQuery.QueryList(AppMethodHelper.qbconn, AppMethodHelper.qbResponse)
            Assert.Equal(ClassID, receipts.Single().ClassRef.ListID)
            Assert.Equal("Meadow Sales", receipts.Single().CustomerRef.FullName)
            Assert.False(String.IsNullOrEmpty(receipts.Single().RefNumber))

            ' As DeleteTransactions asks: by customer over a range whose ends carry times of day.
            receiptQuery = New SalesReceiptQuery With {.IncludeLineItems = True}
            receiptQuery.EntityFilter.ListIDList = New List(Of String) From {CustomerID}
            receiptQuery.DateRangeFilter.FromTxnDate = day.AddHours(15)
            receiptQuery.DateRangeFilter.ToTxnDate = day.AddDays(1).AddHours(9)
            receipts = receiptQuery.QueryList(AppMethodHelper.qbconn, AppMethodHelper.qbResponse)
            Assert.Equal(2, receipts.Count)
            Assert.Equal(110D, receipts(0).Subtotal.Value)
            Assert.Equal("8000000B-1609459200", receipts(0).LineItemList(0).SalesReceiptNonGroup.ItemRef.ListID)

            Dim memoQuery As New CreditMemoQuery With {.IncludeLineItems = True}
            memoQuery.DateRangeFilter.FromTxnDate = day
            memoQuery.DateRangeFilter.ToTxnDate = day
            Dim memos As List(Of CreditMemo) = memoQuery.QueryList(AppMethodHelper.qbconn, AppMethodHelper.qbResponse)
            Assert.Equal(ClassID, memos.Single().ClassRef.ListID)
            Assert.Equal({"Payment Offset", "Cash"}, memos.Single().LineItemList.Select(Function(l) l.CreditMemoNonGroup.ItemRef.FullName))

            Dim entryQuery As New JournalEntryQuery With {.IncludeLineItems = True}
            entryQuery.DateRangeFilter.FromTxnDate = day
            entryQuery.DateRangeFilter.ToTxnDate = day
            entryQuery.RefNumberFilter.FromRefNumber = "Sales COGS"
            entryQuery.RefNumberFilter.ToRefNumber = "Sales COGS"
            Dim entries As List(Of JournalEntry) = entryQuery.QueryList(AppMethodHelper.qbconn, AppMethodHelper.qbResponse)
            Assert.Equal(ClassID, entries.Single().DebitCreditList(0).ClassRef.ListID)
            Assert.Equal(2, entries.Single().DebitCreditList.Count)
            entryQuery.IncludeLineItems = False
            Assert.Empty(entryQuery.QueryList(AppMethodHelper.qbconn, AppMethodHelper.qbResponse).Single().DebitCreditList)

            ' As Main.5 asks: by vendor name, date and ref number, with lines.
            Dim billQuery As New BillQuery With {.IncludeLineItems = True}
            billQuery.EntityFilter.FullNameList.Add("Green Farms")
            billQuery.DateRangeFilter.FromTxnDate = day
            billQuery.DateRangeFilter.ToTxnDate = day
            billQuery.RefNumberFilter.FromRefNumber = "PO-100"
            billQuery.RefNumberFilter.ToRefNumber = "PO-100"
            Dim bills As List(Of Bill) = billQuery.QueryList(AppMethodHelper.qbconn, AppMethodHelper.qbResponse)
            Assert.Equal("80000009-1609459200", bills.Single().VendorRef.ListID)
            Assert.Equal(ClassID, bills.Single().LineExpenseList.Single().ClassRef.ListID)

            ' Delete as DeleteTransactions does; the deleted ones are gone, the rest stay.
            entries.Single().Delete(AppMethodHelper.qbconn, AppMethodHelper.qbResponse)
            Assert.True(AppMethodHelper.qbResponse.isValidResponse)
            receipts(0).Delete(AppMethodHelper.qbconn, AppMethodHelper.qbResponse)
            Assert.True(AppMethodHelper.qbResponse.isValidResponse)
            receipts(0).Delete(AppMethodHelper.qbconn, AppMethodHelper.qbResponse)
            Assert.False(AppMethodHelper.qbResponse.isValidResponse)
            Assert.Empty(entryQuery.QueryList(AppMethodHelper.qbconn, AppMethodHelper.qbResponse))
            Assert.Equal({day.AddDays(1)}, receiptQuery.QueryList(AppMethodHelper.qbconn, AppMethodHelper.qbResponse).Select(Function(r) r.TxnDate.Value))
        Finally
            AppMethodHelper.qbconn.Close()
        End Try
    End Sub

    <Fact>
    Public Sub OpenFileModeUsesTheFileNamedByTheEnvironmentVariable()
        Dim saved As String = Environment.GetEnvironmentVariable("QBSTANDIN_OPEN_COMPANY_FILE")
        Dim file As String = NewCompanyFile()
        Dim info As New QBConnectionInfo With {.QbApp = AppMethodHelper.QBApp, .UseCurrentOpenQBFile = True}
        Dim conn As New QBConnection
        Try
            Environment.SetEnvironmentVariable("QBSTANDIN_OPEN_COMPANY_FILE", file)
            conn.Open(info)
            Assert.True(conn.isValidQBConnection(info))
            Assert.Equal(file, conn.CurrentQBCompanyFileName())
            Assert.Equal("Meadow Sample Dispensary", New CompanyQuery().GetCompany(conn, AppMethodHelper.qbResponse).CompanyName)
            Assert.Equal(#12/31/2020#, New PreferencesQuery().GetPreferences(conn, AppMethodHelper.qbResponse).AccountingPreferences.ClosingDate.Value)
            conn.Close()

            ' No file open in QuickBooks, or a named file that is missing: Open fails as AppSettingsTree.7 expects.
            Environment.SetEnvironmentVariable("QBSTANDIN_OPEN_COMPANY_FILE", Nothing)
            For Each attempt As QBConnectionInfo In {info, New QBConnectionInfo With {.QbFileAndPath = file & ".missing"}}
                Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() conn.Open(attempt))
                Assert.Contains("QUICKBOOKS COMPANY DATA FILE IS NOT OPEN", ex.Message.ToUpper())
                Assert.False(conn.isValidQBConnection(attempt))
                Assert.Null(conn.CurrentQBCompanyFileName())
            Next
            Assert.Empty(New SalesReceiptQuery().QueryList(conn, AppMethodHelper.qbResponse))
            Assert.False(AppMethodHelper.qbResponse.isValidResponse)
        Finally
            Environment.SetEnvironmentVariable("QBSTANDIN_OPEN_COMPANY_FILE", saved)
        End Try
    End Sub

End Class
