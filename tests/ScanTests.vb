Imports Microsoft.Win32

<TestFixture>
Public Class ScanTests
    Private Const RUN_KEY As String = "Software\Microsoft\Windows\CurrentVersion\Run"
    ''' <summary>
    ''' Service keys sit under HKLM, so the teardown also clears this key there.
    ''' </summary>
    Private Const SERVICE_KEY As String = "System\CurrentControlSet\Services\MVRTestSvc"

    <TearDown>
    Public Sub RemoveRegistryEntries()
        Using run As RegistryKey = Registry.CurrentUser.CreateSubKey(RUN_KEY)
            ' False makes a value that is already gone no error.
            run.DeleteValue("MVRTestScan", False)
        End Using
        Registry.LocalMachine.DeleteSubKeyTree(SERVICE_KEY, False)
    End Sub

    ''' <summary>
    ''' A VDB-named file in winDir, a hosts entry from HostsDB, and a file whose MD5 is in MD5DB
    ''' behind a Run value.
    ''' </summary>
    Private Sub PlantInfection()
        PrepareScan()
        ' The scan should find msnpics in winDir by name alone.
        File.WriteAllText(winDir & "\msnpics.exe", "worm")
        ' One harmless localhost line and one line for a host listed in HostsDB.
        File.WriteAllText(sysDir & "\drivers\etc\hosts", "127.0.0.1 localhost" & vbCrLf & "127.0.0.1 www.toolsite.example")
        File.WriteAllText(programFilesDir & "\update.exe", EICAR)
        Using run As RegistryKey = Registry.CurrentUser.CreateSubKey(RUN_KEY)
            ' Quoted path with an argument, so the Run value has to be cleaned up before the file
            ' is found.
            run.SetValue("MVRTestScan", """" & programFilesDir & "\update.exe"" /run")
        End Using
    End Sub

    Private Function RunValue() As Object
        Using run As RegistryKey = Registry.CurrentUser.OpenSubKey(RUN_KEY)
            Return run.GetValue("MVRTestScan")
        End Using
    End Function

    <Test>
    Public Sub ScanBacksUpAndRemovesWhatItFinds()
        PlantInfection()

        ' Every modal box during the scan is answered OK.
        Answering(DialogResult.OK, AddressOf StartScan)

        ' Each removed file leaves exactly one backup in savePath, named with a prefix, " - ", the
        ' original name and .back.
        Assert.That(Directory.GetFiles(savePath, "* - msnpics.exe.back"), Has.Length.EqualTo(1))
        Assert.That(Directory.GetFiles(savePath, "* - update.exe.back"), Has.Length.EqualTo(1))
        ' Neither planted file may remain.
        Assert.That(File.Exists(winDir & "\msnpics.exe") Or File.Exists(programFilesDir & "\update.exe"), [Is].False)
        ' The listed host's entry is gone, while localhost stays.
        Assert.That(File.ReadAllText(sysDir & "\drivers\etc\hosts"), Does.Not.Contain("toolsite").And.Contain("localhost"))
        Assert.That(RunValue(), [Is].Null)
        Assert.That(ReadLog(), Does.Contain("Removed: " & winDir & "\msnpics.exe").And.Contain("Scan complete."))
        Assert.That(Loaded().txtDetails.Text, Does.Contain("SmartScan identified: " & programFilesDir & "\update.exe"))
        ' A full scan ends with total progress at 100.
        Assert.That(Loaded().prgTotal.Value, [Is].EqualTo(100))
    End Sub

    <Test>
    Public Sub NoChangesScanReportsButChangesNothing()
        PlantInfection()
        noChanges = True
        ' A fresh, empty run record with the write pointer at 0.
        runInfo = New FileStream(tempFolder & "MVR.rec", FileMode.Create)
        runPtr = 0

        ' Every box is answered No in this run.
        Answering(DialogResult.No, AddressOf StartScan)
        runInfo.Close()

        Assert.That(Directory.GetFiles(savePath, "* - msnpics.exe.back"), Has.Length.EqualTo(1))
        ' The backup is still written, but both files must stay in place.
        Assert.That(File.Exists(winDir & "\msnpics.exe") And File.Exists(programFilesDir & "\update.exe"))
        Assert.That(File.ReadAllText(sysDir & "\drivers\etc\hosts"), Does.Contain("www.toolsite.example"))
        Assert.That(RunValue(), [Is].Not.Null)
        ' The hosts entry is reported, while the file keeps it.
        Assert.That(ReadLog(), Does.Contain("Disabled hosts entry: 127.0.0.1 www.toolsite.example"))
        ' The run record must still be empty after a no-changes scan.
        Assert.That(New FileInfo(tempFolder & "MVR.rec").Length, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub KillFilesSparesNamesPerFolderAndResetsItsResult()
        PrepareScan()
        ' Only these two names are listed, so the outcome depends only on the files planted below.
        VDB = New String() {"explorer", "msnpics"}
        ' explorer.exe in winDir must survive, while the same name in sysDir goes: the listed name
        ' is spared in some folders only.
        File.WriteAllText(winDir & "\explorer.exe", "shell")
        File.WriteAllText(sysDir & "\explorer.exe", "worm")
        Directory.CreateDirectory(sysDrv & "MessengerPlus")
        File.WriteAllText(sysDrv & "MessengerPlus\msnpics.exe", "worm")
        ' A file this process may not remove: the refusal is logged after its backup.
        identifiedByMD5 = {"\proc\version"}

        Assert.That(KillFiles(), [Is].True)
        ' The copy in winDir is the spared one.
        Assert.That(File.Exists(winDir & "\explorer.exe"), [Is].True)
        Assert.That(File.Exists(sysDir & "\explorer.exe") Or File.Exists(sysDrv & "MessengerPlus\msnpics.exe"), [Is].False)
        ' The backup line names the file alone (version). The refusal line gives the full path.
        Assert.That(ReadLog(), Does.Contain("Backed up: version").And.Contain("Removal refused: \proc\version"))
        identifiedByMD5 = Nothing
        ' With identifiedByMD5 cleared and the planted files gone, KillFiles must return False, so
        ' its result does not carry over from the previous call.
        Assert.That(KillFiles(), [Is].False)
    End Sub

    <Test>
    Public Sub ScanHostsRemovesListedEntriesOnlyAndLeavesTheFileReadOnly()
        PrepareScan()
        Dim hosts As String = sysDir & "\drivers\etc\hosts"
        ' A commented line, a tab-separated entry for a listed host, and localhost.
        File.WriteAllText(hosts, "# 127.0.0.1 www.toolsite.example" & vbCrLf & "127.0.0.1" & vbTab & "www.toolsite.example" & vbCrLf & "127.0.0.1 localhost")

        ScanHosts()

        ' Only the active tab-separated entry is emptied and its CRLF kept, which leaves a blank
        ' line. The commented line stays even though it names the same host.
        Assert.That(File.ReadAllText(hosts), [Is].EqualTo("# 127.0.0.1 www.toolsite.example" & vbCrLf & vbCrLf & "127.0.0.1 localhost"))
        ' After the rewrite the hosts file must carry the ReadOnly attribute.
        Assert.That(File.GetAttributes(hosts) And FileAttributes.ReadOnly, [Is].EqualTo(FileAttributes.ReadOnly))
    End Sub

    <Test>
    Public Sub ScanServicesReportsAListedServiceAndDeletesItsKeyUnlessNoChanges()
        PrepareScan()
        Using service As RegistryKey = Registry.LocalMachine.CreateSubKey(SERVICE_KEY)
            ' The executable path is followed by an argument, so the scan must look past it to
            ' find msnpics.
            service.SetValue("ImagePath", sysDir & "\msnpics.exe -service")
        End Using

        noChanges = True
        ' This run only reports, so the service key must remain.
        ScanServices()
        Assert.That(Registry.LocalMachine.OpenSubKey(SERVICE_KEY), [Is].Not.Null)

        noChanges = False
        ' There is no service manager here, so the stop fails and nothing counts as stopped.
        Assert.That(ScanServices(), [Is].False)
        ' The key is deleted even though stopping the service failed.
        Assert.That(Registry.LocalMachine.OpenSubKey(SERVICE_KEY), [Is].Null)
        Assert.That(ReadLog(), Does.Contain("Service ""MVRTestSvc"" " & sysDir & "\msnpics.exe ...Unable to Stop!").IgnoreCase)
    End Sub

    <Test>
    Public Sub KillProcessesEndsListedProcessesOutsideSparedPlaces()
        PrepareScan()
        ' Processes carry Linux paths here; a backslash inside a file name stands for the Windows
        ' separator that KillProcesses splits on.
        sysDir = "/tmp/mvrproc/sys"
        ' Both names are listed, yet the svchost copy under sysDir must keep running.
        VDB = New String() {"msnpics", "svchost"}
        Dim worm As Process = StartCopyOfSleep("/tmp/mvrproc/bad\msnpics.exe")
        Dim spared As Process = StartCopyOfSleep(sysDir & "\svchost.exe")
        Try
            KillProcesses()

            ' Gives the ended process up to five seconds to exit.
            Assert.That(worm.WaitForExit(5000), [Is].True)
            Assert.That(spared.HasExited, [Is].False)
            Assert.That(ReadLog(), Does.Contain("Process ended: /tmp/mvrproc/bad\msnpics.exe"))
        Finally
            If Not worm.HasExited Then worm.Kill()
            If Not spared.HasExited Then spared.Kill()
        End Try
    End Sub

    Private Function StartCopyOfSleep(ByVal path As String) As Process
        ' Copies sleep to the wanted path and execs it there, so the process's main module reports
        ' that path. mkdir makes the sys folder both copies use.
        Dim p As Process = Process.Start("/bin/sh", "-c ""mkdir -p /tmp/mvrproc/sys && cp /bin/sleep '" & path & "' && exec '" & path & "' 60""")
        ' Waits until /proc shows the process and its main module has switched from the shell to
        ' the copied file, since exec happens after Process.Start returns.
        Pump(Function() New DirectoryInfo("/proc/" & p.Id).Exists AndAlso Process.GetProcessById(p.Id).MainModule.FileName = path)
        Return p
    End Function

    <Test>
    Public Sub FileNameCleanUpMD5HashFileAndExecPosRules()
        ' The quotes bound the path, so the spaces inside it survive and everything after the
        ' closing quote is dropped.
        Assert.That(FileNameCleanUp("""C:\Program Files\a b\Run.EXE"" /s -x"), [Is].EqualTo("C:\Program Files\a b\Run.EXE"))
        ' An unquoted path loses the space, the comma and the argument after its extension.
        Assert.That(FileNameCleanUp("c:\x\tool.cpl ,arg"), [Is].EqualTo("c:\x\tool.cpl"))
        ' A comma right after .dll stays in the result, together with Entry.
        Assert.That(FileNameCleanUp("c:\x\y.dll,Entry"), [Is].EqualTo("c:\x\y.dll,Entry"))
        ' A missing file hashes to an empty string.
        Assert.That(MD5HashFile(Root & "\missing.exe"), [Is].EqualTo(""))

        PrepareScan()
        runInfo = New FileStream(tempFolder & "MVR.rec", FileMode.Create)
        ' The record holds the 9-byte label with runPtr just after it.
        runInfo.Write(System.Text.Encoding.UTF8.GetBytes("ExecPos: "), 0, 9)
        runPtr = 9
        ' "1a" would end at byte 11. The expected file is 10 bytes, so the second call must
        ' rewrite from byte 9 and drop the "a".
        ExecPos("1a")
        ExecPos("1")
        runInfo.Close()
        Assert.That(File.ReadAllText(tempFolder & "MVR.rec"), [Is].EqualTo("ExecPos: 1"))
    End Sub
End Class
