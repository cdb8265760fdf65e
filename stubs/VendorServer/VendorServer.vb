' Stand-in for the vendor's web server, which cannot be reached here. It listens on 127.0.0.1 and
' serves the update check, the ICERAT list and the crash report. The program reaches it through
' the http_proxy environment variable, so requests arrive with absolute URLs.
'
' Usage: mono VendorServer.exe <port> <version> <vdb version> <md5 list file> <report file>
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Web

Module VendorServer

    Sub Main(ByVal args() As String)
        If args.Length < 5 Then
            Console.Error.WriteLine("Usage: VendorServer.exe <port> <version> <vdb version> <md5 list file> <report file>")
            Environment.Exit(2)
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("Listening on 127.0.0.1:" & args(0))
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Serve(client.GetStream(), args)
                Catch ex As Exception
                    Console.Error.WriteLine(ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Private Sub Serve(ByVal stream As NetworkStream, ByVal args() As String)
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

        Select Case New Uri(New Uri("http://localhost/"), requestLine.Split(" "c)(1)).AbsolutePath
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

    Private Sub Send(ByVal stream As NetworkStream, ByVal text As String)
        Dim bytes() As Byte = Encoding.ASCII.GetBytes(text)
        stream.Write(bytes, 0, bytes.Length)
    End Sub

    Private Function FromBase64(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return Encoding.UTF8.GetString(Convert.FromBase64String(value))
    End Function
End Module
