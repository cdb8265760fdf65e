Option Explicit On
Imports System.IO

Module mdlFiles

#Region "Fields"

    ''' <summary>
    ''' Numbers each backup and log entry. It is never reset in this module, so numbers keep rising
    ''' across calls to KillFiles.
    ''' </summary>
    Dim deletionCounter As Long 'Number of deletions.
    ''' <summary>
    ''' Set by any successful backup in DeleteFile and cleared at the end of KillFiles, so the
    ''' result covers one run only.
    ''' </summary>
    Dim kFilesRet As Boolean

#End Region

#Region "Deletion"

    ''' <summary>
    ''' Tries every VDB base name with .exe, .com and .scr in each listed folder, then the MD5 and
    ''' autorun paths. Returns True if at least one file was backed up during this call.
    ''' </summary>
    Function KillFiles() As Boolean

        'Numeric scanning array variables.
        Dim X As Integer
        Dim Y As Long

        ' Y holds the upper bound of the MD5 list and is added to the progress denominator.
        If identifiedByMD5 Is Nothing Then Y = 0 Else Y = UBound(identifiedByMD5)

        'Start looping.
        For X = 0 To UBound(VDB)
            ' Name exclusions apply per folder. A name skipped here is still tried in every other
            ' folder below.
            If (VDB(X) <> "explorer") And (VDB(X) <> "winhelp") And (VDB(X) <> "autorun") And (VDB(X) <> "regedit") Then 'Don't delete the original explorer, winhelp, autorun and regedit.
                DeleteFile(winDir & "\" & VDB(X) & ".exe")
            End If
            If (VDB(X) <> "svchost") And (VDB(X) <> "csrss") And (VDB(X) <> "smss") And (VDB(X) <> "services") And (VDB(X) <> "mstask") And (VDB(X) <> "mdm") And (VDB(X) <> "spoolsv") And (VDB(X) <> "wdfmgr") And (VDB(X) <> "dumprep") And (VDB(X) <> "java") And (VDB(X) <> "userinit") And (VDB(X) <> "taskmgr") And (VDB(X) <> "winlogon") And (VDB(X) <> "ctfmon") And (VDB(X) <> "lsass") And (VDB(X) <> "defrag") And (VDB(X) <> "msconfig") And (VDB(X) <> "rundll32") And (VDB(X) <> "ups") And (VDB(X) <> "dllhost") And (VDB(X) <> "usnsvc") And (VDB(X) <> "wscntfy") And (VDB(X) <> "acer") And (VDB(X) <> "help") And (VDB(X) <> "setup") And (VDB(X) <> "systray") And (VDB(X) <> "conime") And (VDB(X) <> "jusched") And (VDB(X) <> "nvsvc32") And (VDB(X) <> "link") Then 'Don't delete valid files.
                DeleteFile(sysDir & "\" & VDB(X) & ".exe")
            End If
            If VDB(X) <> "ntldr" Then
                ' sysDrv is used as a prefix with no separator, so it must end with a backslash,
                ' as must tempFolder further down.
                DeleteFile(sysDrv & VDB(X) & ".exe")
            End If
            DeleteFile(sysDir & "\cursors\" & VDB(X) & ".exe")
            DeleteFile(sysDir & "\drivers\etc\" & VDB(X) & ".exe")
            DeleteFile(sysDir & "\drivers\helpsys\" & VDB(X) & ".exe")
            DeleteFile(sysDir & "\fonts\" & VDB(X) & ".exe")
            DeleteFile(sysDir & "\wbem\" & VDB(X) & ".exe")
            DeleteFile(sysDir & "\drivers\" & VDB(X) & ".exe")
            DeleteFile(sysDrv & "MessengerPlus\" & VDB(X) & ".exe")
            DeleteFile(sysDrv & "oteox\" & VDB(X) & ".exe")
            DeleteFile(sysDrv & "RECYCLER\" & VDB(X) & ".exe")
            DeleteFile(sysDrv & "users\public\" & VDB(X) & ".exe")
            DeleteFile(tempFolder & VDB(X) & ".exe")
            DeleteFile(winDir & "\Help\" & VDB(X) & ".exe")
            DeleteFile(winDir & "\java\java.log\" & VDB(X) & ".exe")
            DeleteFile(winDir & "\RECYCLED\" & VDB(X) & ".exe")
            DeleteFile(winDir & "\RECYCLER\" & VDB(X) & ".exe")
            DeleteFile(winDir & "\system\" & VDB(X) & ".exe")
            If VDB(X) <> "ntdetect" Then
                DeleteFile(sysDrv & VDB(X) & ".com")
            End If
            If (VDB(X) <> "chcp") And (VDB(X) <> "win") And (VDB(X) <> "command") Then 'Don't delete common programs.
                DeleteFile(sysDir & "\" & VDB(X) & ".com")
            End If
            DeleteFile(sysDir & "\cursors\" & VDB(X) & ".com")
            DeleteFile(sysDir & "\dllcache\" & VDB(X) & ".com")
            DeleteFile(sysDir & "\drivers\etc\" & VDB(X) & ".com")
            DeleteFile(sysDir & "\drivers\helpsys\" & VDB(X) & ".com")
            DeleteFile(sysDir & "\fonts\" & VDB(X) & ".com")
            DeleteFile(sysDir & "\wbem\" & VDB(X) & ".com")
            DeleteFile(sysDir & "\drivers\" & VDB(X) & ".com")
            DeleteFile(sysDrv & "MessengerPlus\" & VDB(X) & ".com")
            DeleteFile(sysDrv & "RECYCLER\" & VDB(X) & ".com")
            DeleteFile(tempFolder & VDB(X) & ".com")
            DeleteFile(winDir & "\" & VDB(X) & ".com")
            DeleteFile(winDir & "\Help\" & VDB(X) & ".com")
            DeleteFile(winDir & "\java\java.log\" & VDB(X) & ".com")
            DeleteFile(winDir & "\RECYCLED\" & VDB(X) & ".com")
            DeleteFile(winDir & "\RECYCLER\" & VDB(X) & ".com")
            DeleteFile(winDir & "\system\" & VDB(X) & ".com")
            If (VDB(X) <> "logon") And (VDB(X) <> "acer") Then
                DeleteFile(sysDir & "\" & VDB(X) & ".scr")
                DeleteFile(sysDir & "\dllcache\" & VDB(X) & ".scr")
            End If
            DeleteFile(winDir & "\" & VDB(X) & ".scr")
            DeleteFile(winDir & "\system\" & VDB(X) & ".scr")
            DeleteFile(tempFolder & VDB(X) & ".scr")
            DeleteFile(sysDir & "\drivers\" & VDB(X) & ".scr")
            DeleteFile(sysDir & "\wbem\" & VDB(X) & ".scr")
            DeleteFile(sysDir & "\fonts\" & VDB(X) & ".scr")

            'Progress bar.
            frmMain.prgCurrent.Value = CInt(X / (UBound(VDB) + Y) * 100)
            ' DoEvents lets the form repaint the bar between names. With UBound(VDB) = 99 and no
            ' MD5 list, name 50 shows CInt(50 / 99 * 100) = 51.
            Application.DoEvents()
        Next
        If identifiedByMD5 IsNot Nothing Then
            'Delete files identified by MD5.
            For X = 0 To UBound(identifiedByMD5)
                DeleteFile(identifiedByMD5(X))
                'Progress bar.
                frmMain.prgCurrent.Value = CInt((UBound(VDB) + X) / (UBound(VDB) + Y) * 100)
            Next
        End If

        'Completely remove every Autorun entry.
        If removeAutoRuns IsNot Nothing Then
            For X = 0 To UBound(removeAutoRuns)
                DeleteFile(removeAutoRuns(X))
            Next
        End If

        'Return true on success.
        KillFiles = kFilesRet
        ' Reset so the next call cannot inherit a True from this run.
        kFilesRet = False 'Reset back to false.

        'Empty the progress bar label.
        frmMain.lblProg.Text = ""
        'Reset the progress bar when complete.
        frmMain.prgCurrent.Value = 0

    End Function

    Private Sub DeleteFile(ByVal FilePath As String)

        ' Only the part after the last backslash is used as the name in the backup and the log.
        Dim FileComponents As String() = Split(FilePath, "\")
        Dim FileName As String = FileComponents(UBound(FileComponents)) 'Assign the file's name from the full path.

        ' Exceptions that are neither IOException nor UnauthorizedAccessException reach the last
        ' Catch and are ignored without a log line.
        Try 'Try to delete the file. If it is succesfully deleted, add one to deletionCounter.
            ' The backup is made before any deletion, so if the copy throws, the original stays;
            ' only a logged refusal advances the counter. Counter 3 and "foo.exe" give "3 - foo.exe.back" in
            ' savePath. Copy does not overwrite, and the rising counter keeps names distinct
            ' within one run.
            File.Copy(FilePath, savePath & deletionCounter & " - " & FileName & ".back") 'Back-up file deleted.
            File.SetAttributes(savePath & deletionCounter & " - " & FileName & ".back", FileAttributes.Normal)
            WriteText(35, FileName, CStr(deletionCounter)) 'Backed-up file
            ' With noChanges set, the file is backed up, logged and counted, but left in place.
            If noChanges = False Then
                ' Clearing the attributes first lets Delete remove read-only files.
                File.SetAttributes(FilePath, FileAttributes.Normal)
                File.Delete(FilePath)
            End If
            WriteText(65, FilePath, "") 'Removed Comp. Path
            deletionCounter = deletionCounter + 1
            kFilesRet = True
        Catch ex As System.IO.FileNotFoundException
        Catch ex As Exception When TypeOf ex Is System.IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
            ' DirectoryNotFoundException also lands here, since it derives from IOException, as
            ' does a delete refused after the backup. When a refusal is logged, the counter
            ' advances, leaving a gap in the numbering if no backup was made.
            If Err.Number <> 76 Then 'Path not found exception.
                WriteText(60, FilePath, "") 'Removal Forbid
                deletionCounter = deletionCounter + 1
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region

End Module
