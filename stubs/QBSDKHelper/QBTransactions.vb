' Stand-in for QuickBooks Desktop and its SDK wrapper (QBSDKHelperV2.QBSDKHelper): transactions, their add, delete and queries.
Namespace QBSDKHelperV2.QBSDKHelper

    Public Enum DebitCreditType
        Debit = 0
        Credit = 1
    End Enum

    Public Class QBRate
        Public Property Rate As Decimal?
    End Class

    Public Class QBRatePriceLevel
        Public Property Rate As Decimal?
    End Class

    Public Class DateRangeFilter
        Public Property FromTxnDate As Date?
        Public Property ToTxnDate As Date?
    End Class

    Public Class RefNumberFilter
        Public Property FromRefNumber As String
        Public Property ToRefNumber As String
    End Class

    Public Class EntityFilter
        Public Property ListIDList As New List(Of String)
        Public Property FullNameList As New List(Of String)
    End Class

    ''' <summary>
    ''' What every transaction has, with Add (new TxnID, a RefNumber when none is given) and Delete.
    ''' </summary>
    Public MustInherit Class QBTransaction
        Public Property TxnID As String
        Public Property TxnDate As Date?
        Public Property RefNumber As String

        ''' <summary>
        ''' Checks the references (throwing QBStatusException) and fills in what the file computes.
        ''' </summary>
        Friend MustOverride Sub Validate(co As QBCompanyFile)
        Friend MustOverride Sub ClearLines()

        ''' <summary>
        ''' The customer or vendor that EntityFilter matches.
        ''' </summary>
        Friend Overridable Function EntityRef() As QBRef
            Return Nothing
        End Function

        Public Sub Add(conn As QBConnection, ByRef response As QBResponse)
            Run(conn, response, Function(co)
                                    Validate(co)
                                    TxnID = NewID()
                                    TxnDate = If(TxnDate, Date.Today).Date
                                    If String.IsNullOrEmpty(RefNumber) Then
                                        co.LastRefNumber += 1
                                        RefNumber = co.LastRefNumber.ToString()
                                    End If
                                    co.ListFor(Me.GetType()).Add(Me)
                                    conn.Save(co)
                                    Return True
                                End Function)
        End Sub

        Public Sub Delete(conn As QBConnection, ByRef response As QBResponse)
            Run(conn, response, Function(co)
                                    Dim list As IList = co.ListFor(Me.GetType())
                                    Dim stored As QBTransaction = list.Cast(Of QBTransaction)().FirstOrDefault(Function(t) t.TxnID IsNot Nothing AndAlso t.TxnID = TxnID)
                                    If stored Is Nothing Then Throw New QBStatusException(3120, "Object """ & TxnID & """ specified in the request cannot be found.")
                                    list.Remove(stored)
                                    conn.Save(co)
                                    Return True
                                End Function)
        End Sub
    End Class

    ''' <summary>
    ''' A transaction query: DateRangeFilter (transaction date, inclusive), RefNumberFilter and
    ''' EntityFilter filter when set; without IncludeLineItems the lines come back empty.
    ''' </summary>
    Public Class QBTransactionQuery(Of T As QBTransaction)
        Public Property DateRangeFilter As New DateRangeFilter
        Public Property RefNumberFilter As New RefNumberFilter
        Public Property EntityFilter As New EntityFilter
        Public Property IncludeLineItems As Boolean

        Private Function Matches(txn As T) As Boolean
            Dim d As DateRangeFilter = DateRangeFilter, r As RefNumberFilter = RefNumberFilter, e As EntityFilter = EntityFilter
            Dim day As Date = If(txn.TxnDate, Date.MinValue).Date
            If d IsNot Nothing Then
                If d.FromTxnDate.HasValue AndAlso day < d.FromTxnDate.Value.Date Then Return False
                If d.ToTxnDate.HasValue AndAlso day > d.ToTxnDate.Value.Date Then Return False
            End If
            If r IsNot Nothing Then
                If Not String.IsNullOrEmpty(r.FromRefNumber) AndAlso String.Compare(txn.RefNumber, r.FromRefNumber, StringComparison.OrdinalIgnoreCase) < 0 Then Return False
                If Not String.IsNullOrEmpty(r.ToRefNumber) AndAlso String.Compare(txn.RefNumber, r.ToRefNumber, StringComparison.OrdinalIgnoreCase) > 0 Then Return False
            End If
            Dim ent As QBRef = If(txn.EntityRef(), New QBRef)
            Return e Is Nothing OrElse (InList(e.ListIDList, ent.ListID) AndAlso InList(e.FullNameList, ent.FullName))
        End Function

        Public Function QueryList(conn As QBConnection, ByRef response As QBResponse) As List(Of T)
            Dim result As List(Of T) = Run(conn, response, Function(co) co.ListFor(GetType(T)).Cast(Of T)().Where(AddressOf Matches).ToList())
            If result Is Nothing Then Return New List(Of T)
            If Not IncludeLineItems Then result.ForEach(Sub(txn) txn.ClearLines())
            Return result
        End Function
    End Class

    '--- Sales receipts -------------------------------------------------------------------------
    Public Class SalesReceiptLineItem
        Public Property ItemRef As QBRef
        Public Property Desc As String
        Public Property RatePriceLevel As QBRatePriceLevel
        Public Property Amount As Decimal?
        Public Property SalesTaxCodeRef As New QBRef
    End Class

    Public Class SalesReceiptLine
        Public Property isGroupItem As Boolean
        Public Property ItemOrGroupRef As QBRef
        Public Property SalesReceiptNonGroup As SalesReceiptLineItem
    End Class

    Public Class SalesReceipt
        Inherits QBTransaction
        Public Property CustomerRef As New QBRef
        Public Property ClassRef As New QBRef
        Public Property Subtotal As Decimal?
        Public Property LineItemList As New List(Of SalesReceiptLine)

        Friend Overrides Sub Validate(co As QBCompanyFile)
            CheckRef(CustomerRef, co.Customers, "Customer")
            CheckRef(ClassRef, co.Classes, "Class")
            For Each line As SalesReceiptLine In LineItemList
                CheckRef(line.ItemOrGroupRef, co.Items(), "Item")
                If line.SalesReceiptNonGroup IsNot Nothing Then CheckRef(line.SalesReceiptNonGroup.ItemRef, co.Items(), "Item")
            Next
            Subtotal = LineItemList.Where(Function(l) l.SalesReceiptNonGroup IsNot Nothing).Sum(Function(l) If(l.SalesReceiptNonGroup.Amount, 0D))
        End Sub

        Friend Overrides Function EntityRef() As QBRef
            Return CustomerRef
        End Function

        Friend Overrides Sub ClearLines()
            LineItemList.Clear()
        End Sub
    End Class

    Public Class SalesReceiptQuery
        Inherits QBTransactionQuery(Of SalesReceipt)
    End Class

    '--- Credit memos --------------------------------------------------------------------------
    Public Class CreditMemoLineItem
        Public Property ItemRef As QBRef
        Public Property Desc As String
        Public Property Rate As QBRate
    End Class

    Public Class CreditMemoLine
        Public Property isGroupItem As Boolean
        Public Property ItemOrGroupRef As QBRef
        Public Property CreditMemoNonGroup As CreditMemoLineItem
    End Class

    Public Class CreditMemo
        Inherits QBTransaction
        Public Property CustomerRef As New QBRef
        Public Property ClassRef As New QBRef
        Public Property LineItemList As New List(Of CreditMemoLine)

        Friend Overrides Sub Validate(co As QBCompanyFile)
            CheckRef(CustomerRef, co.Customers, "Customer")
            CheckRef(ClassRef, co.Classes, "Class")
            For Each line As CreditMemoLine In LineItemList
                CheckRef(line.ItemOrGroupRef, co.Items(), "Item")
                If line.CreditMemoNonGroup IsNot Nothing Then CheckRef(line.CreditMemoNonGroup.ItemRef, co.Items(), "Item")
            Next
        End Sub

        Friend Overrides Function EntityRef() As QBRef
            Return CustomerRef
        End Function

        Friend Overrides Sub ClearLines()
            LineItemList.Clear()
        End Sub
    End Class

    Public Class CreditMemoQuery
        Inherits QBTransactionQuery(Of CreditMemo)
    End Class

    '--- Journal entries -----------------------------------------------------------------------
    Public Class QBDebitCredit
        Public Property LineType As DebitCreditType
        Public Property AccountRef As New QBRef
        Public Property ClassRef As New QBRef
        Public Property Amount As Decimal?
        Public Property Memo As String
    End Class

    Public Class JournalEntry
        Inherits QBTransaction
        Public Property IsAdjustment As Boolean
        Public Property DebitCreditList As New List(Of QBDebitCredit)

        ''' <summary>
        ''' Each line needs an account; debits and credits must balance.
        ''' </summary>
        Friend Overrides Sub Validate(co As QBCompanyFile)
            For Each line As QBDebitCredit In DebitCreditList
                CheckRef(line.AccountRef, co.Accounts, "Account", True)
                CheckRef(line.ClassRef, co.Classes, "Class")
            Next
            Dim balance As Decimal = DebitCreditList.Sum(Function(l) If(l.Amount, 0D) * If(l.LineType = DebitCreditType.Debit, 1, -1))
            If balance <> 0 Then Throw New QBStatusException(3020, "The journal entry is not in balance: debits and credits differ by " & balance.ToString() & ".")
        End Sub

        Friend Overrides Sub ClearLines()
            DebitCreditList.Clear()
        End Sub
    End Class

    Public Class JournalEntryQuery
        Inherits QBTransactionQuery(Of JournalEntry)
    End Class

    '--- Bills ---------------------------------------------------------------------------------
    Public Class BillExpenseLine
        Public Property AccountRef As New QBRef
        Public Property ClassRef As New QBRef
        Public Property CustomerRef As New QBRef
        Public Property Amount As Decimal?
        Public Property BillableStatus As String
    End Class

    Public Class BillItemLine
    End Class

    Public Class Bill
        Inherits QBTransaction
        Public Property VendorRef As New QBRef
        Public Property APAccountRef As New QBRef
        Public Property Memo As String
        Public Property LineExpenseList As New List(Of BillExpenseLine)
        Public Property LineItemList As New List(Of BillItemLine)

        Friend Overrides Sub Validate(co As QBCompanyFile)
            CheckRef(VendorRef, co.Vendors, "Vendor", True)
            CheckRef(APAccountRef, co.Accounts, "Account")
            For Each line As BillExpenseLine In LineExpenseList
                CheckRef(line.AccountRef, co.Accounts, "Account", True)
                CheckRef(line.ClassRef, co.Classes, "Class")
                CheckRef(line.CustomerRef, co.Customers, "Customer")
            Next
        End Sub

        Friend Overrides Function EntityRef() As QBRef
            Return VendorRef
        End Function

        Friend Overrides Sub ClearLines()
            LineExpenseList.Clear()
            LineItemList.Clear()
        End Sub
    End Class

    Public Class BillQuery
        Inherits QBTransactionQuery(Of Bill)
    End Class

End Namespace
