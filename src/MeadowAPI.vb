Imports System.Net
Imports Newtonsoft.Json

Namespace Global.MeadowAPIHelper

    ''' <summary>
    ''' Client of the Meadow point-of-sale web API. Requests go to the normal or the sandbox base
    ''' URL from My.Settings, with the client key in the Authorization header. Answers are JSON;
    ''' money fields are integer cents.
    ''' </summary>
    Public Class MeadowAPI

        ''' <summary>
        ''' Sent as a bearer token in the Authorization header of every request GetJson makes.
        ''' </summary>
        Private ReadOnly clientKey As String
        ''' <summary>
        ''' Always ends with "/" once the constructor has run, so GetJson can append relative paths
        ''' such as "orders/5" without adding a separator.
        ''' </summary>
        Private ReadOnly baseURL As String

        ''' <summary>
        ''' Shared by every deserialization. With NullValueHandling.Ignore, a JSON null leaves the
        ''' property at its default instead of overwriting it, so list properties created with New
        ''' stay empty lists rather than becoming Nothing.
        ''' </summary>
        Private Shared ReadOnly jsonSettings As New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}

        Public Sub New(clientKey As String, isSandbox As Boolean)
            Me.clientKey = clientKey
            baseURL = If(isSandbox, Global.Meadow2QBD.My.Settings.MeadowSandboxAPIURL, Global.Meadow2QBD.My.Settings.MeadowAPIURL)
            ' A configured URL like ".../api" becomes ".../api/", so "products" is joined as
            ' ".../api/products" and not ".../apiproducts".
            If Not baseURL.EndsWith("/") Then baseURL &= "/"
        End Sub

        ''' <summary>
        ''' True when the server accepts the client key and knows the location (Meadow ID).
        ''' </summary>
        Public Function isValidMeadowAPIConnection(meadowId As String) As Boolean
            ' Any failure gives False, so a refused key, an unknown location, an unreachable
            ' server and an unreadable body all look the same to the caller.
            Try
                ' The body is parsed as Object only to force a full request. Escaping keeps an ID
                ' containing "/" or "?" inside a single path segment.
                GetJson(Of Object)("locations/" & Uri.EscapeDataString(meadowId))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function GetProducts() As List(Of Products.Product)
            Return GetJson(Of List(Of Products.Product))("products")
        End Function

        ''' <summary>
        ''' Fulfilled orders created on the days between the two dates (either order), days taken as
        ''' MeadowData takes them: local time shifted by adjustHours. The server answers with the
        ''' whole range at once, so page is not sent (every caller passes 0).
        ''' </summary>
        Public Function GetOrders(date1 As Date, date2 As Date, page As Integer, adjustHours As Integer) As List(Of Orders.Order)
            ' The status filter is fixed, so unfulfilled orders are never requested.
            Return GetJson(Of List(Of Orders.Order))("orders?status=fulfilled&" & RangeQuery(date1, date2, adjustHours))
        End Function

        Public Function GetOrderById(orderId As Integer) As Orders.Order
            ' An Integer needs no escaping in the path. A missing order surfaces as the status
            ' exception from GetJson, not as Nothing.
            Return GetJson(Of Orders.Order)("orders/" & orderId)
        End Function

        ''' <summary>
        ''' Returns created on the days between the two dates (either order).
        ''' </summary>
        Public Function GetReturns(date1 As Date, date2 As Date, adjustHours As Integer) As List(Of Returns.Return)
            Return GetJson(Of List(Of Returns.Return))("returns?" & RangeQuery(date1, date2, adjustHours))
        End Function

        ''' <summary>
        ''' Purchase orders whose estimated delivery falls on the days between the two dates.
        ''' </summary>
        Public Function GetPurchaseOrders(date1 As Date, date2 As Date, adjustHours As Integer) As List(Of PurchaseOrders.PurchaseOrder)
            Return GetJson(Of List(Of PurchaseOrders.PurchaseOrder))("purchase-orders?" & RangeQuery(date1, date2, adjustHours))
        End Function

        ''' <summary>
        ''' The UTC instants from the start of the first day to the start of the day after the last.
        ''' A day D holds the instants whose local time plus adjustHours falls on D.
        ''' </summary>
        Private Shared Function RangeQuery(date1 As Date, date2 As Date, adjustHours As Integer) As String
            ' The earlier date becomes the first day whichever argument holds it. Date drops the
            ' time of day, so equal dates give a one-day range.
            Dim firstDay = If(date1 < date2, date1, date2).Date
            Dim lastDay = If(date1 < date2, date2, date1).Date
            ' Shifting by -adjustHours before conversion moves the day's start. With adjustHours =
            ' 3, day D starts at 21:00 local on the day before D, then becomes UTC using the
            ' machine's time zone.
            Dim fromUtc = Date.SpecifyKind(firstDay.AddHours(-adjustHours), DateTimeKind.Local).ToUniversalTime
            ' The end is the exclusive start of the day after lastDay. For a one-day range with
            ' adjustHours = 3, it is 21:00 local on D, 24 hours after fromUtc unless a
            ' daylight-saving change falls between them.
            Dim toUtc = Date.SpecifyKind(lastDay.AddDays(1).AddHours(-adjustHours), DateTimeKind.Local).ToUniversalTime
            ' Both instants are already UTC, so the trailing Z is written as a literal. Escaping
            ' percent-encodes the colons so the values pass intact in the query string.
            Return "from=" & Uri.EscapeDataString(fromUtc.ToString("yyyy-MM-ddTHH:mm:ssZ")) & "&to=" & Uri.EscapeDataString(toUtc.ToString("yyyy-MM-ddTHH:mm:ssZ"))
        End Function

        ''' <summary>
        ''' Each call uses and disposes its own WebClient, so the instance keeps no connection state
        ''' between calls. Only WebException is translated below; a JSON parse error reaches the
        ''' caller unchanged.
        ''' </summary>
        Private Function GetJson(Of T)(path As String) As T
            Using client As New WebClient
                ' The response body is decoded as UTF-8, whatever the default encoding of
                ' WebClient.
                client.Encoding = System.Text.Encoding.UTF8
                client.Headers(HttpRequestHeader.Authorization) = "Bearer " & clientKey
                client.Headers(HttpRequestHeader.Accept) = "application/json"
                Try
                    ' DownloadString throws WebException on a non-success status, so only
                    ' successful bodies reach the deserializer.
                    Return JsonConvert.DeserializeObject(Of T)(client.DownloadString(baseURL & path), jsonSettings)
                Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse
                    Dim status = CType(ex.Response, HttpWebResponse).StatusCode
                    If status = HttpStatusCode.Unauthorized Then
                        ' A refused key gets its own message. The original exception is kept as
                        ' the inner exception.
                        Throw New Exception("Meadow API refused the client key (401 Unauthorized).", ex)
                    End If
                    ' Other statuses report both the number and the enum name, for example "(404
                    ' NotFound)", together with the relative path that failed.
                    Throw New Exception("Meadow API request " & path & " failed (" & CInt(status) & " " & status.ToString & ").", ex)
                Catch ex As WebException
                    Throw New Exception("Meadow API at " & baseURL & " could not be reached: " & ex.Message, ex)
                End Try
            End Using
        End Function

        ''' <summary>
        ''' Nested classes mirror the JSON shape. Only the properties declared here are read, and
        ''' any other fields in the answer are ignored.
        ''' </summary>
        Public Class Category
            Public Property name As String
        End Class

        Public Class Products
            Public Class Product
                ''' <summary>
                ''' Stays Nothing when the product has no primary category, so callers must check
                ''' before reading name.
                ''' </summary>
                Public Property primaryCategory As Category
            End Class
        End Class

        Public Class Orders
            Public Class Discount
                Public Property amountUsed As Integer
            End Class
            Public Class Adjustment
                Public Property amount As Integer
            End Class
            Public Class Credit
                Public Property amountUsed As Integer
            End Class
            Public Class LoyaltyRedemption
                Public Property amountUsed As Integer
            End Class
            Public Class Tax
                Public Property description As String
                Public Property rate As Decimal
                Public Property type As String
                Public Property included As Boolean
                Public Property amount As Integer
            End Class
            Public Class Payment
                Public Property name As String
                Public Property amount As Integer
                Public Property finalAmount As Integer
                Public Property fee As Integer
                Public Property feePercent As Decimal
                Public Property feeAmount As Integer
            End Class
            Public Class Lineitem
                Public Property id As Integer
                Public Property primaryCategory As Category
                ''' <summary>
                ''' Starts as an empty list, so a line item sent without discounts can be iterated
                ''' with no null check.
                ''' </summary>
                Public Property discounts As New List(Of Discount)
                Public Property quantity As Decimal
                Public Property unitPrice As Integer
                Public Property finalPrice As Integer
                ''' <summary>
                ''' The three cost fields stay strings exactly as received. Any arithmetic on them
                ''' needs a parse first.
                ''' </summary>
                Public Property packageLineCost As String
                Public Property productMovingAverageCostPerUnit As String
                Public Property optionMovingAverageCostPerUnit As String
            End Class
            Public Class Order
                Public Property id As Integer
                Public Property createdAt As DateTime
                ''' <summary>
                ''' Nullable so an order with no fulfillment time deserializes as Nothing, not as
                ''' DateTime.MinValue.
                ''' </summary>
                Public Property fulfilledAt As DateTime?
                Public Property isMedical As Boolean
                Public Property totalPrice As Integer
                Public Property netPrice As Integer
                Public Property customerGrandTotal As Integer
                Public Property discounts As New List(Of Discount)
                Public Property adjustments As New List(Of Adjustment)
                Public Property credits As New List(Of Credit)
                Public Property loyaltyRedemptions As New List(Of LoyaltyRedemption)
                ''' <summary>
                ''' Like the other lists on Order, it is empty rather than Nothing when the field is
                ''' absent or null.
                ''' </summary>
                Public Property lineItems As New List(Of Lineitem)
                Public Property payments As New List(Of Payment)
                Public Property taxes As New List(Of Tax)
            End Class
        End Class

        Public Class Returns
            Public Class ReturnLineItem
                Public Property orderLineItemId As Integer
                Public Property quantity As Decimal
            End Class
            ''' <summary>
            ''' Brackets are needed because Return is a Visual Basic keyword.
            ''' </summary>
            Public Class [Return]
                ''' <summary>
                ''' Declared Long, while orderId is Integer, matching Order.id.
                ''' </summary>
                Public Property id As Long
                Public Property orderId As Integer
                Public Property createdAt As DateTime
                Public Property refundType As String
                Public Property paymentTypeName As String
                Public Property refundInitial As Integer
                Public Property refundTotal As Integer
                Public Property creditsTotal As Integer
                Public Property adjustmentAmount As Integer
                Public Property loyaltyTotal As Integer
                Public Property lineItems As New List(Of ReturnLineItem)
                ''' <summary>
                ''' Reuses the order tax shape, so return taxes carry the same description, rate,
                ''' type, included and amount fields.
                ''' </summary>
                Public Property taxes As New List(Of Orders.Tax)
            End Class
        End Class

        Public Class PurchaseOrders
            Public Class Vendor
                Public Property name As String
            End Class
            Public Class LineItem
                Public Property createdAt As DateTime
                ''' <summary>
                ''' Reuses Products.Product, so primaryCategory is the only field read from the
                ''' nested product.
                ''' </summary>
                Public Property product As Products.Product
                Public Property subtotal As Integer
                Public Property amount As Decimal
                Public Property amountReceived As Decimal
                Public Property caExciseTotal As Integer
                Public Property costPerUnit As Decimal
                Public Property caExcisePerUnit As Decimal
            End Class
            Public Class PurchaseOrder
                Public Property id As Long
                Public Property createdAt As DateTime
                Public Property vendor As Vendor
                Public Property caExciseTotal As Integer
                Public Property shippingHandlingFee As Integer
                Public Property externalInvoiceNumber As String
                Public Property locationId As String
                ''' <summary>
                ''' Nothing when the purchase order has no estimated delivery date.
                ''' </summary>
                Public Property estimatedDeliveryDate As DateTime?
                Public Property lineItems As New List(Of LineItem)
            End Class
        End Class

    End Class

End Namespace
