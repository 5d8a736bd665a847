' Stand-in for the deployment web server, which is not part of this project.
' It serves a folder over HTTP on 127.0.0.1: GET and HEAD with Last-Modified and Content-Length,
' 404 for a missing file, optional Basic authentication (401), POST to ...Deployment_log.aspx kept
' in the "log" folder under the served folder (answer "ok"). Given a proxy port, it also answers there as an
' HTTP proxy for any host name, passing each request on to its own folder (counted in ProxyRequests).
' Start: LWebServer.exe <port> <folder> [<proxy port or 0> [<user> <password>]]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class WebServer
    Private ReadOnly Listener As New HttpListener
    Private ReadOnly Folder As String
    Private ReadOnly User As String
    Private ReadOnly Password As String
    Private ReadOnly Port As Integer
    Private ReadOnly ProxyListener As TcpListener = Nothing
    Public ProxyRequests As Integer = 0

    Public Sub New(ByVal port As Integer, ByVal folder As String, Optional ByVal user As String = Nothing, Optional ByVal password As String = Nothing, Optional ByVal proxyPort As Integer = 0)
        Me.Port = port
        If proxyPort <> 0 Then ProxyListener = New TcpListener(IPAddress.Loopback, proxyPort)
        Me.Folder = Path.GetFullPath(folder)
        Me.User = user
        Me.Password = password
        Listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
    End Sub

    Public ReadOnly Property LogFolder() As String
        Get
            Return Path.Combine(Folder, "log")
        End Get
    End Property

    Public Shared Sub Main(ByVal args As String())
        Dim server As New WebServer(Integer.Parse(args(0)), args(1), If(args.Length > 4, args(3), Nothing), If(args.Length > 4, args(4), Nothing), If(args.Length > 2, Integer.Parse(args(2)), 0))
        server.Start()
        Console.WriteLine("Serving " & server.Folder & " on http://127.0.0.1:" & args(0) & "/")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub Start()
        Listener.Start()
        Dim loopThread As New Thread(AddressOf Accept)
        loopThread.IsBackground = True
        loopThread.Start()
        If ProxyListener IsNot Nothing Then
            ProxyListener.Start()
            Dim proxyThread As New Thread(AddressOf ProxyAccept)
            proxyThread.IsBackground = True
            proxyThread.Start()
        End If
    End Sub

    Public Sub [Stop]()
        Listener.Close()
        If ProxyListener IsNot Nothing Then ProxyListener.Stop()
    End Sub

    Private Sub ProxyAccept()
        While True
            Try
                ThreadPool.QueueUserWorkItem(Sub(c) Forward(DirectCast(c, TcpClient)), ProxyListener.AcceptTcpClient())
            Catch ex As Exception
                Exit While
            End Try
        End While
    End Sub

    ' Sends one request for an absolute URL on to this server's own port with the path alone, and the answer back
    Private Sub Forward(ByVal client As TcpClient)
        Dim latin1 As Encoding = Encoding.GetEncoding(28591)
        Try
            Using upstream As New TcpClient("127.0.0.1", Port)
                Dim fromClient As NetworkStream = client.GetStream()
                Dim head As New StringBuilder
                While Not head.ToString().EndsWith(vbCrLf & vbCrLf)
                    Dim value As Integer = fromClient.ReadByte()
                    If value < 0 Then Return
                    head.Append(ChrW(value))
                End While
                Dim lines As String() = head.ToString().Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim requestLine As String() = lines(0).Split(" "c)
                Interlocked.Increment(ProxyRequests)
                Dim request As New StringBuilder(requestLine(0) & " " & New Uri(requestLine(1)).PathAndQuery & " HTTP/1.1" & vbCrLf & "Host: 127.0.0.1:" & Port & vbCrLf & "Connection: close" & vbCrLf)
                For Each line As String In lines.Skip(1)
                    Dim name As String = line.Split(":"c)(0).ToLower()
                    If name <> "host" AndAlso name <> "connection" AndAlso name <> "proxy-connection" Then request.Append(line & vbCrLf)
                Next
                Dim toServer As NetworkStream = upstream.GetStream()
                Dim requestHead As Byte() = latin1.GetBytes(request.ToString() & vbCrLf)
                toServer.Write(requestHead, 0, requestHead.Length)
                ThreadPool.QueueUserWorkItem(Sub(s)
                                                 Try
                                                     fromClient.CopyTo(toServer)
                                                 Catch ex As Exception
                                                 End Try
                                             End Sub)
                toServer.CopyTo(fromClient)
            End Using
        Catch ex As Exception
        Finally
            client.Close()
        End Try
    End Sub

    Private Sub Accept()
        While Listener.IsListening
            Try
                Dim context As HttpListenerContext = Listener.GetContext()
                ThreadPool.QueueUserWorkItem(Sub(c) Answer(DirectCast(c, HttpListenerContext)), context)
            Catch ex As Exception
                Exit While
            End Try
        End While
    End Sub

    Private Sub Answer(ByVal context As HttpListenerContext)
        Dim request As HttpListenerRequest = context.Request
        Dim response As HttpListenerResponse = context.Response
        Try
            If User IsNot Nothing AndAlso request.Headers("Authorization") <> "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(User & ":" & Password)) Then
                response.StatusCode = 401
                response.AddHeader("WWW-Authenticate", "Basic realm=""lcm""")
                Return
            End If
            Dim localPath As String = Path.Combine(Folder, Uri.UnescapeDataString(request.Url.AbsolutePath).TrimStart("/"c).Replace("/", Path.DirectorySeparatorChar))
            If request.HttpMethod = "POST" AndAlso localPath.EndsWith("Deployment_log.aspx") Then
                SaveLog(request)
                Dim answerBytes As Byte() = Encoding.UTF8.GetBytes("ok")
                response.OutputStream.Write(answerBytes, 0, answerBytes.Length)
            ElseIf Not File.Exists(localPath) Then
                response.StatusCode = 404
            Else
                response.AddHeader("Last-Modified", File.GetLastWriteTimeUtc(localPath).ToString("R"))
                Dim body As Byte() = File.ReadAllBytes(localPath)
                response.ContentLength64 = body.Length
                If request.HttpMethod <> "HEAD" Then
                    response.OutputStream.Write(body, 0, body.Length)
                End If
            End If
        Catch ex As Exception
            response.StatusCode = 500
        Finally
            response.Close()
        End Try
    End Sub

    ' Keeps each part of a multipart form in the log folder: a file under its own name, a field in <name>.log
    Private Sub SaveLog(ByVal request As HttpListenerRequest)
        Dim body As String = New StreamReader(request.InputStream, Encoding.UTF8).ReadToEnd()
        Dim boundary As String = "--" & request.ContentType.Substring(request.ContentType.IndexOf("boundary=") + 9)
        Directory.CreateDirectory(LogFolder)
        For Each part As String In body.Split(New String() {boundary}, StringSplitOptions.None)
            Dim headEnd As Integer = part.IndexOf(vbCrLf & vbCrLf)
            If headEnd < 0 Then Continue For
            Dim head As String = part.Substring(0, headEnd)
            Dim content As String = part.Substring(headEnd + 4)
            If content.EndsWith(vbCrLf) Then content = content.Substring(0, content.Length - 2)
            Dim fileName As String = HeadValue(head, "filename")
            If fileName = "" Then fileName = HeadValue(head, "name") & ".log"
            File.WriteAllText(Path.Combine(LogFolder, Path.GetFileName(fileName)), content, Encoding.UTF8)
        Next
    End Sub

    Private Shared Function HeadValue(ByVal head As String, ByVal key As String) As String
        Dim start As Integer = head.IndexOf(" " & key & "=""")
        If start < 0 Then Return ""
        start += key.Length + 3
        Return head.Substring(start, head.IndexOf("""", start) - start)
    End Function
End Class
