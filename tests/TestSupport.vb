Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading

<Assembly: Apartment(ApartmentState.STA)>

''' <summary>
''' Points the program's web requests at the vendor server stand-in's port, through http_proxy,
''' before any request is made, and trusts the stand-in's self-signed certificate in this process.
''' </summary>
<SetUpFixture>
Public Class TestSetup
    <OneTimeSetUp>
    Public Sub UseStandInServer()
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & ServerPort)
        ServicePointManager.ServerCertificateValidationCallback =
            Function(sender, certificate, chain, errors) errors = SslPolicyErrors.None OrElse
                certificate.GetCertHashString() = New X509Certificate2(Path.Combine(ServerFolder, "vendorserver.crt")).GetCertHashString()
    End Sub
End Class

Friend Module TestSupport
    Public Const ServerPort As Integer = 18080
    Public ReadOnly ServerFolder As String = Path.Combine(Path.GetTempPath(), "mvrserver")
    Public Const EICAR As String = "X5O!P%@AP[4\PZX54(P^)7CC)7}$EICAR-STANDARD-ANTIVIRUS-TEST-FILE!$H+H*"
    ''' <summary>Stand-in Windows folders live under this backslash path (MONO_IOMAP=all).</summary>
    Public Const Root As String = "\tmp\mvrtest"
    Private loadedDBs()() As String

    ''' <summary>
    ''' The main window after the start's loading, with the databases as that loading left them.
    ''' </summary>
    Function Loaded() As frmMain
        Dim f As frmMain = MSN_Virus_Remover.My.MyProject.Forms.frmMain
        If loadedDBs Is Nothing Then
            f.Show()
            Pump(Function() f.cmdStart.Enabled)
            loadedDBs = {VDB.Clone(), MD5DB.Clone(), HostsDB.Clone()}
        End If
        VDB = loadedDBs(0).Clone()
        MD5DB = loadedDBs(1).Clone()
        HostsDB = loadedDBs(2).Clone()
        Return f
    End Function

    Sub Pump(ByVal done As Func(Of Boolean))
        Dim limit As Date = Now.AddSeconds(60)
        Do Until done() OrElse Now > limit
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Runs action while a timer answers every modal box with result. Returns the main window's
    ''' status line as it stood at each box.
    ''' </summary>
    Function Answering(ByVal result As DialogResult, ByVal action As Action) As List(Of String)
        Dim seen As New List(Of String)
        Dim boxCloser As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler boxCloser.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                           If box.Modal AndAlso box.DialogResult = DialogResult.None Then
                                               seen.Add(MSN_Virus_Remover.My.MyProject.Forms.frmMain.lblStatus.Text)
                                               box.DialogResult = result
                                           End If
                                       Next
                                   End Sub
        boxCloser.Start()
        Try
            action()
        Finally
            boxCloser.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>
    ''' Sets the globals as cmdStart_Click sets them, over empty stand-in Windows folders, with
    ''' English loaded and both logs open in savePath.
    ''' </summary>
    Sub PrepareScan()
        Loaded()
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
        sysDir = Root & "\windows\system32"
        winDir = Root & "\windows"
        sysDrv = Root & "\"
        tempFolder = Root & "\temp\"
        programFilesDir = Root & "\program files"
        savePath = Root & "\logs\"
        Directory.CreateDirectory(sysDir & "\drivers\etc")
        Directory.CreateDirectory(tempFolder)
        Directory.CreateDirectory(programFilesDir)
        Directory.CreateDirectory(savePath)
        noChanges = False
        identifiedByMD5 = Nothing
        removeAutoRuns = Nothing
        ChangeLanguage("English")
        PrepEng()
        logEN = New StreamWriter(savePath & "log (EN).txt") With {.AutoFlush = True}
        logLang = New StreamWriter(savePath & "log.txt") With {.AutoFlush = True}
    End Sub

    Function ReadLog() As String
        logEN.Flush()
        Using reader As New StreamReader(New FileStream(savePath & "log (EN).txt", FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return reader.ReadToEnd()
        End Using
    End Function
End Module
