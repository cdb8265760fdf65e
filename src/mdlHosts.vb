Imports System.IO

Module mdlHosts

    ''' <summary>
    ''' Comments out hosts lines whose last host name is in HostsDB, then sets the file to
    ''' read-only.
    ''' </summary>
    Sub ScanHosts()

        'Hosts system variables.
        Dim HostsChanged As Boolean
        Dim HCount As Long
        Dim CurrLine() As String
        Dim Reader As StreamReader
        Dim Writer As StreamWriter
        Dim BasicContent As String
        Dim Content() As String = Nothing

        'Start scanning.
        If File.Exists(sysDir & "\drivers\etc\hosts") Then 'Check if the hosts file is available.
            Try
                File.SetAttributes(sysDir & "\drivers\etc\hosts", FileAttributes.Normal)
                Try 'Try to read the content of the hosts file.
                    Reader = New StreamReader(sysDir & "\drivers\etc\hosts")
                    BasicContent = Reader.ReadToEnd
                    Reader.Close()
                    Content = Split(BasicContent, vbCrLf)
                    For HCount = 0 To UBound(Content)
                        If Left(Content(HCount), 1) <> "#" AndAlso Content(HCount) <> Nothing Then 'Check if a line is not commented or empty.
                            Content(HCount) = Content(HCount).Replace(vbTab, "    ") 'Replace tabs for whitespaces.
                            CurrLine = Split(Content(HCount), " ")
                            ' BinarySearch needs HostsDB sorted by the default comparer, or
                            ' entries can be missed. Only the last space-separated token is
                            ' compared.
                            If Array.BinarySearch(HostsDB, CurrLine(UBound(CurrLine))) >= 0 Then 'Check if the current line is a common match with MSN Virus Remover's CA ID.
                                WriteText(95, Content(HCount), "") 'Disabled Hosts
                                HostsChanged = True
                                ' The marker starts with "#", so this line counts as commented
                                ' from now on.
                                Content(HCount) = "#<MVR Remove Me>"
                            End If
                        End If
                    Next
                Catch ex As Exception
                    WriteText(90, "", "") 'Read Hosts Error
                End Try
            Catch ex As Exception
                WriteText(85, "", "") 'Attrib Error
            End Try
            ' If the attribute change or the read failed, HostsChanged stays False and the file is
            ' not rewritten.
            If HostsChanged = True Then 'Write the content.
                If noChanges = False Then
                    Try
                        Writer = New StreamWriter(sysDir & "\drivers\etc\hosts", False)
                        BasicContent = Join(Content, vbCrLf)
                        ' Removing the marker leaves an empty line where each matched entry stood.
                        BasicContent = BasicContent.Replace("#<MVR Remove Me>", Nothing)
                        Writer.Write(BasicContent)
                        Writer.Close()
                    Catch ex As Exception
                        WriteText(100, "", "") 'Write Hosts Error
                    End Try
                    Application.DoEvents()
                End If
            End If
            Try
                ' Applied whether or not anything changed. A failure here is ignored.
                File.SetAttributes(sysDir & "\drivers\etc\hosts", FileAttributes.ReadOnly)
            Catch ex As Exception
            End Try
        End If

    End Sub

End Module
