' Stand-in for QuickBooks Desktop and its SDK wrapper (QBSDKHelperV2.QBSDKHelper): the lists and their queries.
Namespace QBSDKHelperV2.QBSDKHelper

    Public Enum AccountType
        AccountsPayable
        CostOfGoodsSold
        Expense
        Income
        OtherCurrentAsset
    End Enum

    Public Enum AssignToObject
        Account
        Bill
        Customer
        Item
        SalesReceipt
        Vendor
    End Enum

    Public Class QBRef
        Public Property ListID As String
        Public Property FullName As String
    End Class

    ''' <summary>
    ''' What every list element has. FullName is the Name when the file gives none.
    ''' </summary>
    Public Class QBListItem
        Private _fullName As String
        Public Property ListID As String
        Public Property Name As String
        Public Property IsActive As Boolean = True
        Public Property FullName As String
            Get
                Return If(String.IsNullOrEmpty(_fullName), Name, _fullName)
            End Get
            Set(value As String)
                _fullName = value
            End Set
        End Property
    End Class

    Public Class Account
        Inherits QBListItem
        Public Property AccountType As AccountType
        Public Property AccountNumber As String

        ''' <summary>
        ''' "number · full name", or the full name alone when the account has no number.
        ''' </summary>
        Public ReadOnly Property AccountNumberName As String
            Get
                Return If(String.IsNullOrEmpty(AccountNumber), FullName, AccountNumber & " · " & FullName)
            End Get
        End Property
    End Class

    Public Class [Class]
        Inherits QBListItem
    End Class

    Public Class Customer
        Inherits QBListItem
    End Class

    Public Class ItemNonInventory
        Inherits QBListItem
    End Class

    Public Class ItemOtherCharge
        Inherits QBListItem
    End Class

    Public Class ItemPayment
        Inherits QBListItem
    End Class

    Public Class ItemSubtotal
        Inherits QBListItem
    End Class

    Public Class ItemDiscount
        Inherits QBListItem
        Public ReadOnly Property FullyQualifiedName As String
            Get
                Return FullName
            End Get
        End Property
    End Class

    Public Class QBAdditionalNote
        Public Property Note As String
    End Class

    Public Class Vendor
        Inherits QBListItem
        Public Property AdditionalNotesList As New List(Of QBAdditionalNote)

        ''' <summary>
        ''' Adds the vendor with a new ListID. The name must be new among vendors and customers.
        ''' </summary>
        Public Sub Add(conn As QBConnection, ByRef response As QBResponse)
            Run(conn, response, Function(co)
                                    If String.IsNullOrEmpty(Name) Then Throw New QBStatusException(3090, "A vendor name is required.")
                                    ' In this stub the name must be new only among vendors and
                                    ' customers, while QuickBooks Desktop keeps a name unique
                                    ' across its employee and other-name lists as well.
                                    If co.Vendors.Cast(Of QBListItem).Concat(co.Customers).Any(Function(v) String.Equals(v.Name, Name, StringComparison.OrdinalIgnoreCase)) Then
                                        Throw New QBStatusException(3100, "The name """ & Name & """ of the list element is already in use.")
                                    End If
                                    ' In this stub the ListID is a new upper-case GUID, unlike the
                                    ' ListIDs that QuickBooks Desktop assigns.
                                    ListID = NewID()
                                    co.Vendors.Add(Me)
                                    conn.Save(co)
                                    Return True
                                End Function)
        End Sub
    End Class

    ''' <summary>
    ''' A list query of the active elements: FullNameList and ListIDList filter when set.
    ''' Results come sorted by full name.
    ''' </summary>
    Public Class QBListQuery(Of T As {QBListItem, New})
        Public Property ActiveStatus As ActiveStatus
        Public Property FullNameList As New List(Of String)
        Public Property ListIDList As New List(Of String)

        Friend Overridable Function Matches(item As T) As Boolean
            Return item.IsActive AndAlso InList(FullNameList, item.FullName) AndAlso InList(ListIDList, item.ListID)
        End Function

        Public Function QueryList(conn As QBConnection, ByRef response As QBResponse) As List(Of T)
            Return If(Run(conn, response, Function(co) co.ListFor(GetType(T)).Cast(Of T)().Where(AddressOf Matches).OrderBy(Function(i) i.FullName).ToList()), New List(Of T))
        End Function

        ''' <summary>
        ''' The first match, or an empty element (Name "") when none matches.
        ''' </summary>
        Public Function QuerySingle(conn As QBConnection, ByRef response As QBResponse) As T
            Dim result As T = QueryList(conn, response).FirstOrDefault()
            If result Is Nothing Then
                result = New T
                result.Name = ""
            End If
            Return result
        End Function
    End Class

    Public Class AccountQuery
        Inherits QBListQuery(Of Account)
        Public Property AccountTypeList As New List(Of AccountType)

        Friend Overrides Function Matches(item As Account) As Boolean
            Return MyBase.Matches(item) AndAlso (AccountTypeList Is Nothing OrElse AccountTypeList.Count = 0 OrElse AccountTypeList.Contains(item.AccountType))
        End Function
    End Class

    Public Class ClassQuery
        Inherits QBListQuery(Of [Class])
    End Class

    Public Class CustomerQuery
        Inherits QBListQuery(Of Customer)
    End Class

    Public Class VendorQuery
        Inherits QBListQuery(Of Vendor)
    End Class

    Public Class ItemNonInventoryQuery
        Inherits QBListQuery(Of ItemNonInventory)
    End Class

    Public Class ItemOtherChargeQuery
        Inherits QBListQuery(Of ItemOtherCharge)
    End Class

    Public Class ItemPaymentQuery
        Inherits QBListQuery(Of ItemPayment)
    End Class

    Public Class ItemSubtotalQuery
        Inherits QBListQuery(Of ItemSubtotal)
    End Class

    Public Class ItemDiscountQuery
        Inherits QBListQuery(Of ItemDiscount)
    End Class

    ''' <summary>
    ''' A custom field definition, owned by OwnerID and shown on the objects it is assigned to.
    ''' </summary>
    Public Class DataExtDef
        Public Property OwnerID As String
        Public Property AssignToObjectList As New List(Of AssignToObject)
    End Class

    Public Class DataExtDefQuery
        Public Property OwnerIDList As List(Of String)
        Public Property AssignToObjectList As List(Of AssignToObject)

        Public Function QueryList(conn As QBConnection, ByRef response As QBResponse) As List(Of DataExtDef)
            Return If(Run(conn, response, Function(co) co.DataExtDefs.Where(Function(d) InList(OwnerIDList, d.OwnerID) AndAlso
                (AssignToObjectList Is Nothing OrElse AssignToObjectList.Count = 0 OrElse d.AssignToObjectList.Intersect(AssignToObjectList).Any())).ToList()), New List(Of DataExtDef))
        End Function
    End Class

End Namespace
