''' <summary>
''' Goes through every running process and ends those whose executable name is found in VDB, unless
''' a set of name-and-folder rules keeps them running. For each process, the rule checks can only
''' clear AllowToKill and never set it back to True, so their order does not matter. The VDB lookup
''' comes after all of them. Results go to WriteText, and frmMain.prgCurrent shows progress across
''' the process array before it is reset to zero at the end. When noChanges is set, nothing is
''' ended, but each match is still logged.
''' </summary>
Module mdlProcesses
    Public Sub KillProcesses()
        Dim Proc() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcesses
        For i As Integer = 0 To UBound(Proc)
            Dim AllowToKill As Boolean = True
            Try
                ' Lowercasing makes every name and folder test ignore case, so winDir, sysDir and
                ' programFilesDir must hold lowercase text for the folder rules to match.
                ' MainModule can throw for processes whose module cannot be read, and the outer
                ' Catch then skips that process.
                Dim ModuleParts() As String = Split(LCase(Proc(i).MainModule.FileName), "\")
                If ModuleParts(UBound(ModuleParts)).Length > 4 Then
                    ' For "c:\windows\system32\svchost.exe" (31 characters), the last part
                    ' "svchost.exe" gives FileName "svchost". FilePath takes the first 31 - 7 - 4
                    ' = 20 characters, which is "c:\windows\system32\".
                    Dim FileName As String = Left(ModuleParts(UBound(ModuleParts)), ModuleParts(UBound(ModuleParts)).Length - 4)
                    Dim FilePath As String = LCase(Left(Proc(i).MainModule.FileName, Proc(i).MainModule.FileName.Length - FileName.Length - 4))
                    ' A path that starts with the "\??\" prefix is always kept.
                    If Left(FilePath, 4) = "\??\" Then AllowToKill = False
                    If ModuleParts(UBound(ModuleParts)) = "ehsched.exe" Then
                        If FilePath = winDir & "\ehome\" Then AllowToKill = False
                    End If
                    ' These names are kept only when they run from the system folder, written
                    ' either as a drive path or in the \systemroot\ form.
                    If ModuleParts(UBound(ModuleParts)) = "dllhost.exe" Or ModuleParts(UBound(ModuleParts)) = "dumprep.exe" Or ModuleParts(UBound(ModuleParts)) = "ctfmon.exe" Or ModuleParts(UBound(ModuleParts)) = "java.exe" Or ModuleParts(UBound(ModuleParts)) = "jusched.exe" Or ModuleParts(UBound(ModuleParts)) = "mstask.exe" Or ModuleParts(UBound(ModuleParts)) = "mdm.exe" Or ModuleParts(UBound(ModuleParts)) = "ups.exe" Or ModuleParts(UBound(ModuleParts)) = "csrss.exe" Or ModuleParts(UBound(ModuleParts)) = "spoolsv.exe" Or ModuleParts(UBound(ModuleParts)) = "wscntfy.exe" Or ModuleParts(UBound(ModuleParts)) = "wdfmgr.exe" Or ModuleParts(UBound(ModuleParts)) = "taskmgr.exe" Or ModuleParts(UBound(ModuleParts)) = "conime.exe" Then
                        If FilePath = "\systemroot\system32\" Or FilePath = "\systemroot\syswow64\" Or FilePath = sysDir & "\" Then AllowToKill = False
                    End If
                    If ModuleParts(UBound(ModuleParts)) = "msnmsgr.exe" Or ModuleParts(UBound(ModuleParts)) = "iexplore.exe" Or ModuleParts(UBound(ModuleParts)) = "utorrent.exe" Or ModuleParts(UBound(ModuleParts)) = "firefox.exe" Or ModuleParts(UBound(ModuleParts)) = "realplayer.exe" Or ModuleParts(UBound(ModuleParts)) = "avp.exe" Or ModuleParts(UBound(ModuleParts)) = "wmplayer.exe" Or ModuleParts(UBound(ModuleParts)) = "nod32.exe" Or ModuleParts(UBound(ModuleParts)) = "msmsgs.exe" Or ModuleParts(UBound(ModuleParts)) = "usnsvc.exe" Or ModuleParts(UBound(ModuleParts)) = "mcvsshld.exe" Or ModuleParts(UBound(ModuleParts)) = "devenv.exe" Or ModuleParts(UBound(ModuleParts)) = "jusched.exe" Then
                        ' InStr returns a position, and any nonzero position counts as True, so
                        ' these programs are kept wherever programFilesDir appears inside their
                        ' folder.
                        If InStr(FilePath, programFilesDir) Then AllowToKill = False
                    End If
                    If ModuleParts(UBound(ModuleParts)) = "svchost.exe" Or ModuleParts(UBound(ModuleParts)) = "ntvdm.exe" Or ModuleParts(UBound(ModuleParts)) = "smss.exe" Or ModuleParts(UBound(ModuleParts)) = "services.exe" Or ModuleParts(UBound(ModuleParts)) = "winlogon.exe" Or ModuleParts(UBound(ModuleParts)) = "ctfmon.exe" Or ModuleParts(UBound(ModuleParts)) = "lsass.exe" Or ModuleParts(UBound(ModuleParts)) = "explorer.exe" Or ModuleParts(UBound(ModuleParts)) = "rundll32.exe" Or ModuleParts(UBound(ModuleParts)) = "regedit.exe" Then
                        If FilePath = "\systemroot\system32\" Or FilePath = sysDir & "\" Or FilePath = "\systemroot\syswow64\" Then AllowToKill = False
                        ' In the Windows folder itself, only explorer and regedit are protected;
                        ' the other names in this list are not.
                        If FilePath = winDir & "\" Then
                            If ModuleParts(UBound(ModuleParts)) = "explorer.exe" Or ModuleParts(UBound(ModuleParts)) = "regedit.exe" Then
                                AllowToKill = False
                            End If
                        End If
                    End If
                    If ModuleParts(UBound(ModuleParts)) = "mdm.exe" Or ModuleParts(UBound(ModuleParts)) = "wmplayer.exe" Or ModuleParts(UBound(ModuleParts)) = "msimn.exe" Or ModuleParts(UBound(ModuleParts)) = "dumeter.exe" Then
                        ' This is the reverse of the rules above: these names are kept when they
                        ' run outside the Windows and system folders, so only copies inside those
                        ' folders can be ended.
                        If FilePath <> "\systemroot\system32\" And FilePath <> "\systemroot\syswow64\" And FilePath <> winDir & "\" And FilePath <> sysDir & "\" Then AllowToKill = False
                    End If
                    If ModuleParts(UBound(ModuleParts)) = "winhelp.exe" Then
                        ' winhelp can be ended only when it runs from winDir itself.
                        If FilePath <> winDir & "\" Then AllowToKill = False
                    End If
                    ' BinarySearch needs VDB sorted in ascending order. The lookup uses the name
                    ' without its extension, such as "svchost".
                    If Array.BinarySearch(VDB, FileName) >= 0 Then
                        If AllowToKill = True Then
                            ' The name is read before the kill, as an ended process has no module.
                            Dim ModuleFileName As String = Proc(i).MainModule.FileName
                            Try
                                ' If Kill throws, the Catch below writes code 50 instead of 45.
                                If noChanges = False Then Proc(i).Kill()
                                WriteText(45, ModuleFileName, "")
                            Catch ex As Exception
                                WriteText(50, ModuleFileName, "")
                            End Try
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Skipping here still lets the progress bar and the Dispose call below run for
                ' this process.
                Application.DoEvents()
            End Try
            ' The value reaches 100 at the last index.
            frmMain.prgCurrent.Value = ((i / UBound(Proc)) * 100)
            ' Each process is disposed whether or not it was ended or could be read.
            Proc(i).Dispose()
        Next i
        frmMain.prgCurrent.Value = 0
    End Sub

End Module
