''' <summary>
''' On load the dialog takes its captions from GUI_ABOUT and GUI_OK and shows
''' Application.ProductVersion and frmMain.VDB_VER. OK only closes it. The FormClosed handler runs
''' however the dialog is closed, gives frmMain's About button back its colours and enables it
''' again.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = GUI_ABOUT
        cmdOK.Text = GUI_OK
        lblVersion.Text = "Version: " & Application.ProductVersion
        lblVDB.Text = "Virus Database: " & frmMain.VDB_VER
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub frmAbout_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Give the About button back the look that cmdAbout_Click greyed out
        frmMain.cmdAbout.FlatAppearance.BorderColor = System.Drawing.Color.White
        frmMain.cmdAbout.BackColor = System.Drawing.Color.Black
        frmMain.cmdAbout.ForeColor = System.Drawing.Color.White
        frmMain.cmdAbout.Enabled = True
    End Sub
End Class
