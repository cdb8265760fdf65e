''' <summary>
''' Runs first and checks the state the program's start leaves: English captions, the working
''' controls visible and enabled, and the three databases loaded.
''' </summary>
<TestFixture, Order(1)>
Public Class StartTests

    <Test>
    Public Sub StartLoadsDatabasesAndShowsTheWindowInEnglish()
        Dim f As frmMain = Loaded()

        Assert.That(f.Text, Does.EndWith("7.31"))
        Assert.That(f.lblCurrentOperation.Text, [Is].EqualTo("Current Operation:"))
        Assert.That(f.cmdStart.Text, [Is].EqualTo("START"))
        For Each c As Control In New Control() {f.cmbLanguages, f.cmdAbout, f.cmdStart, f.cmdClose, f.txtDetails, f.prgTotal}
            Assert.That(c.Visible And c.Enabled, c.Name)
        Next
        ' Ordered matters because the scans look names up with Array.BinarySearch, which needs
        ' sorted arrays.
        Assert.That(VDB, Does.Contain("svchost").And.Contain("msnpics").And.Ordered)
        Assert.That(MD5DB, Does.Contain("44D88612FEA8A8F36DE82E1278ABB02F").And.Ordered)
        Assert.That(HostsDB, Does.Contain("www.toolsite.example").And.Ordered)
        ' An empty host name would match blank hosts lines, so none may be loaded.
        Assert.That(HostsDB, Has.None.Empty)
        ' The README's test command passes "nochanges" on the command line.
        Assert.That(f.chckNoChanges.Checked And f.chckNoChanges.Visible)
    End Sub
End Class
