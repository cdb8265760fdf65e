' Hashes the executables behind running processes, the Run, RunOnce and RunServices values under
' HKLM and HKCU, and the files named in each drive's autorun.inf, then compares each hash with the
' sorted MD5DB list through the shared ScanFile. A match is reported and its path is recorded in
' identifiedByMD5. Its base name is added to VDB, the same list ScanServices searches, so running
' these scans first lets a hash match also flag services that launch an executable of that name.
' Drives whose autorun.inf led to a match are collected in removeAutoRuns. Each scan moves
' prgCurrent and resets it to 0 when done.
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.IO

Module mdlSmartScan

    ''' <summary>
    ''' Paths that ScanFile matched by hash, in the order found; Nothing until the first match.
    ''' </summary>
    Public identifiedByMD5 As String()
    ''' <summary>
    ''' autorun.inf paths of drives where at least one referenced file matched; Nothing until the
    ''' first such drive.
    ''' </summary>
    Public removeAutoRuns As String()

    Public Function SmartScanProcesses() As Boolean
        Dim Processes As Process()
        Dim fullPath As String
        Dim i As Integer

        Processes = Process.GetProcesses()
        For i = 0 To UBound(Processes)
            Try
                ' MainModule throws for processes whose modules cannot be read, such as system
                ' processes or ones denied to this user, and those are skipped.
                fullPath = Processes(i).MainModule.FileName
                ' The result is never reset, so it stays True once any process matches.
                If ScanFile(fullPath) = True Then SmartScanProcesses = True
            Catch ex3 As Exception
                Application.DoEvents()
            End Try
            ' Divides by the last index rather than the count, so the last process reaches 100;
            ' with 101 processes, i = 100 gives 100.
            frmMain.prgCurrent.Value = (i / UBound(Processes)) * 100
        Next i

        frmMain.prgCurrent.Value = 0
    End Function

    Public Function SmartScanRegistry() As Boolean
        Dim Regs() As String
        Dim regValues() As String
        Dim key As RegistryKey
        Dim i As Integer
        Dim iPos As Integer
        Dim filePath As String

        Try
            ' A missing key returns Nothing and is skipped by the check below.
            key = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", False)
        Catch ex4 As Exception

        End Try
        If Not key Is Nothing Then
            ' All six reads share Regs and regValues, and only regValues, the value data, is
            ' scanned afterwards.
            mdlRegistry.EnumRegValues(key, Regs, regValues)
            key.Close()
        End If
ba:     ExecPos("ba")
        Try
            key = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\RunOnce", False)
        Catch ex1 As Exception

        End Try
        If Not key Is Nothing Then
            mdlRegistry.EnumRegValues(key, Regs, regValues)
            key.Close()
        End If
bb:     ExecPos("bb")
        Try
            key = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\RunServices", False)
        Catch ex2 As Exception

        End Try
        If Not key Is Nothing Then
            mdlRegistry.EnumRegValues(key, Regs, regValues)
            key.Close()
        End If
bc:     ExecPos("bc")
        Try
            key = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", False)
        Catch ex5 As Exception

        End Try
        If Not key Is Nothing Then
            mdlRegistry.EnumRegValues(key, Regs, regValues)
            key.Close()
        End If
bd:     ExecPos("bd")
        Try
            key = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\RunOnce", False)
        Catch ex6 As Exception

        End Try
        If Not key Is Nothing Then
            mdlRegistry.EnumRegValues(key, Regs, regValues)
            key.Close()
        End If
be:     ExecPos("be")
        Try
            key = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\RunServices", False)
        Catch ex7 As Exception

        End Try
        If Not key Is Nothing Then
            mdlRegistry.EnumRegValues(key, Regs, regValues)
            key.Close()
        End If
bf:     ExecPos("bf")
        If Not regValues Is Nothing Then
            For i = 0 To UBound(regValues)
                ' Quotes are removed so a quoted path followed by arguments can be cut below.
                filePath = Replace(regValues(i), """", Nothing, 1, -1, vbTextCompare)

                ' Cuts off arguments after the first .exe followed by a space. For C:\App\tool.exe
                ' /min, InStr returns 12, adding 3 gives 15, and Left keeps C:\App\tool.exe.
                ' Values without .exe and a space are scanned unchanged.
                iPos = InStr(1, filePath, ".exe ", vbTextCompare)

                If iPos Then
                    iPos = iPos + 3
                    filePath = Left(filePath, iPos)
                End If

                If ScanFile(filePath) = True Then SmartScanRegistry = True

bg:             ExecPos("bg")
                frmMain.prgCurrent.Value = (i / (UBound(regValues) + 1)) * 100
            Next i
        End If

        frmMain.prgCurrent.Value = 0
    End Function

    Public Function SmartScanAutoRuns() As Boolean
        Dim drives As DriveInfo() = DriveInfo.GetDrives()
        Dim i As Byte
        Dim trojanFound As Boolean
        Dim iniContents As String
        Dim strArray As String()
        Dim exePos As Integer
        Dim exePath As String
        Dim sr As StreamReader

        For i = 0 To UBound(drives)
            trojanFound = False

            'Make sure it is not a CDROM Drive or A: drive, etc.
            If Not drives(i).DriveType = DriveType.CDRom And Not drives(i).Name = "A:\" Then
                'Make sure the drive is ready
                If drives(i).IsReady Then
                    If File.Exists(drives(i).Name & "autorun.inf") Then
                        ' A read failure abandons the rest of this drive's file but keeps any
                        ' match already found.
                        Try
                            sr = New System.IO.StreamReader(drives(i).Name & "autorun.inf")
                            ' Lowercased once so the extension checks below match in any case.
                            iniContents = LCase(sr.ReadToEnd())
                            sr.Close()

                            ' CRLF and lone LF both become CR, so one Split handles every
                            ' line-ending style; a CRLF b LF c yields a, b and c.
                            iniContents = iniContents.Replace(ControlChars.CrLf, Chr(13))
                            iniContents = iniContents.Replace(Chr(10), Chr(13))

                            strArray = iniContents.Split(Chr(13))

                            Dim iIndex As Integer
                            For iIndex = 0 To UBound(strArray)

                                ' IndexOf > 0 needs the extension after the first character, and
                                ' it may appear anywhere in the line, not only at its end.
                                If strArray(iIndex).IndexOf(".exe") > 0 Or strArray(iIndex).IndexOf(".bat") > 0 Or strArray(iIndex).IndexOf(".com") > 0 Or strArray(iIndex).IndexOf(".pif") > 0 Or strArray(iIndex).IndexOf(".cmd") > 0 Then
                                    ' Keeps the text after the first =, so open=setup.exe gives
                                    ' setup.exe. With no =, IndexOf returns -1, exePos is 0 and
                                    ' the whole line is used.
                                    exePos = strArray(iIndex).IndexOf("=") + 1
                                    If exePos > 0 Then strArray(iIndex) = strArray(iIndex).Substring(exePos)

                                    exePath = strArray(iIndex)
                                    ' A path without a drive letter is taken relative to the drive
                                    ' root, so E:\ plus setup.exe gives E:\setup.exe.
                                    If exePath.IndexOf(":") < 0 Then exePath = drives(i).Name & exePath
                                    exePath = FileNameCleanUp(exePath)
                                    If ScanFile(exePath) = True Then trojanFound = True

                                End If
                            Next iIndex
                        Catch ex4 As Exception


                        End Try
                    End If
                End If
            End If

            ' trojanFound was reset for this drive, so only drives whose own autorun.inf matched
            ' are listed.
            If trojanFound = True Then
                SmartScanAutoRuns = True
                Try
                    ' UBound of an unallocated array throws, so the first entry is created by the
                    ' ReDim in the Catch; identifiedByMD5 grows the same way.
                    ReDim Preserve removeAutoRuns(UBound(removeAutoRuns) + 1)
                Catch ex7 As Exception
                    ReDim removeAutoRuns(0)
                End Try
                removeAutoRuns(UBound(removeAutoRuns)) = drives(i).Name & "autorun.inf"
            End If
ca:         ExecPos("ca")
            frmMain.prgCurrent.Value = (i / (UBound(drives) + 1)) * 100
        Next i

        frmMain.prgCurrent.Value = 0
    End Function

    Private Function ScanFile(ByRef filePath As String) As Boolean
        Try
            Dim strFileMD5 As String
            Dim shortFile As String
            strFileMD5 = MD5HashFile(filePath)

            ' An empty hash result skips the lookup, because a nonzero Length counts as True.
            If strFileMD5.Length Then
                ' MD5DB must be sorted for BinarySearch to be reliable.
                If Array.BinarySearch(MD5DB, strFileMD5) >= 0 Then
                    ScanFile = True
                    WriteText(5, filePath, "")
                    Dim sPeices() As String
                    sPeices = Split(filePath, "\")
                    ' Base name built as in ScanServices, so C:\x\evil.exe gives evil.
                    shortFile = Left(sPeices(UBound(sPeices)), Len(sPeices(UBound(sPeices))) - 4)
                    ' Appending breaks VDB's order, so it is sorted again for later BinarySearch
                    ' calls here and in ScanServices.
                    If Array.BinarySearch(VDB, shortFile) < 0 Then
                        ReDim Preserve VDB(UBound(VDB) + 1)
                        VDB(UBound(VDB)) = shortFile
                        Array.Sort(VDB)
                    End If

                    Try
                        ReDim Preserve identifiedByMD5(UBound(identifiedByMD5) + 1)
                    Catch ex5 As Exception
                        ReDim Preserve identifiedByMD5(0)
                    End Try
                    identifiedByMD5(UBound(identifiedByMD5)) = filePath
                End If
            End If

        Catch ex2 As Exception
            ' Any failure, such as an unreadable file, leaves the result False and lets the scan
            ' continue.
            Application.DoEvents()
        End Try
    End Function
End Module
