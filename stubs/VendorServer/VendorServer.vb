' Stand-in for the vendor's web server, which cannot be reached here. It listens on 127.0.0.1 and
' serves the update check, the ICERAT list and the crash report. The program reaches it through
' the http_proxy environment variable, so https requests arrive as CONNECT tunnels. The TLS in
' them uses a self-signed certificate for the vendor's host names, which openssl makes on the
' first start as vendorserver.crt (and .key, .pfx) in the report file's folder.
'
' Usage: mono VendorServer.exe <port> <version> <vdb version> <md5 list file> <report file>
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Web

Module VendorServer

    Sub Main(ByVal args() As String)
        If args.Length < 5 Then
            Console.Error.WriteLine("Usage: VendorServer.exe <port> <version> <vdb version> <md5 list file> <report file>")
            Environment.Exit(2)
        End If
        Dim certificate As X509Certificate2 = LoadCertificate(Path.GetDirectoryName(Path.GetFullPath(args(4))))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("Listening on 127.0.0.1:" & args(0))
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Serve(client.GetStream(), args, certificate)
                Catch ex As Exception
                    Console.Error.WriteLine(ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Private Sub Serve(ByVal stream As Stream, ByVal args() As String, ByVal certificate As X509Certificate2)
        Dim reader As New StreamReader(stream, Encoding.ASCII)
        Dim requestLine As String = reader.ReadLine()
        Dim header As String, contentLength As Integer, body As New StringBuilder
        Dim status As String = "200 OK", text As String

        header = reader.ReadLine()
        Do While header <> ""
            If header.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase) Then contentLength = CInt(header.Substring(15).Trim())
            If header.Equals("Expect: 100-continue", StringComparison.OrdinalIgnoreCase) Then Send(stream, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
            header = reader.ReadLine()
        Loop
        Dim buffer(1023) As Char, count As Integer
        Do While body.Length < contentLength
            count = reader.Read(buffer, 0, Math.Min(buffer.Length, contentLength - body.Length))
            If count = 0 Then Exit Do
            body.Append(buffer, 0, count)
        Loop
        If requestLine.StartsWith("CONNECT ") Then
            Send(stream, "HTTP/1.1 200 Connection established" & vbCrLf & vbCrLf)
            Dim tls As New SslStream(stream)
            tls.AuthenticateAsServer(certificate)
            Serve(tls, args, certificate)
            Return
        End If

        ' Only https is served: a request sent in plain through the proxy carries an http URL.
        Dim target As New Uri(New Uri("https://localhost/"), requestLine.Split(" "c)(1))
        Select Case If(target.Scheme = "https", target.AbsolutePath, "")
            Case "/app/checkupdates.php"
                text = "Version: " & args(1) & vbCrLf & "VDB: " & args(2) & vbCrLf
            Case "/app/icerat/updates.php"
                'One MD5 per CRLF-ended line, the list closed by CR CR LF
                text = ""
                For Each line As String In File.ReadAllLines(args(3))
                    If line.Trim() <> "" Then text = text & line.Trim().ToUpperInvariant() & vbCrLf
                Next
                text = text & vbCr & vbCrLf
            Case "/app/cra/crashanalysis.php"
                Dim form As Specialized.NameValueCollection = HttpUtility.ParseQueryString(body.ToString())
                File.AppendAllText(args(4), "Email: " & FromBase64(form("Email")) & vbCrLf & _
                    "VID: " & form("VID") & vbCrLf & "Ver: " & form("Ver") & vbCrLf & "EPos: " & form("EPos") & vbCrLf & _
                    "Data: " & FromBase64(form("Data")) & vbCrLf & vbCrLf)
                text = "OK"
            Case Else
                status = "404 Not Found"
                text = "Not found"
        End Select

        Dim content() As Byte = Encoding.UTF8.GetBytes(text)
        Send(stream, "HTTP/1.1 " & status & vbCrLf & "Content-Type: text/plain" & vbCrLf & _
            "Content-Length: " & content.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(content, 0, content.Length)
    End Sub

    Private Sub Send(ByVal stream As Stream, ByVal text As String)
        Dim bytes() As Byte = Encoding.ASCII.GetBytes(text)
        stream.Write(bytes, 0, bytes.Length)
    End Sub

    Private Function LoadCertificate(ByVal folder As String) As X509Certificate2
        Dim name As String = Path.Combine(folder, "vendorserver")
        If Not File.Exists(name & ".pfx") Then
            OpenSsl("req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=www.toolsite.example" & _
                " -addext subjectAltName=DNS:www.toolsite.example,DNS:www.toolvendor.example" & _
                " -keyout """ & name & ".key"" -out """ & name & ".crt""")
            OpenSsl("pkcs12 -export -passout pass: -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1" & _
                " -inkey """ & name & ".key"" -in """ & name & ".crt"" -out """ & name & ".pfx""")
        End If
        Return New X509Certificate2(name & ".pfx", "")
    End Function

    Private Sub OpenSsl(ByVal arguments As String)
        Using run As Process = Process.Start(New ProcessStartInfo("openssl", arguments) With {.UseShellExecute = False})
            run.WaitForExit()
            If run.ExitCode <> 0 Then Throw New IOException("openssl " & arguments & " failed")
        End Using
    End Sub

    Private Function FromBase64(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return Encoding.UTF8.GetString(Convert.FromBase64String(value))
    End Function
End Module
