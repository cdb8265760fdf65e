Imports System.Net.Sockets
Imports System.Reflection

''' <summary>
''' The update check and the crash report, through the vendor server stand-in in stubs/.
''' </summary>
<TestFixture>
Public Class VendorServerTests
    ''' <summary>
    ''' Four hashes not in the loaded MD5DB. The served list mixes them with one already known, so
    ''' exactly four must be added.
    ''' </summary>
    Private Const NEW_MD5_1 As String = "0123456789ABCDEF0123456789ABCDEF"
    Private Const NEW_MD5_2 As String = "FEDCBA9876543210FEDCBA9876543210"
    Private Const NEW_MD5_3 As String = "89ABCDEF0123456789ABCDEF01234567"
    Private Const NEW_MD5_4 As String = "ABCDEF0123456789ABCDEF0123456789"
    Private server As Process
    Private reports As String

    Private Sub StartServer(ByVal version As String)
        Dim dir As String = ServerFolder
        Directory.CreateDirectory(dir)
        ' The known hash sits between the new ones, so a duplicate must be skipped rather than
        ' counted.
        File.WriteAllLines(Path.Combine(dir, "icerat.txt"), {NEW_MD5_1, "44D88612FEA8A8F36DE82E1278ABB02F", NEW_MD5_2, NEW_MD5_3, NEW_MD5_4})
        reports = Path.Combine(dir, "reports.txt")
        File.Delete(reports)
        Dim exe As String = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../stubs/VendorServer/bin/Debug/net48/VendorServer.exe"))
        ' The arguments are port, version to report, database version, hash list and report file.
        ' 7.31 is the same database version the loaded program shows.
        server = Process.Start("mono", """" & exe & """ " & ServerPort & " " & version & " 7.31 """ & Path.Combine(dir, "icerat.txt") & """ """ & reports & """")
        ' Returns once a TCP connect succeeds, or when Pump's 60-second limit runs out.
        Pump(Function() Listening())
    End Sub

    ''' <summary>
    ''' Only tries to connect, and the connection is closed at once.
    ''' </summary>
    Private Shared Function Listening() As Boolean
        Try
            Using client As New TcpClient("127.0.0.1", ServerPort)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    <TearDown>
    Public Sub StopServer()
        ' Each test leaves no server running, which the server-down test relies on.
        If server IsNot Nothing AndAlso Not server.HasExited Then server.Kill()
        server = Nothing
    End Sub

    Private Shared Sub CheckUpdates(ByVal f As frmMain)
        ' CheckUpdates is a private instance method of frmMain, so it is called through
        ' reflection.
        GetType(frmMain).GetMethod("CheckUpdates", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
    End Sub

    <Test>
    Public Sub NewerVersionIsReportedAndNewICERATDetectionsAreAdded()
        Dim f As frmMain = Loaded()
        Dim known As Integer = MD5DB.Length
        ' Version 99 is reported as newer, so the program should raise its out-of-date box.
        StartServer("99")

        ' The box is answered No, and the status line is recorded as it stood when the box
        ' appeared.
        Dim statusAtBox As List(Of String) = Answering(DialogResult.No, Sub() CheckUpdates(f))

        Assert.That(statusAtBox, [Is].EqualTo({"MSN Virus Remover is out of date!"}))
        ' The status counts only the four new hashes. MD5DB must grow by exactly four, stay sorted
        ' and hold no empty slots.
        Assert.That(f.lblStatus.Text, [Is].EqualTo("Success. 4 ICERAT detections added!"))
        Assert.That(MD5DB, [Is].SupersetOf({NEW_MD5_1, NEW_MD5_2, NEW_MD5_3, NEW_MD5_4}).And.Ordered.And.None.Null)
        Assert.That(MD5DB, Has.Length.EqualTo(known + 4))
    End Sub

    <Test>
    Public Sub UpdateCheckFailsWithTheServerDown()
        Dim f As frmMain = Loaded()

        ' No server is started here, so the proxy port refuses the connection and the failure must
        ' show in the status line.
        CheckUpdates(f)

        Assert.That(f.lblStatus.Text, [Is].EqualTo("ICERAT update check failed"))
    End Sub

    <Test>
    Public Sub CrashReportArrivesDecoded()
        Loaded()
        StartServer("1")
        ' The CRLF in reportData must arrive as <br> in the stored report.
        reportData = "Exception Information" & vbCrLf & "Error      : test failure"
        currExecPos = "g"
        Dim crash As New frmCrash()
        crash.Show()
        crash.chkEmail.Checked = True
        crash.txtEmail.Text = "user@example.org"

        crash.cmdSend.PerformClick()

        Dim report As String = File.ReadAllText(reports)
        Assert.That(report, Does.Contain("Email: user@example.org"))
        Assert.That(report, Does.Contain("Exception Information<br>Error      : test failure"))
        Assert.That(report, Does.Contain("EPos: g"))
        ' Sending the report must also close and dispose the crash form.
        Assert.That(crash.IsDisposed, [Is].True)
    End Sub
End Class
