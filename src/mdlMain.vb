' Runs a fixed eight-phase scan on the UI thread, reporting each phase through WriteText and a
' progress bar. At the end it either schedules a restart or offers a web page, depending on
' whether any checked phase reported a change. Before each phase, ExecPos records a short position
' marker in memory and, unless noChanges is set, in the runInfo file at offset runPtr, so the
' phase in progress is recorded on disk. Helper functions hash files with MD5 and trim command
' lines down to an executable path. Two handlers turn unhandled exceptions into a crash report
' shown in frmCrash and then end the process.
Option Explicit On
Imports Microsoft.Win32
Imports System.Web
Imports System.ServiceProcess
Imports System.Threading
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

Module mdlMain
    Public VDB() As String, MD5DB() As String, HostsDB() As String
    ''' <summary>
    ''' When True, ExecPos writes nothing to runInfo and StartScan does not schedule the restart.
    ''' </summary>
    Public noChanges As Boolean
    ''' <summary>
    ''' ExecPos overwrites runInfo from byte offset runPtr each time it is called.
    ''' </summary>
    Public runInfo As FileStream, runPtr As Integer

    ''' <summary>
    ''' This is the ANSI kernel32 entry point; the volume serial number comes back through the ByRef
    ''' argument.
    ''' </summary>
    Public Declare Function GetVolumeInformation Lib "kernel32" Alias _
        "GetVolumeInformationA" (ByVal lpRootPathName As String, _
        ByVal lpVolumeNameBuffer As String, _
        ByVal nVolumeNameSize As Integer, _
        ByRef lpVolumeSerialNumber As Long, ByVal lpMaximumComponentLength As _
        Integer, ByVal lpFileSystemFlags As Integer, _
        ByVal lpFileSystemNameBuffer As String, _
        ByVal nFileSystemNameSize As Integer) As Integer

    'Common variables
    Public savePath As String, sysDir As String, winDir As String, programFilesDir As String, _
        tempFolder As String, sysDrv As String, _
        logDate As String, reportData As String, SerialNumber As String, currExecPos As String

    ''' <summary>
    ''' Phase k sets the progress bar to k/8 of 100. For example, phase 3 gives 37.5, which the
    ''' implicit conversion to the integer Value rounds to even, 38.
    ''' </summary>
    Public Const SCAN_PARTS As Integer = 8

    Public Sub StartScan()
        '***************************************************************
        'Purpose: This is the main routine to perform scan operations
        'Inputs: none
        'Outputs: none
        '***************************************************************
        Dim BootExitOK As Boolean, RegExitOK As Boolean, _
            AutoRunOK As Boolean, ServiceExitOK As Boolean, _
            FileExitOK As Boolean, HostsOK As Boolean, _
            RegScanOK As Boolean

        'Clear current detail text and AutoRuns
        frmMain.txtDetails.Text = ""
        ' Results of any previous run are cleared so that a second scan starts empty.
        mdlSmartScan.identifiedByMD5 = Nothing
        mdlSmartScan.removeAutoRuns = Nothing

        ExecPos("a")
        WriteText(0)

        'Smart scanning processes
        BootExitOK = SmartScanProcesses()
        frmMain.prgTotal.Value = (1 / SCAN_PARTS) * 100

        ' DoEvents after each phase lets the form repaint and respond, since the scan runs on the
        ' UI thread.
        Application.DoEvents()

        ExecPos("b")
        WriteText(10)

        'Smart scan registry
        RegExitOK = SmartScanRegistry()
        frmMain.prgTotal.Value = (2 / SCAN_PARTS) * 100
        Application.DoEvents()

        ExecPos("c")
        WriteText(15)

        AutoRunOK = SmartScanAutoRuns()
        frmMain.prgTotal.Value = (3 / SCAN_PARTS) * 100
        Application.DoEvents()

        ExecPos("d")

        ' The service scan is skipped when the major version is 6 or 7. ServiceExitOK then stays
        ' False and the phase counts as no change, but the progress update still runs so the bar
        ' stays in step.
        If (Environment.OSVersion.Version.Major <> 6) And (Environment.OSVersion.Version.Major <> 7) Then
            'Do "manual" checks
            WriteText(20)
            ServiceExitOK = ScanServices()
        End If
        frmMain.prgTotal.Value = (4 / SCAN_PARTS) * 100
        Application.DoEvents()

        ExecPos("e")

        WriteText(40)
        ' KillProcesses and ScanHosts return nothing that is checked here, so they do not affect
        ' the final outcome.
        KillProcesses()
        frmMain.prgTotal.Value = (5 / SCAN_PARTS) * 100
        Application.DoEvents()

        ExecPos("f")
        WriteText(55)
        FileExitOK = KillFiles()
        frmMain.prgTotal.Value = (6 / SCAN_PARTS) * 100
        Application.DoEvents()

        ExecPos("g")
        WriteText(70)
        RegScanOK = ScanRegistry()
        frmMain.prgTotal.Value = (7 / SCAN_PARTS) * 100
        Application.DoEvents()

        ExecPos("h")
        WriteText(80)
        ScanHosts()
        frmMain.prgTotal.Value = (8 / SCAN_PARTS) * 100
        Application.DoEvents()

        ExecPos("1")
        WriteText(105)

        Application.DoEvents()

        ' Any phase returning True counts as a change that calls for a restart.
        If (BootExitOK = True) Or (RegExitOK = True) Or (AutoRunOK = True) Or (ServiceExitOK = True) Or (RegScanOK = True) Or (FileExitOK = True) Then
            MsgBox(GetLangText(15))
            ExecPos("1a")
            Try
                If noChanges = False Then
                    ' The restart is scheduled with a 120-second delay through the system
                    ' shutdown.exe. It is skipped when noChanges is set, although the dialogue has
                    ' already been shown, and a launch failure only shows a message.
                    Process.Start(sysDir & "\shutdown.exe", "-r -t 120")
                End If
            Catch E1 As Exception
                MsgBox("Unable to initiate shutdown." & vbNewLine & "Please restart your computer")
            End Try
        Else
            MsgBox(GetLangText(20))
            ' The page is offered only when nothing was found; if the launch fails, a fallback
            ' message is shown instead of an error.
            If MsgBox(GetLangText(25), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ExecPos("1b")
                Try
                    Process.Start("http://go.vendor.example/?id=14")
                Catch E1 As Exception
                    MsgBox("Unable to launch website." & vbNewLine & "Please visit: https://account.live.com")
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' The whole file is read through ComputeHash, and the result is 32 uppercase hex characters,
    ''' two per byte (0x0A → "0A"). Any failure, such as a missing or locked file, returns "", so
    ''' callers must treat an empty result as "could not hash". The catch closes the stream if it
    ''' was opened.
    ''' </summary>
    Public Function MD5HashFile(ByRef FilePath As String) As String
        Dim m As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim fs As FileStream
        Dim res() As Byte
        Dim s As StringBuilder
        Dim i As Integer

        Try
            fs = New FileStream(FilePath, FileMode.Open, FileAccess.Read)
            res = m.ComputeHash(fs)
            fs.Close()

            s = New StringBuilder(res.Length * 2)
            For i = 0 To res.Length - 1
                s.Append(res(i).ToString("X2"))
            Next
            MD5HashFile = s.ToString()

        Catch E1 As Exception
            If fs IsNot Nothing Then fs.Close()
            MD5HashFile = ""
        End Try
    End Function

    ''' <summary>
    ''' Quotes are removed first. The string is then cut just after the first recognised extension
    ''' followed by a space, checked in the order exe, com, cmd, pif, cpl without regard to case, so
    ''' an exe match wins even if another extension comes earlier. The directory part is kept. For
    ''' example, C:\a\b.exe -k finds ".exe " at 7, found becomes 10 and Left keeps "C:\a\b.exe".
    ''' Without a match, including a bare path with no arguments, only the quotes are removed.
    ''' </summary>
    Public Function FileNameCleanUp(ByVal EXEName As String) As String
        '***************************************************************
        'Purpose: Clean up filename so that it is not
        'necessarily the full path
        'Inputs: EXEName - EXE File path statement
        'Outputs: EXE File name only
        '***************************************************************
        Dim found As Integer, tempPath As String

        tempPath = Replace(EXEName, Chr(34), Nothing)

        'Strip extra operators if necessary
        If InStr(1, tempPath, EXE_STRING & SPACE_CHAR, CompareMethod.Text) <> 0 Then
            found = InStr(1, tempPath, EXE_STRING & SPACE_CHAR, CompareMethod.Text) + 3
            tempPath = Left(tempPath, found)
        ElseIf InStr(1, tempPath, COM_STRING & SPACE_CHAR, CompareMethod.Text) <> 0 Then
            found = InStr(1, tempPath, COM_STRING & SPACE_CHAR, CompareMethod.Text) + 3
            tempPath = Left(tempPath, found)
        ElseIf InStr(1, tempPath, CMD_STRING & SPACE_CHAR, CompareMethod.Text) <> 0 Then
            found = InStr(1, tempPath, CMD_STRING & SPACE_CHAR, CompareMethod.Text) + 3
            tempPath = Left(tempPath, found)
        ElseIf InStr(1, tempPath, PIF_STRING & SPACE_CHAR, CompareMethod.Text) <> 0 Then
            found = InStr(1, tempPath, PIF_STRING & SPACE_CHAR, CompareMethod.Text) + 3
            tempPath = Left(tempPath, found)
        ElseIf InStr(1, tempPath, ".cpl" & SPACE_CHAR, CompareMethod.Text) <> 0 Then
            found = InStr(1, tempPath, ".cpl" & SPACE_CHAR, CompareMethod.Text) + 3
            tempPath = Left(tempPath, found)
        End If

        FileNameCleanUp = tempPath
    End Function

    ''' <summary>
    ''' Pos is kept in currExecPos. Unless noChanges is set, it also overwrites runInfo from runPtr
    ''' and truncates the file right after it, so the file holds only the latest marker. Len counts
    ''' characters, which equals the UTF-8 byte count only for ASCII markers like those StartScan
    ''' passes. Errors are swallowed, so a missing or closed stream does not stop the scan.
    ''' </summary>
    Public Sub ExecPos(ByRef Pos As String)
        '***************************************************************
        'Purpose: Monitors program's current position in case of error
        'Inputs: Pos - Hex code representing current position
        'Outputs: none
        '***************************************************************
        Dim encoder As New UTF8Encoding()

        currExecPos = Pos

        If noChanges <> True Then
            Try
                runInfo.Seek(runPtr, SeekOrigin.Begin)
                runInfo.Write(encoder.GetBytes(Pos), 0, Len(Pos))
                runInfo.Flush()
                runInfo.SetLength(runPtr + Len(Pos))
            Catch exp As Exception
                Application.DoEvents()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The signature matches AppDomain.UnhandledException, and the exception object is cast to
    ''' Exception. The report is built into reportData and frmCrash is shown modally; End then
    ''' terminates the application once the dialogue closes.
    ''' </summary>
    Public Sub MYExceptionHandler(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Dim error2 As Exception = CType(e.ExceptionObject, Exception)

        reportData = "Exception Information" & vbNewLine & _
                    "------------------------------------------------------------------------------" & vbNewLine & _
                    "Source     : " & error2.Source & vbNewLine & _
                    "Method     : " & error2.TargetSite.Name & vbNewLine & _
                    "Error      : " & error2.Message & vbNewLine & _
                    "Stack Trace: " & vbNewLine & error2.StackTrace & vbNewLine & _
                    "------------------------------------------------------------------------------"

        frmCrash.ShowDialog()
        End
    End Sub

    ''' <summary>
    ''' This builds the same report for Windows Forms thread exceptions, whose event arguments carry
    ''' the Exception directly, and then ends the application the same way.
    ''' </summary>
    Public Sub MYThreadHandler(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        Dim error2 As Exception = e.Exception

        reportData = "Exception Information" & vbNewLine & _
                    "------------------------------------------------------------------------------" & vbNewLine & _
                    "Source     : " & error2.Source & vbNewLine & _
                    "Method     : " & error2.TargetSite.Name & vbNewLine & _
                    "Error      : " & error2.Message & vbNewLine & _
                    "Stack Trace: " & vbNewLine & error2.StackTrace & vbNewLine & _
                    "------------------------------------------------------------------------------"

        frmCrash.ShowDialog()
        End
    End Sub
End Module
