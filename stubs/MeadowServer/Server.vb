' Stand-in for the Meadow point-of-sale web API: serves the orders, returns, purchase orders and
' products of a JSON data file over HTTP on 127.0.0.1, checking the client key.
Imports System
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json.Linq

Namespace MeadowServer

    ''' <summary>
    ''' The data file holds clientKey, locations (Meadow IDs), orders, returns, purchaseOrders and
    ''' products. It is read on every request, so it can be rewritten while the server runs.
    ''' </summary>
    Public Class Server
        Private ReadOnly listener As New HttpListener
        Private ReadOnly dataFile As String

        Private Sub New(port As Integer, dataFile As String)
            Me.dataFile = dataFile
            listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        End Sub

        ''' <summary>
        ''' Starts listening on http://127.0.0.1:port/ and answers requests on a background thread.
        ''' </summary>
        Public Shared Function Start(port As Integer, dataFile As String) As Server
            Dim server As New Server(port, dataFile)
            server.listener.Start()
            Dim worker As New Thread(AddressOf server.Listen) With {.IsBackground = True}
            worker.Start()
            Return server
        End Function

        Public Sub [Stop]()
            listener.Close()
        End Sub

        Private Sub Listen()
            Do While listener.IsListening
                Dim context As HttpListenerContext
                Try
                    context = listener.GetContext()
                Catch ex As Exception
                    Exit Do
                End Try
                Dim status As Integer = 200
                Dim body As String
                Try
                    body = Answer(context.Request, status)
                Catch ex As Exception
                    status = 500
                    body = JValue.CreateString(ex.Message).ToString
                End Try
                Dim bytes = Encoding.UTF8.GetBytes(body)
                context.Response.StatusCode = status
                context.Response.ContentType = "application/json"
                context.Response.OutputStream.Write(bytes, 0, bytes.Length)
                context.Response.Close()
            Loop
        End Sub

        ''' <summary>
        ''' The JSON answer to one request: locations/{id}, products, orders/{id}, and orders,
        ''' returns, purchase-orders filtered to the UTC range from &lt;= time &lt; to.
        ''' </summary>
        Private Function Answer(request As HttpListenerRequest, ByRef status As Integer) As String
            Dim data = JObject.Parse(File.ReadAllText(dataFile))
            If request.Headers("Authorization") <> "Bearer " & CStr(data("clientKey")) Then
                status = 401
                Return """Unauthorized"""
            End If
            Dim parts = request.Url.AbsolutePath.Trim("/"c).Split("/"c)
            Dim fromUtc, toUtc As Date
            Date.TryParse(request.QueryString("from"), Nothing, Globalization.DateTimeStyles.AdjustToUniversal, fromUtc)
            Date.TryParse(request.QueryString("to"), Nothing, Globalization.DateTimeStyles.AdjustToUniversal, toUtc)
            Dim inRange = Function(item As JToken, field As String)
                              Dim t = item(field)
                              If t Is Nothing OrElse t.Type = JTokenType.Null Then Return False
                              Dim at = t.ToObject(Of Date).ToUniversalTime
                              Return at >= fromUtc AndAlso at < toUtc
                          End Function
            Dim found As JToken = Nothing
            Select Case parts(0)
                Case "locations"
                    If parts.Length = 2 AndAlso data("locations").Any(Function(x) CStr(x) = Uri.UnescapeDataString(parts(1))) Then
                        found = New JObject(New JProperty("id", Uri.UnescapeDataString(parts(1))))
                    End If
                Case "products"
                    found = data("products")
                Case "orders"
                    If parts.Length = 2 Then
                        found = data("orders").FirstOrDefault(Function(x) CStr(x("id")) = parts(1))
                    Else
                        Dim fulfilledOnly = request.QueryString("status") = "fulfilled"
                        found = New JArray(data("orders").Where(Function(x) inRange(x, "createdAt") AndAlso Not (fulfilledOnly AndAlso (x("fulfilledAt") Is Nothing OrElse x("fulfilledAt").Type = JTokenType.Null))))
                    End If
                Case "returns"
                    found = New JArray(data("returns").Where(Function(x) inRange(x, "createdAt")))
                Case "purchase-orders"
                    found = New JArray(data("purchaseOrders").Where(Function(x) inRange(x, "estimatedDeliveryDate")))
            End Select
            If found Is Nothing Then
                status = 404
                Return """Not Found"""
            End If
            Return found.ToString
        End Function
    End Class

    Module Program
        ''' <summary>
        ''' MeadowServer.exe port data.json
        ''' </summary>
        Sub Main(args As String())
            Server.Start(CInt(args(0)), args(1))
            Console.WriteLine("Meadow API stand-in listening on http://127.0.0.1:" & args(0) & "/ serving " & args(1))
            Thread.Sleep(Timeout.Infinite)
        End Sub
    End Module

End Namespace
