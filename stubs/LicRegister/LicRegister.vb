' Stand-in for the state's security licence register web API, which can't be reached here: the
' three calls that frmLicChk makes, answered from a register file on HttpListener at 127.0.0.1.
' Start: mono LicRegister.exe PORT REGISTER_FILE API_KEY ENCODED_BASIC_KEY
' A register file line: licence number,licensee name,expiry date,status
Imports System.IO
Imports System.Net
Imports System.Web.Script.Serialization

Module LicRegister
    ''' <summary>The access tokens issued while running; no other token is accepted.</summary>
    Private ReadOnly tokens As New HashSet(Of String)
    Private ReadOnly json As New JavaScriptSerializer

    Sub Main(ByVal args() As String)
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("Listening on port " & args(0))
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Answer(ctx, File.ReadAllLines(args(1)).Select(Function(l) l.Split(","c)).ToArray, args(2), args(3))
            Catch ex As Exception
                ctx.Response.StatusCode = 400
            End Try
            ctx.Response.Close()
        Loop
    End Sub

    Private Sub Answer(ByVal ctx As HttpListenerContext, ByVal lics()() As String, ByVal strApiKey As String, ByVal strBasicKey As String)
        Dim req As HttpListenerRequest = ctx.Request
        Dim reply As Object
        If req.Url.AbsolutePath = "/oauth/client_credential/accesstoken" AndAlso req.QueryString("grant_type") = "client_credentials" Then
            If req.Headers("Authorization") = "Basic " & strBasicKey Then
                Dim token As String = Guid.NewGuid().ToString("N")
                tokens.Add(token)
                reply = New With {.access_token = token, .status = "approved"}
            Else
                reply = New With {.access_token = "", .status = "rejected"}
            End If
        ElseIf req.Headers("apikey") <> strApiKey OrElse Not tokens.Any(Function(t) req.Headers("Authorization") = "Bearer " & t) Then
            ctx.Response.StatusCode = 401
            Exit Sub
        ElseIf req.Url.AbsolutePath = "/securityregister/v1/verify" Then
            reply = (From l In lics Where l(0) = req.QueryString("licenceNumber")
                     Select New With {.licenceNumber = l(0), .status = l(3), .expiryDate = l(2)}).ToArray
        ElseIf req.Url.AbsolutePath = "/securityregister/v1/multisearch" AndAlso req.HttpMethod = "POST" Then
            Dim body = json.Deserialize(Of Dictionary(Of String, Object))(New StreamReader(req.InputStream).ReadToEnd)
            Dim asked() As String = CStr(body("licencenumber")).Split(","c)
            Dim boCurrentOnly As Boolean = CStr(body("returncurrentlicenceonly")) = "true"
            reply = New With {
                .licencedetails = (From l In lics Where asked.Contains(l(0)) AndAlso (Not boCurrentOnly OrElse l(3) = "Current")
                                   Select New With {.licenseename = l(1), .licencenumber = l(0), .enddate = l(2), .currentstatus = l(3)}).ToArray,
                .invalidlicencenumbers = String.Join(",", asked.Where(Function(n) Not lics.Any(Function(l) l(0) = n)))}
        Else
            ctx.Response.StatusCode = 404
            Exit Sub
        End If
        Dim bytReply() As Byte = Text.Encoding.UTF8.GetBytes(json.Serialize(reply))
        ctx.Response.ContentType = "application/json"
        ctx.Response.OutputStream.Write(bytReply, 0, bytReply.Length)
    End Sub
End Module
