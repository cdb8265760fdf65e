''' <summary>
''' Clicks the main window's About button and checks the dialog's version lines. While the dialog is
''' open the button must be disabled. Closing the dialog with OK must leave the button enabled and
''' black again.
''' </summary>
<TestFixture>
Public Class AboutTests

    <Test>
    Public Sub AboutOpensTheDialogAndClosingItEnablesTheButtonAgain()
        Dim f As frmMain = Loaded()

        f.cmdAbout.PerformClick()
        Dim about As frmAbout = MSN_Virus_Remover.My.MyProject.Forms.frmAbout
        Assert.That(about.Visible, [Is].True)
        Assert.That(about.lblVersion.Text, [Is].EqualTo("Version: " & GetType(frmMain).Assembly.GetName().Version.ToString(3)))
        Assert.That(about.lblVDB.Text, Does.EndWith("7.31"))
        Assert.That(f.cmdAbout.Enabled, [Is].False)

        about.cmdOK.PerformClick()
        Assert.That(f.cmdAbout.Enabled, [Is].True)
        Assert.That(f.cmdAbout.BackColor, [Is].EqualTo(System.Drawing.Color.Black))
    End Sub
End Class
