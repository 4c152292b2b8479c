Imports WooCommerceNET
Imports WooCommerceNET.WooCommerce.v3

''' <summary>
''' Queries a WooCommerce store's serial-numbers API over REST to check or activate a license key.
''' It returns the JSON reply parsed into an SNA_Response, or Nothing when the network is
''' unavailable or a call throws. Both public functions build the same query parameters, differing
''' in the request name and the extra activation fields, and share the key and secret constants.
''' SNA_Response, data and activation mirror the JSON fields that TinyJson fills.
''' </summary>
Module LicenseServer
    Private Const ck As String = "YOUR_CONSUMER_KEY"
    Private Const cs As String = "YOUR_CONSUMER_SECRET"
    ''' <summary>
    ''' Completes after ten seconds with an empty string, acting as the timeout branch in
    ''' Task.WhenAny.
    ''' </summary>
    Private Async Function Delay1Sec() As Task(Of String)
        Await Task.Delay(TimeSpan.FromSeconds(10))
        Return ""
    End Function
    Public Async Function Check(LicenseKey As String, ProductID As Integer) As Task(Of SNA_Response)
        ' Proceeds only when a network is reported and a ping to google.com succeeds; otherwise
        ' returns Nothing without contacting the store.
        If My.Computer.Network.IsAvailable = True AndAlso My.Computer.Network.Ping("google.com").ToString Then
            Try
                ' Forces TLS 1.2 for the HTTPS request to the store.
                Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
                Dim restAPI As RestAPI = New RestAPI("https://shop.example/wp-json/wc/v3", ck, cs, True)
                Dim Parameters As Dictionary(Of String, String) = New Dictionary(Of String, String)
                Parameters.Add("wc-api", "serial-numbers-api")
                Parameters.Add("request", "check")
                Parameters.Add("serial_key", LicenseKey)
                Parameters.Add("product_id", ProductID)
                Dim ResultStr As String = Await restAPI.GetRestful("", Parameters)

                Dim firstTask As Task(Of String) = Await Task.WhenAny({restAPI.GetRestful("", Parameters), Delay1Sec()})

                ' Parses ResultStr, the reply already awaited from the first request.
                Return TinyJson.JSONParser.FromJson(Of SNA_Response)(ResultStr)
            Catch ex As Exception
                ' Errors are shown in a message box here, whereas Activate writes them to the
                ' console.
                MessageBox.Show(ex.ToString)
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function
    Public Async Function Activate(LicenseKey As String, ProductID As Integer, Instance As String, Platform As String) As Task(Of SNA_Response)
        Try
            Dim restAPI As RestAPI = New RestAPI("https://shop.example/wp-json/wc/v3", ck, cs, True)
            Dim OrderManager As WCObject = New WCObject(restAPI)
            Dim Parameters As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Parameters.Add("wc-api", "serial-numbers-api")
            Parameters.Add("request", "activate")
            Parameters.Add("serial_key", LicenseKey)
            Parameters.Add("product_id", ProductID)
            Parameters.Add("instance", Instance)
            Parameters.Add("platform", Platform)
            ' Whichever task finishes first wins; if the delay wins, an empty string reaches the
            ' parser.
            Dim firstTask As Task(Of String) = Await Task.WhenAny({restAPI.GetRestful("", Parameters), Delay1Sec()})
            Dim ResultStr As String = Await firstTask
            Dim Result As SNA_Response = TinyJson.JSONParser.FromJson(Of SNA_Response)(ResultStr)
            Return Result
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            Return Nothing
        End Try
    End Function
End Module

Public Class SNA_Response
    ''' <summary>
    ''' Public fields are named to match the JSON keys of the API reply.
    ''' </summary>
    Public success As Boolean
    Public data As data
End Class
Public Class data
    Public code As String
    Public activation_limit As Integer
    Public activations_left As Integer
    Public activations As List(Of activation)
    Public status As String
End Class
Public Class activation
    Public instance As String
    Public platform As String
    Public activation_time As Date
End Class
