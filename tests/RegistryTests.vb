Imports Microsoft.Win32

<TestFixture>
Public Class RegistryTests
    Private Const RUN_KEY As String = "Software\Microsoft\Windows\CurrentVersion\Run"

    <TearDown>
    Public Sub RemoveTestEntries()
        ' Test keys live under Software\MVRTest and test Run values start with MVRTest, so only
        ' those are removed. The False argument means a missing tree is no error.
        Registry.CurrentUser.DeleteSubKeyTree("Software\MVRTest", False)
        ' CreateSubKey opens Run writable and creates it if absent, which DeleteValue needs.
        Dim run As RegistryKey = Registry.CurrentUser.CreateSubKey(RUN_KEY)
        For Each name As String In run.GetValueNames()
            If name.StartsWith("MVRTest") Then run.DeleteValue(name)
        Next
        run.Close()
    End Sub

    Private Function RunValue(ByVal name As String) As Object
        Using run As RegistryKey = Registry.CurrentUser.OpenSubKey(RUN_KEY)
            Return run.GetValue(name)
        End Using
    End Function

    <Test>
    Public Sub EnumRegValuesAppendsAcrossKeys()
        Dim a As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\MVRTest\A")
        Dim b As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\MVRTest\B")
        a.SetValue("a1", "one")
        a.SetValue("a2", "two")
        b.SetValue("b1", "three")
        ' Both arrays start as Nothing, so the first call fills indices 0 and 1 from a, and the
        ' second call appends b1 at index 2.
        Dim names() As String = Nothing, values() As String = Nothing

        mdlRegistry.EnumRegValues(a, names, values)
        mdlRegistry.EnumRegValues(b, names, values)

        ' EquivalentTo ignores order. The name-to-value pairing is checked through b1's own index
        ' instead.
        Assert.That(names, [Is].EquivalentTo({"a1", "a2", "b1"}))
        Assert.That(values(Array.IndexOf(names, "b1")), [Is].EqualTo("three"))
        Assert.That(values, [Is].EquivalentTo({"one", "two", "three"}))
    End Sub

    <Test>
    Public Sub ScanRegistryRemovesRunValuesNamedInVDB()
        PrepareScan()
        Using run As RegistryKey = Registry.CurrentUser.CreateSubKey(RUN_KEY)
            ' With the quotes and /s stripped, the last piece MsnPics.exe loses its four-character
            ' extension and becomes msnpics, which must be in VDB. The test expects notepad not to
            ' match.
            run.SetValue("MVRTestBad", """C:\Windows\MsnPics.exe"" /s")
            run.SetValue("MVRTestGood", "C:\Windows\notepad.exe")
        End Using

        ' With noChanges the Run keys open read-only and a match is only reported, so the value
        ' must stay.
        noChanges = True
        Assert.That(ScanRegistry(), [Is].True)
        Assert.That(RunValue("MVRTestBad"), [Is].Not.Null)

        noChanges = False
        Assert.That(ScanRegistry(), [Is].True)
        Assert.That(RunValue("MVRTestBad"), [Is].Null)
        Assert.That(RunValue("MVRTestGood"), [Is].Not.Null)
        Assert.That(ReadLog(), Does.Contain("Removed registry value: HKEY_CURRENT_USER\").And.Contain("\MVRTestBad"))
        ' Nothing matches any more, and ScanRegistry returns True only when a value matched.
        Assert.That(ScanRegistry(), [Is].False)
    End Sub

    <Test>
    Public Sub SmartScanRegistryFindsRunFileByMD5()
        PrepareScan()
        File.WriteAllText(programFilesDir & "\update.exe", EICAR)
        ' Only the file's content marks it here. The test expects the path in identifiedByMD5 and
        ' the base name update added to VDB.
        Registry.CurrentUser.CreateSubKey(RUN_KEY).SetValue("MVRTestMD5", """" & programFilesDir & "\update.exe"" /run")

        Assert.That(SmartScanRegistry(), [Is].True)
        Assert.That(identifiedByMD5, Does.Contain(programFilesDir & "\update.exe"))
        Assert.That(VDB, Does.Contain("update"))
    End Sub
End Class
