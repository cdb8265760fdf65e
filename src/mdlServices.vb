' Walks the service subkeys under HKLM\System\CurrentControlSet\Services, takes the executable
' named by each ImagePath value, and looks up its base name in the sorted VDB list. When a name
' matches, the service is stopped and regedit exports its key to savePath. Unless noChanges is
' set, the key is then deleted. Driver images and a fixed set of system host names are skipped.
' Errors on one service are swallowed so the scan goes on, prgCurrent shows progress, and the
' result is True only when at least one matched service was stopped.
Imports Microsoft.Win32
Imports System.ServiceProcess

Module mdlServices
    Function ScanServices() As Boolean
        Dim sServices(0) As String
        Dim i As Integer
        Dim eKey As RegistryKey
        Dim sSValue As String
        Dim dTrojanFound As Boolean
        Dim eService As ServiceProcess.ServiceController
        Dim sPeices() As String

        Try
            eKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services")
            mdlRegistry.EnumSubKeys(eKey, sServices)
            eKey.Close()

            For i = 0 To UBound(sServices)
                Try
                    ' Opened writable because this same handle is later used to delete the
                    ' service's key tree. A missing subkey leaves eKey Nothing, so GetValue throws
                    ' and the outer Catch skips that service silently.
                    eKey = Registry.LocalMachine.OpenSubKey("System\CurrentControlSet\Services\" & sServices(i), True)
                    sSValue = eKey.GetValue("ImagePath")
                    If Not sSValue Is Nothing Then
                        If LCase(sSValue).IndexOf(".sys") < 0 Then
                            sSValue = mdlMain.FileNameCleanUp(sSValue)
                            sPeices = sSValue.Split("\")
                            If sSValue.Length > 4 Then
                                ' Drops the last four characters of the final path segment to get
                                ' a base name, so C:\Windows\foo.exe becomes foo. A final segment
                                ' shorter than four characters makes Left throw, and the outer
                                ' Catch absorbs that.
                                sPeices(UBound(sPeices)) = Left(sPeices(UBound(sPeices)), sPeices(UBound(sPeices)).Length - 4)
                                ' Base names in this list are never looked up, so services run by
                                ' these hosts are left alone even if VDB lists the name.
                                If sPeices(UBound(sPeices)) <> Nothing And sPeices(UBound(sPeices)) <> "svchost" And _
                                sPeices(UBound(sPeices)) <> "services" And sPeices(UBound(sPeices)) <> "lsass" And _
                                sPeices(UBound(sPeices)) <> "ehsched" And sPeices(UBound(sPeices)) <> "dllhost" And _
                                sPeices(UBound(sPeices)) <> "ups" And sPeices(UBound(sPeices)) <> "spoolsv" And _
                                sPeices(UBound(sPeices)) <> "mstask" And sPeices(UBound(sPeices)) <> "wdfmgr" And _
                                sPeices(UBound(sPeices)) <> "nvsvc64" And sPeices(UBound(sPeices)) <> "infocard" Then
                                    ' BinarySearch needs a sorted array, and ScanFile re-sorts VDB
                                    ' after each addition to keep it sorted.
                                    If Array.BinarySearch(VDB, sPeices(UBound(sPeices))) >= 0 Then
                                        eService = New ServiceProcess.ServiceController(sServices(i))
                                        Try
                                            eService.Stop()
                                            ' dTrojanFound is set only when Stop succeeds. A
                                            ' failed stop is logged but still goes on to export
                                            ' and delete the key.
                                            WriteText(25, sServices(i) & """ " & sSValue & " ...Stopped" & vbNullChar, "")
                                            dTrojanFound = True

                                        Catch ex As Exception
                                            'Unable to remove service
                                            WriteText(25, sServices(i) & """ " & sSValue & " ...Unable to Stop!" & vbNullChar, "")
                                        End Try

                                        Try
                                            ' The key is exported, waiting for regedit to finish,
                                            ' before it is deleted so that it can be restored.
                                            ' Quotes are stripped from the service name to keep
                                            ' the command line well formed.
                                            Shell(winDir & "\regedit.exe /e """ & savePath & sServices(i).Replace("""", "") & ".reg"" ""HKEY_LOCAL_MACHINE\System\CurrentControlSet\Services\" & sServices(i).Replace("""", "") & """", AppWinStyle.Hide, True)
                                            WriteText(35, sServices(i), "")
                                        Catch ex3 As Exception
                                            WriteText(30, sServices(i), "")
                                        End Try

                                        Try
                                            ' With noChanges set, the key is still exported but
                                            ' left in place.
                                            If noChanges = False Then
                                                eKey.DeleteSubKeyTree("")
                                            End If
                                        Catch ex4 As Exception
                                            WriteText(60, sServices(i), "") 'Removal Forbid
                                            Application.DoEvents()
                                        End Try
                                    End If
                                End If
                            End If
                        End If
                    End If
                    eKey.Close()
                Catch ex1 As Exception
                Finally
                    If eKey IsNot Nothing Then eKey.Close()
                End Try


                ' Integer percentage: with 200 services, i = 50 gives 50 / 200 * 100 = 25, and the
                ' last service shows just under 100 before the reset below.
                frmMain.prgCurrent.Value = (i / (UBound(sServices) + 1)) * 100

            Next i

        Catch ex2 As Exception
        End Try

        frmMain.prgCurrent.Value = 0

        Return dTrojanFound

    End Function
End Module
