Imports System.IO
Imports System.Net
Imports Microsoft.Win32

''' <summary>
''' Main window. It loads the signature lists at startup and checks for updates. It lets the user
''' pick a language, then runs the scan with its log files, locking the controls while work is under
''' way.
''' </summary>
Public Class frmMain
    ''' <summary>
    ''' loaded becomes True only at the end of tmrPrep_Tick, so language changes made before then
    ''' are not forwarded. disallowTerm is the value FormClosing copies into e.Cancel.
    ''' </summary>
    Private loaded, disallowTerm As Boolean
    Private Const APP_VER_URL As String = "https://www.toolsite.example/app/checkupdates.php"
    Private Const ICERAT_URL As String = "https://www.toolsite.example/app/icerat/updates.php"
    ''' <summary>
    ''' Shown in the title bar, written to the crash record and log headers, and compared against
    ''' the server's VDB number in CheckUpdates.
    ''' </summary>
    Public Const VDB_VER As Double = 7.31
    ''' <summary>
    ''' Length of the space-filled buffers handed to GetVolumeInformation in cmdStart_Click.
    ''' </summary>
    Private Const MAX_PATH As Integer = 260


    ''' <summary>
    ''' GUI_Disable sets disallowTerm during startup and scanning, and while it is True every close
    ''' request is cancelled. The window cannot close until GUI_Enable clears it.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = disallowTerm
    End Sub


    ''' <summary>
    ''' Swallowing every typed character keeps the combo text equal to one of the listed names that
    ''' cmbLanguages_SelectedIndexChanged knows how to map.
    ''' </summary>
    Private Sub cmbLanguages_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbLanguages.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Called before any long job. Besides greying the buttons, it blocks closing and stops the
    ''' colour timer, which would otherwise keep repainting the Start border over the grey.
    ''' </summary>
    Private Sub GUI_Disable()
        disallowTerm = True
        tmrColourShift.Enabled = False
        cmdStart.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(172, 168, 153)
        cmdStart.ForeColor = System.Drawing.Color.FromArgb(172, 168, 153)
        cmdStart.BackColor = System.Drawing.Color.FromArgb(172, 168, 153)
        cmdStart.Enabled = False
        cmdClose.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(172, 168, 153)
        cmdClose.ForeColor = System.Drawing.Color.FromArgb(172, 168, 153)
        cmdClose.BackColor = System.Drawing.Color.FromArgb(172, 168, 153)
        cmdClose.Enabled = False
        cmbLanguages.Enabled = False
        chckNoChanges.Enabled = False
    End Sub

    ''' <summary>
    ''' Reverse of GUI_Disable. Restarting tmrColourShift resumes the cycle where it stopped,
    ''' because its static values survive between ticks.
    ''' </summary>
    Private Sub GUI_Enable()
        disallowTerm = False
        cmdStart.FlatAppearance.BorderColor = System.Drawing.Color.White
        cmdStart.ForeColor = System.Drawing.Color.FromArgb(65, 173, 7)
        cmdStart.BackColor = System.Drawing.Color.Black
        cmdStart.Enabled = True
        tmrColourShift.Enabled = True
        cmdClose.FlatAppearance.BorderColor = System.Drawing.Color.White
        cmdClose.ForeColor = System.Drawing.Color.White
        cmdClose.BackColor = System.Drawing.Color.Black
        cmdClose.Enabled = True
        cmbLanguages.Enabled = True
        chckNoChanges.Enabled = True
    End Sub

    ''' <summary>
    ''' Cycles the Start button border around the colour wheel (red, yellow, green, cyan, blue,
    ''' magenta and back to red), one step of 5 per tick. The static variables keep the phase and
    ''' the three channels between ticks. They start at 0, so the first tick gives red 255, green 5.
    ''' </summary>
    Private Sub tmrColourShift_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrColourShift.Tick
        Static iColourShiftState As Byte, iRed As Integer, iBlue As Integer, iGreen As Integer
        ' When a phase ends, Continue Do re-runs the Select with the new phase in the same tick,
        ' so that tick still yields a colour step. Otherwise Exit Do leaves after one pass.
        Do
            Select Case iColourShiftState
                Case Is = 0
                    iRed = 255
                    ' Steps of 5 from 0 reach 255 exactly after 51 ticks (51 x 5 = 255), and the
                    ' falling phases reach 0 just as exactly. Each channel therefore stays within
                    ' the Byte range used at the end.
                    iGreen = iGreen + 5
                    If iGreen >= 255 Then
                        iColourShiftState = 1
                        Continue Do
                    Else
                        iBlue = 0
                    End If
                Case Is = 1
                    iGreen = 255
                    iRed = iRed - 5
                    If iRed <= 0 Then
                        iColourShiftState = 2
                        Continue Do
                    Else
                        iBlue = 0
                    End If
                Case Is = 2
                    iBlue = iBlue + 5
                    If iBlue >= 255 Then
                        iColourShiftState = 3
                        Continue Do
                    Else
                        iRed = 0
                    End If
                Case Is = 3
                    iBlue = 255
                    iGreen = iGreen - 5
                    If iGreen <= 0 Then
                        iColourShiftState = 4
                        Continue Do
                    Else
                        iRed = 0
                    End If
                Case Is = 4
                    iBlue = 255
                    iRed = iRed + 5
                    If iRed >= 255 Then
                        iColourShiftState = 5
                        Continue Do
                    Else
                        iGreen = 0
                    End If
                Case Is = 5
                    iRed = 255
                    iBlue = iBlue - 5
                    If iBlue <= 0 Then
                        iColourShiftState = 0
                        Continue Do
                    Else
                        iGreen = 0
                    End If
            End Select
            Exit Do
        Loop
        cmdStart.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(255, Byte), CType(iRed, Byte), CType(iGreen, Byte), CType(iBlue, Byte))
    End Sub


    ''' <summary>
    ''' Runs a full scan. It records system paths and the volume serial in mdlMain, opens the crash
    ''' record and log files, calls StartScan, then closes the files and unlocks the form. Both
    ''' exits after GUI_Disable call GUI_Enable.
    ''' </summary>
    Private Sub cmdStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Dim dlgSaveLoc As New FolderBrowserDialog()
        Dim currDomain As System.AppDomain = System.AppDomain.CurrentDomain
        Dim utfConvert As New System.Text.UTF8Encoding
        Dim appVer As Double
        Dim sysSerial As Long
        Dim i1, i2 As Long

        Dim sBuf As String = New String(Chr(32), MAX_PATH)
        Dim sName As String = New String(Chr(32), MAX_PATH)


        GUI_Disable()

        ' When set, the crash record below is not created and the later runInfo close is skipped.
        If chckNoChanges.Checked = True Then noChanges = True

        mdlMain.sysDir = LCase$(Environment.SystemDirectory)
        ' With a system directory of c:\windows\system32, this gives sysDrv "c:\" and, from the
        ' first two path parts, winDir "c:\windows".
        mdlMain.sysDrv = LCase$(sysDir.Substring(0, 3))
        Dim arrSysDir() As String
        arrSysDir = Split(sysDir, "\")
        mdlMain.winDir = LCase$(arrSysDir(0) & "\" & arrSysDir(1))

        mdlMain.tempFolder = LCase$(System.IO.Path.GetTempPath)
        mdlMain.programFilesDir = LCase$(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles))

        appVer = Val(Application.ProductVersion)

        'Grab some values used every so often
        GetVolumeInformation(sysDrv, sBuf, MAX_PATH, sysSerial, i1, i2, sName, MAX_PATH)
        ' The serial is stored as hexadecimal text, for example 305419896 becomes "12345678".
        SerialNumber = Hex$(sysSerial)

        'Add my generic exception handler for any unhandled exceptions, once however often START is clicked
        RemoveHandler currDomain.UnhandledException, AddressOf MYExceptionHandler
        RemoveHandler Application.ThreadException, AddressOf MYThreadHandler
        AddHandler currDomain.UnhandledException, New UnhandledExceptionEventHandler(AddressOf MYExceptionHandler)
        AddHandler Application.ThreadException, New System.Threading.ThreadExceptionEventHandler(AddressOf MYThreadHandler)

        'Create stream for crash notifications
        If noChanges = False Then
            Try
                ' FileMode.Create empties any earlier record. FileShare.Read lets other processes
                ' read the file while the scan holds it open.
                runInfo = New FileStream(tempFolder & "MVR.rec", FileMode.Create, FileAccess.ReadWrite, FileShare.Read)
                runInfo.Seek(0, SeekOrigin.Begin)
                Dim sContent As String = "AppVer: " & appVer & vbCrLf & "VDBVer: " & VDB_VER & vbCrLf & "ExecPos: "
                ' runPtr holds the header's character count, ending just after "ExecPos: ", and
                ' the same count is used as the number of bytes written.
                runPtr = Len(sContent)
                runInfo.Write(utfConvert.GetBytes(sContent), 0, runPtr)
                runInfo.Flush()
            Catch crashError As Exception
                Application.DoEvents()
            End Try
        End If

        ExecPos(0)
        'Set the progress to 0
        prgCurrent.Value = 0
        prgTotal.Value = 0

        'Create a logfile name
        logDate = Date.Today.Year & "_" & Date.Today.Month & "_" & Date.Today.Day & " " & DateTime.Now.Hour & "_" & DateTime.Now.Minute & "_" & DateTime.Now.Second
        'Create dialog to prompt for a save path for the log files
        With dlgSaveLoc
            .Description = GetLangText(5)
            .ShowDialog()
            savePath = .SelectedPath
        End With
        ' Cancelling the dialog leaves SelectedPath empty, which VB treats as equal to Nothing. In
        ' that case the logs go to the system drive root and the user is told.
        If savePath = Nothing Then
            savePath = sysDrv
            MsgBox(GetLangText(10))
        End If
        ' Guarantees a trailing backslash so file names can be appended. "D:\Logs" becomes
        ' "D:\Logs\", while "c:\" is left as is.
        If Not savePath.Substring(savePath.Length - 1, 1) = "\" Then
            savePath = savePath & "\"
        End If

        'Create log files
        Dim bootMode As String
        Select Case SystemInformation.BootMode
            Case System.Windows.Forms.BootMode.FailSafe
                bootMode = "Safe Mode"
            Case System.Windows.Forms.BootMode.FailSafeWithNetwork
                bootMode = "Safe Mode With Networking"
            Case System.Windows.Forms.BootMode.Normal
                bootMode = "Normal"
            Case Else
                bootMode = "Unknown"
        End Select

        'English
        Try
            ' True opens the log in append mode. AutoFlush pushes each line to disk at once, so
            ' the log is complete up to any crash.
            logEN = New StreamWriter(savePath & "MSN Virus Remover Log " & logDate & " (EN).txt", True)
            logEN.AutoFlush = True
            logEN.WriteLine("OS Version: " & Environment.OSVersion.Version.Major)
            logEN.WriteLine("Bootmode: " & bootMode)
            logEN.WriteLine("Version: " & appVer & "   VDB: " & VDB_VER & vbCrLf)

            ' If text 20 of the selected language matches the English wording, the language is
            ' treated as English and no second log is made. The same test guards closing logLang
            ' below. The language box is disabled during the scan, so both tests give the same
            ' answer.
            If Not GetLangText(20) = "No virus detected." Then
                'Selected language
                logLang = New StreamWriter(savePath & "MSN Virus Remover Log " & logDate & ".txt", True)
                logLang.AutoFlush = True
                logLang.WriteLine("OS Version: " & Environment.OSVersion.Version.Major)
                logLang.WriteLine("Bootmode: " & bootMode)
                logLang.WriteLine("Version: " & appVer & "   VDB: " & VDB_VER & vbCrLf)
            End If
        Catch openLogFail As Exception
            MsgBox(openLogFail.Message)
            If logEN IsNot Nothing Then logEN.Close()
            If runInfo IsNot Nothing Then runInfo.Close()
            GUI_Enable()
            Exit Sub
        End Try

        StartScan()

        'Close the runInfo file
        If Not noChanges Then
            Try
                runInfo.Close()
            Catch endDumpLogError As Exception
            End Try
        End If

        'Close logs
        logEN.Close()
        If Not GetLangText(20) = "No virus detected." Then
            logLang.Close()
        End If

        GUI_Enable()
    End Sub

    ''' <summary>
    ''' Maps the native display name in the combo to the English language name passed to
    ''' ChangeLanguage. Any unlisted text falls back to English.
    ''' </summary>
    Private Sub cmbLanguages_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLanguages.SelectedIndexChanged
        Dim currSelectedLanguage As String = cmbLanguages.Text
        Dim currLang As String

        Select Case currSelectedLanguage
            Case Is = "Shqip"
                currLang = "Albanian"
            Case Is = "لعربية"
                currLang = "Arabic"
            Case Is = "Brasileiro"
                currLang = "Brazillian"
            Case Is = "简体中文"
                currLang = "Chinese (Simplified)"
            Case Is = "繁體中文"
                currLang = "Chinese (Traditional)"
            Case Is = "Dansk"
                currLang = "Danish"
            Case Is = "Nederlands"
                currLang = "Dutch"
            Case Is = "Eesti"
                currLang = "Estonian"
            Case Is = "Français"
                currLang = "French"
            Case Is = "Deutsch"
                currLang = "German"
            Case Is = "Ελληνικά"
                currLang = "Greek"
            Case Is = "עברית"
                currLang = "Hebrew"
            Case Is = "Magyar"
                currLang = "Hungarian"
            Case Is = "Italiano"
                currLang = "Italian"
            Case Is = "한국어"
                currLang = "Korean"
            Case Is = "Norsk"
                currLang = "Norwegian"
            Case Is = "Polski"
                currLang = "Polish"
            Case Is = "Português"
                currLang = "Portuguese"
            Case Is = "Русский"
                currLang = "Russian"
            Case Is = "Español"
                currLang = "Spanish"
            Case Is = "Svenska"
                currLang = "Swedish"
            Case Is = "Türkçe"
                currLang = "Turkish"
            Case Else
                currLang = "English"
        End Select

        ' Before startup finishes, tmrPrep_Tick picks the language itself from the system culture.
        ' Selections made while loaded is False are therefore not applied.
        If loaded Then ChangeLanguage(currLang)
    End Sub

    ''' <summary>
    ''' End stops the whole application at once.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        End
    End Sub

    ''' <summary>
    ''' Runs two update steps in order. First it compares the server's app and VDB versions with the
    ''' local ones, then it merges new ICERAT entries into MD5DB. Each step has its own Try, so a
    ''' failed version check still lets the ICERAT step run.
    ''' </summary>
    Private Sub CheckUpdates()
        'App version tests
        Dim rVer, vdbVer As String
        Dim startPos, endPos As Integer
        lblStatus.Text = "Checking for a newer version..."
        Dim appVer As Double

        Try
            Dim getReq As HttpWebRequest = HttpWebRequest.Create(APP_VER_URL)
            Dim readBuf As String
            getReq.Credentials = Nothing
            ' The DoEvents calls between the blocking network steps let the status label repaint
            ' and the form respond.
            System.Windows.Forms.Application.DoEvents()
            Dim getRes As WebResponse = getReq.GetResponse()
            Dim getStream As Stream = getRes.GetResponseStream()
            Application.DoEvents()
            Dim verList As New StreamReader(getStream)
            'Read content
            readBuf = verList.ReadToEnd
            System.Windows.Forms.Application.DoEvents()
            'Close streams
            verList.Close()
            getStream.Close()
            'Get version numbers
            startPos = readBuf.IndexOf("Version: ") + Len("Version: ")
            endPos = readBuf.IndexOf(vbNewLine, startPos)
            rVer = readBuf.Substring(startPos, endPos - startPos)
            startPos = readBuf.IndexOf("VDB: ") + Len("VDB: ")
            endPos = readBuf.IndexOf(vbNewLine, startPos)
            vdbVer = readBuf.Substring(startPos, endPos - startPos)
            'Get versions as numbers
            appVer = Val(Application.ProductVersion)
            ' Either number being older triggers the prompt; with the values above, 7.31 < 7.40,
            ' so the user is asked. Val turns non-numeric text into 0, which never triggers it.
            If appVer < Val(rVer) Or VDB_VER < Val(vdbVer) Then
                'Update needed
                lblStatus.Text = "MSN Virus Remover is out of date!"
                If MsgBox(GetLangText(0), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Process.Start("http://www.toolsite.example/download/")
                End If
            End If
        Catch newVerTestError As Exception
            lblStatus.Text = "New version check failed"
        End Try


        'ICERAT tests
        lblStatus.Text = "Checking for ICERAT updates..."
        Try
            Dim getReq As HttpWebRequest = HttpWebRequest.Create(ICERAT_URL)
            Dim readBuf As String
            getReq.Credentials = Nothing
            System.Windows.Forms.Application.DoEvents()
            Dim getRes As WebResponse = getReq.GetResponse()
            Dim getStream As Stream = getRes.GetResponseStream()
            System.Windows.Forms.Application.DoEvents()
            Dim iceratList As New StreamReader(getStream)
            'Read content
            readBuf = iceratList.ReadToEnd
            System.Windows.Forms.Application.DoEvents()
            'Close streams
            iceratList.Close()
            getStream.Close()
            startPos = 0
            ' The list is taken up to the first CR CR LF sequence, searched from position 1. If
            ' none is found, IndexOf returns -1, endPos becomes -2, and the check below reports no
            ' detections.
            endPos = readBuf.IndexOf(vbCr & vbCrLf, 1) - 1
            If endPos > 0 Then
                readBuf = readBuf.Substring(startPos, endPos)
            End If
            If readBuf.Length = 0 Or endPos <= 0 Then
                lblStatus.Text = "Success. No ICERAT detections available."
                Exit Sub
            End If
            'Get individual md5s
            Dim arrMD5s() As String, addNum As Integer, skipNext As Integer, p As Integer
            ' Splitting on CR alone leaves the LF of each CR LF at the start of the next entry,
            ' which is removed below.
            arrMD5s = readBuf.Split(CChar(vbCr))
            skipNext = 0
            ' The first pass counts entries absent from MD5DB. BinarySearch needs MD5DB sorted,
            ' which tmrPrep_Tick does before calling this method. Empty entries are skipped before
            ' Substring is used on them.
            For p = 0 To UBound(arrMD5s)
                If Not arrMD5s(p) = "" Then
                    If arrMD5s(p).Substring(0, 1) = vbLf Then arrMD5s(p) = Mid(arrMD5s(p), 2)
                    If Array.BinarySearch(MD5DB, arrMD5s(p)) < 0 Then
                        addNum += 1
                    End If
                Else
                    Application.DoEvents()
                End If
            Next p
            'Expand array
            ReDim Preserve MD5DB(0 To UBound(MD5DB) + addNum)
            'Add the md5 to the databse if it's not in the database (searched in its sorted part only, as above)
            For p = 0 To UBound(arrMD5s)
                If Not arrMD5s(p) = "" AndAlso Array.BinarySearch(MD5DB, 0, UBound(MD5DB) - addNum + 1, arrMD5s(p)) < 0 Then
                    ' Each new entry goes to old count + p - skipNext, where skipNext counts
                    ' entries passed over so far. Example: with 10 old entries and the list "a",
                    ' "", "b" both new, "a" lands in slot 10. The empty entry raises skipNext to
                    ' 1, and "b" lands in 11 - 2 - 1 + 2 + 1 = 11.
                    MD5DB(UBound(MD5DB) - addNum - skipNext + p + 1) = arrMD5s(p)
                Else
                    skipNext += 1
                End If
            Next p
            ' Re-sorting restores the order that the binary searches on MD5DB depend on.
            Array.Sort(MD5DB)
            lblStatus.Text = "Success. " & addNum & " ICERAT detections added!"
        Catch iceTestError As Exception
            lblStatus.Text = "ICERAT update check failed"
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Greys out and disables the About button before showing frmAbout owned by this form, so it
    ''' cannot be clicked again from here.
    ''' </summary>
    Private Sub cmdAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbout.Click
        cmdAbout.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(172, 168, 153)
        cmdAbout.BackColor = System.Drawing.Color.FromArgb(172, 168, 153)
        cmdAbout.ForeColor = System.Drawing.Color.FromArgb(172, 168, 153)
        cmdAbout.Enabled = False
        frmAbout.Show(Me)
    End Sub

    ''' <summary>
    ''' One-shot startup routine, so the timer is switched off first. It reads the command line,
    ''' picks a language from the system culture, and loads the three lists from resources. It then
    ''' checks for updates, and finally unlocks the form and sets loaded.
    ''' </summary>
    Private Sub tmrPrep_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPrep.Tick
        tmrPrep.Enabled = False

        Dim argNum As Long, langsEN As String, LngCode As String, cmdargs As String()

        'Check commandline args
        cmdargs = Environment.GetCommandLineArgs

        If Not cmdargs.Length <= 1 Then
            ' Index 0 is the program path, so arguments start at 1. "nochanges" matches in any
            ' letter case, and it ticks and shows the no-changes box.
            For argNum = 1 To UBound(cmdargs)
                If LCase(cmdargs(argNum)) = "nochanges" Then
                    chckNoChanges.Checked = True
                    chckNoChanges.Visible = True
                End If
            Next
        End If

        'Set current formtitle
        Me.GUI_Disable()
        Me.Text = Me.Text & VDB_VER
        'Try match a culture code
        LngCode = System.Globalization.CultureInfo.CurrentCulture.ThreeLetterWindowsLanguageName
        With System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName
            If .Equals("sq") Then
                'Albania
                langsEN = "Albanian"
            ElseIf .Equals("ar") Then
                'Arabic
                langsEN = "Arabic"
            ElseIf .Equals("zh") Then
                'Chinese (Simplified)
                langsEN = "Chinese (Simplified)"
                If LngCode.Equals("ZHH") Then
                    'Chinese (Traditional)
                    langsEN = "Chinese (Traditional)"
                End If
            ElseIf .Equals("da") Then
                'Danish
                langsEN = "Danish"
            ElseIf .Equals("nl") Then
                'Dutch
                langsEN = "Dutch"
            ElseIf .Equals("et") Then
                'Estonian
                langsEN = "Estonian"
            ElseIf .Equals("fr") Then
                'French
                langsEN = "French"
            ElseIf .Equals("de") Then
                'German
                langsEN = "German"
            ElseIf .Equals("el") Then
                'Greek
                langsEN = "Greek"
            ElseIf .Equals("he") Then
                'Hebrew
                langsEN = "Hebrew"
            ElseIf .Equals("hu") Then
                'Hungarian
                langsEN = "Hungarian"
            ElseIf .Equals("it") Then
                'Italian
                langsEN = "Italian"
            ElseIf .Equals("ko") Then
                'Korean
                langsEN = "Korean"
            ElseIf .Equals("nb") Then
                'Norwegian
                langsEN = "Norwegian"
            ElseIf .Equals("pl") Then
                'Polish
                langsEN = "Polish"
            ElseIf .Equals("pt") Then
                'Portuguese
                If LngCode.Equals("PTB") Then
                    'Brazillian
                    langsEN = "Brazillian"
                Else
                    'Portuguese
                    langsEN = "Portuguese"
                End If
            ElseIf .Equals("ru") Then
                'Russian
                langsEN = "Russian"
            ElseIf .Equals("es") Then
                'Spanish
                langsEN = "Spanish"
            ElseIf .Equals("sv") Then
                'Swedish
                langsEN = "Swedish"
            ElseIf .Equals("tr") Then
                'Turkish
                langsEN = "Turkish"
            Else
                langsEN = "English"
            End If
        End With
        ChangeLanguage(langsEN)
        PrepEng()

        'Display items
        cmbLanguages.Visible = True
        cmdAbout.Visible = True
        lblCurrentOperation.Visible = True
        prgCurrent.Visible = True
        lblTotalProgress.Visible = True
        prgTotal.Visible = True
        lblDetails.Visible = True
        txtDetails.Visible = True
        cmdStart.Visible = True
        cmdClose.Visible = True

        'Read resource streams to VDB
        Dim outInt, numElms As Long
        Dim arrLines(), arrMD5Lines(), arrHostsLines() As String

        ' Each resource list is loaded in two passes over its CR LF lines. The first pass counts
        ' non-empty lines to size the array, and the second copies them down, closing the gaps
        ' left by blank lines.
        arrLines = Split(My.Resources.resVDB.listdump, vbCrLf)
        numElms = 0
        For outInt = 0 To UBound(arrLines)
            If Not arrLines(outInt) = "" Then numElms = numElms + 1
        Next
        ReDim Preserve VDB(0 To numElms - 1)
        numElms = 0
        For outInt = 0 To UBound(arrLines)
            If Not arrLines(outInt) = "" Then
                ' numElms now counts the blank lines seen so far, so outInt - numElms is the
                ' packed position. For lines "a", "", "b" this puts "a" at 0 and "b" at 2 - 1 = 1.
                VDB(outInt - numElms) = arrLines(outInt)
            Else
                numElms = numElms + 1
            End If
        Next
        Array.Sort(VDB)


        ' Same two-pass load as VDB. The DoEvents on blank lines lets the UI process messages
        ' during the count.
        arrMD5Lines = Split(My.Resources.resVDB.md5dump, vbCrLf)
        numElms = 0
        For outInt = 0 To UBound(arrMD5Lines)
            If Not arrMD5Lines(outInt) = "" Then
                numElms = numElms + 1
            Else
                Application.DoEvents()
            End If
        Next
        ReDim Preserve MD5DB(0 To numElms - 1)
        numElms = 0
        For outInt = 0 To UBound(arrMD5Lines)
            If Not arrMD5Lines(outInt) = "" Then
                MD5DB(outInt - numElms) = arrMD5Lines(outInt)
            Else
                numElms = numElms + 1
            End If
        Next
        ' Must be sorted before CheckUpdates runs, because its Array.BinarySearch calls assume
        ' ascending order.
        Array.Sort(MD5DB)


        arrHostsLines = Split(My.Resources.resVDB.hostsdump, vbCrLf)
        numElms = 0
        For outInt = 0 To UBound(arrHostsLines)
            If Not arrHostsLines(outInt) = "" Then
                numElms = numElms + 1
            Else
                Application.DoEvents()
            End If
        Next
        ReDim Preserve HostsDB(0 To numElms - 1)
        numElms = 0
        For outInt = 0 To UBound(arrHostsLines)
            If Not arrHostsLines(outInt) = "" Then
                HostsDB(outInt - numElms) = arrHostsLines(outInt)
            Else
                numElms = numElms + 1
            End If
        Next
        Array.Sort(HostsDB)

        'Add ICERAT dump to the database here
        CheckUpdates()

        Me.GUI_Enable()
        ' Set last so cmbLanguages_SelectedIndexChanged forwards choices only once startup is
        ' done.
        loaded = True
    End Sub

End Class
