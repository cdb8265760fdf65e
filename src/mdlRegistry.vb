Imports Microsoft.Win32

''' <summary>
''' Lists registry subkeys and values for the scans, and removes startup values whose program is
''' named in VDB.
''' </summary>
Module mdlRegistry

    Public Sub EnumSubKeys(ByVal key As RegistryKey, ByRef names() As String)
        names = key.GetSubKeyNames()
    End Sub

    ''' <summary>
    ''' Appends the key's value names and their data as text, so one pair of arrays can collect
    ''' several keys.
    ''' </summary>
    Public Sub EnumRegValues(ByVal key As RegistryKey, ByRef names() As String, ByRef values() As String)
        Dim valueNames() As String = key.GetValueNames()
        Dim first As Integer, i As Integer

        If valueNames.Length = 0 Then Exit Sub
        If names Is Nothing Then first = 0 Else first = UBound(names) + 1
        ReDim Preserve names(first + UBound(valueNames))
        ReDim Preserve values(first + UBound(valueNames))
        For i = 0 To UBound(valueNames)
            names(first + i) = valueNames(i)
            values(first + i) = Convert.ToString(key.GetValue(valueNames(i)))
        Next i
    End Sub

    ''' <summary>
    ''' Checks the values under Run, RunOnce and RunServices in HKLM and HKCU by program name, and
    ''' deletes each one whose name is in VDB unless noChanges is set. Returns True if any matched.
    ''' </summary>
    Public Function ScanRegistry() As Boolean
        Dim runKeys() As String = {"Run", "RunOnce", "RunServices"}
        Dim hive As RegistryKey, key As RegistryKey
        Dim names() As String, values() As String, sPeices() As String
        Dim fileName As String
        Dim k As Integer, i As Integer

        For k = 0 To 5
            If k < 3 Then hive = Registry.LocalMachine Else hive = Registry.CurrentUser
            Try
                key = hive.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\" & runKeys(k Mod 3), Not noChanges)
            Catch ex As Exception
                key = Nothing
            End Try
            If Not key Is Nothing Then
                names = Nothing
                values = Nothing
                EnumRegValues(key, names, values)
                If Not names Is Nothing Then
                    For i = 0 To UBound(names)
                        sPeices = Split(FileNameCleanUp(values(i)), "\")
                        fileName = sPeices(UBound(sPeices))
                        If fileName.Length > 4 Then
                            fileName = LCase(Left(fileName, fileName.Length - 4))
                            If Array.BinarySearch(VDB, fileName) >= 0 Then
                                WriteText(75, key.Name & "\" & names(i), "")
                                ScanRegistry = True
                                If noChanges = False Then key.DeleteValue(names(i), False)
                            End If
                        End If
                    Next i
                End If
                key.Close()
            End If
            frmMain.prgCurrent.Value = ((k + 1) / 6) * 100
            Application.DoEvents()
        Next k

        frmMain.prgCurrent.Value = 0
    End Function

End Module
