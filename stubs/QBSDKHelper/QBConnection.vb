' Stand-in for QuickBooks Desktop and its SDK wrapper (QBSDKHelperV2.QBSDKHelper): the connection and the company file.
' QuickBooks Desktop can't run here; a company file is an XML file (QBCompanyFile) read and written by XmlSerializer.
Namespace QBSDKHelperV2.QBSDKHelper

    Public Enum ActiveStatus
        ActiveOnly = 0
    End Enum

    Public Class QBConnectionInfo
        Public Property QbApp As String
        Public Property UseCurrentOpenQBFile As Boolean
        Public Property QbFileAndPath As String
    End Class

    Public Class QBResponse
        Public Property isValidResponse As Boolean
        Public Property StatusCode As Integer
        Public Property StatusMessage As String
    End Class

    ''' <summary>
    ''' The contents of a company file: company data, the lists and the transactions.
    ''' </summary>
    Public Class QBCompanyFile
        Public Property CompanyName As String
        Public Property ProductName As String
        Public Property ClosingDate As Date?
        Public Property LastRefNumber As Integer
        Public Property Accounts As New List(Of Account)
        Public Property Classes As New List(Of [Class])
        Public Property Customers As New List(Of Customer)
        Public Property Vendors As New List(Of Vendor)
        Public Property NonInventoryItems As New List(Of ItemNonInventory)
        Public Property OtherChargeItems As New List(Of ItemOtherCharge)
        Public Property PaymentItems As New List(Of ItemPayment)
        Public Property SubtotalItems As New List(Of ItemSubtotal)
        Public Property DiscountItems As New List(Of ItemDiscount)
        Public Property DataExtDefs As New List(Of DataExtDef)
        Public Property SalesReceipts As New List(Of SalesReceipt)
        Public Property CreditMemos As New List(Of CreditMemo)
        Public Property JournalEntries As New List(Of JournalEntry)
        Public Property Bills As New List(Of Bill)

        ''' <summary>
        ''' The list that holds objects of the given type.
        ''' </summary>
        Friend Function ListFor(t As Type) As IList
            Select Case t.Name
                Case "Account" : Return Accounts
                Case "Class" : Return Classes
                Case "Customer" : Return Customers
                Case "Vendor" : Return Vendors
                Case "ItemNonInventory" : Return NonInventoryItems
                Case "ItemOtherCharge" : Return OtherChargeItems
                Case "ItemPayment" : Return PaymentItems
                Case "ItemSubtotal" : Return SubtotalItems
                Case "ItemDiscount" : Return DiscountItems
                Case "SalesReceipt" : Return SalesReceipts
                Case "CreditMemo" : Return CreditMemos
                Case "JournalEntry" : Return JournalEntries
                Case Else : Return Bills
            End Select
        End Function

        ''' <summary>
        ''' Every item, of whatever item list.
        ''' </summary>
        Friend Function Items() As IEnumerable(Of QBListItem)
            Return New IList() {NonInventoryItems, OtherChargeItems, PaymentItems, SubtotalItems, DiscountItems}.SelectMany(Function(l) l.Cast(Of QBListItem)())
        End Function
    End Class

    Public Class QBConnection
        ''' <summary>
        ''' Names the company file that is "open in QuickBooks".
        ''' </summary>
        Public Const OpenCompanyVariable As String = "QBSTANDIN_OPEN_COMPANY_FILE"
        Private Shared ReadOnly serializer As New Xml.Serialization.XmlSerializer(GetType(QBCompanyFile))
        Private filePath As String

        ''' <summary>
        ''' Opens the file at QbFileAndPath, or the file open in QuickBooks (the environment variable)
        ''' with UseCurrentOpenQBFile or an empty path.
        ''' </summary>
        Public Sub Open(connInfo As QBConnectionInfo)
            filePath = Nothing
            Dim path As String = connInfo.QbFileAndPath
            If connInfo.UseCurrentOpenQBFile OrElse String.IsNullOrEmpty(path) Then path = Environment.GetEnvironmentVariable(OpenCompanyVariable)
            If String.IsNullOrEmpty(path) OrElse Not IO.File.Exists(path) Then
                Throw New Exception("The QuickBooks company data file is not open" & If(String.IsNullOrEmpty(path), ".", ": " & path & " was not found."))
            End If
            ReadFile(path)
            filePath = path
        End Sub

        Public Function isValidQBConnection(connInfo As QBConnectionInfo) As Boolean
            Return filePath IsNot Nothing
        End Function

        Public Sub Close()
            filePath = Nothing
        End Sub

        Public Function CurrentQBCompanyFileName() As String
            Return filePath
        End Function

        ''' <summary>
        ''' True when the open file holds an item ("Item") or vendor ("Vendor") of that full name.
        ''' </summary>
        Public Function isListItemValid(fullName As String, listType As String) As Boolean
            If String.IsNullOrEmpty(fullName) OrElse filePath Is Nothing Then Return False
            Dim co As QBCompanyFile = Load()
            Dim list As IEnumerable(Of QBListItem)
            Select Case listType
                Case "Item" : list = co.Items()
                Case "Vendor" : list = co.Vendors
                Case Else : Return False
            End Select
            Return list.Any(Function(i) String.Equals(i.FullName, fullName, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Function Load() As QBCompanyFile
            Return ReadFile(filePath)
        End Function

        Friend Sub Save(co As QBCompanyFile)
            Using s As IO.Stream = IO.File.Create(filePath)
                serializer.Serialize(s, co)
            End Using
        End Sub

        Private Shared Function ReadFile(path As String) As QBCompanyFile
            Using s As IO.Stream = IO.File.OpenRead(path)
                Return DirectCast(serializer.Deserialize(s), QBCompanyFile)
            End Using
        End Function
    End Class

    ''' <summary>
    ''' A failed request: its status code and message go into the QBResponse.
    ''' </summary>
    Friend Class QBStatusException
        Inherits Exception
        Public ReadOnly Code As Integer
        Public Sub New(code As Integer, message As String)
            MyBase.New(message)
            Me.Code = code
        End Sub
    End Class

    Friend Module QBStandIn
        ''' <summary>
        ''' Runs one request on the open file and hands a new QBResponse back: valid, or invalid
        ''' with the status of the failure (the result is then Nothing).
        ''' </summary>
        Friend Function Run(Of T)(conn As QBConnection, ByRef response As QBResponse, work As Func(Of QBCompanyFile, T)) As T
            response = New QBResponse
            Try
                If conn Is Nothing OrElse conn.CurrentQBCompanyFileName Is Nothing Then Throw New QBStatusException(-1, "The QuickBooks company data file is not open.")
                Dim result As T = work(conn.Load())
                response.isValidResponse = True
                response.StatusMessage = "Status OK"
                Return result
            Catch ex As QBStatusException
                response.StatusCode = ex.Code
                response.StatusMessage = ex.Message
                Return Nothing
            End Try
        End Function

        Friend Function NewID() As String
            Return Guid.NewGuid().ToString().ToUpper()
        End Function

        ''' <summary>
        ''' True when the filter list is empty or holds the value (case ignored).
        ''' </summary>
        Friend Function InList(list As List(Of String), value As String) As Boolean
            Return list Is Nothing OrElse list.Count = 0 OrElse list.Contains(value, StringComparer.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Checks a reference against a list and fills in the ListID and FullName it leaves out.
        ''' A blank reference passes unless it is required.
        ''' </summary>
        Friend Sub CheckRef(ref As QBRef, list As IEnumerable(Of QBListItem), what As String, Optional required As Boolean = False)
            If ref Is Nothing OrElse (String.IsNullOrEmpty(ref.ListID) AndAlso String.IsNullOrEmpty(ref.FullName)) Then
                If required Then Throw New QBStatusException(3140, "A " & what & " reference is required.")
                Return
            End If
            Dim byName As Boolean = String.IsNullOrEmpty(ref.ListID)
            Dim hit As QBListItem = list.FirstOrDefault(Function(i) If(byName, String.Equals(i.FullName, ref.FullName, StringComparison.OrdinalIgnoreCase), i.ListID = ref.ListID))
            If hit Is Nothing Then Throw New QBStatusException(3140, "There is an invalid reference to QuickBooks " & what & " """ & If(byName, ref.FullName, ref.ListID) & """.")
            ref.ListID = hit.ListID
            ref.FullName = hit.FullName
        End Sub
    End Module

    Public Class Company
        Public Property CompanyName As String
    End Class

    Public Class CompanyQuery
        Public Function GetCompany(conn As QBConnection, ByRef response As QBResponse) As Company
            Return Run(conn, response, Function(co) New Company With {.CompanyName = co.CompanyName})
        End Function
    End Class

    Public Class Host
        Public Property ProductName As String
    End Class

    Public Class HostQuery
        Public Function GetHostQuery(conn As QBConnection, ByRef response As QBResponse) As Host
            Return If(Run(conn, response, Function(co) New Host With {.ProductName = co.ProductName}), New Host)
        End Function
    End Class

    Public Class AccountingPreferences
        Public Property ClosingDate As Date?
    End Class

    Public Class Preferences
        Public Property AccountingPreferences As New AccountingPreferences
    End Class

    Public Class PreferencesQuery
        Public Function GetPreferences(conn As QBConnection, ByRef response As QBResponse) As Preferences
            Return Run(conn, response, Function(co) New Preferences With {.AccountingPreferences = New AccountingPreferences With {.ClosingDate = co.ClosingDate}})
        End Function
    End Class

End Namespace
