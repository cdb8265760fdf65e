Public Class frmCrash
    Inherits System.Windows.Forms.Form

#Region "Private Const"
    Private Const APP_CRASH_URL As String = "https://www.toolvendor.example/app/cra/crashanalysis.php"
#End Region

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSend.Click
        Dim VersionNumber As Double
        Dim Email As String

        'Diable the Ok as Cancel button so people don't press them twice (and send a piss load of data)
        cmdSend.Enabled = False
        cmdDontSend.Enabled = False

        'Get the build number
        VersionNumber = Val(System.Windows.Forms.Application.ProductVersion)

        'Get the Email and Base64 and UrlEncode it
        If chkEmail.Checked Then
            'Encode with UTF8 base64
            Email = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(txtEmail.Text))
        Else
            'The user didn't want to give us an Email
            Email = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes("&lt;No Email&gt;"))
        End If
        ' Base64 output can hold '+', '/' and '=', which would split or corrupt the form fields
        ' unless URL-encoded.
        Email = System.Web.HttpUtility.UrlEncode(Email) 'Url Encode it.

        'Post the data
        Dim Dataz As String = "Email=" & Email _
                  & "&VID=" & SerialNumber _
                  & "&Ver=" & VersionNumber & " " & frmMain.VDB_VER _
                  & "&EPos=" & currExecPos _
                  & "&Data=" & System.Web.HttpUtility.UrlEncode(Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Replace(reportData, ControlChars.CrLf, "<br>")))) 'Encode with UTF8 base64
        ' Any network or server failure is swallowed, so the dialog always closes.
        Try
            Dim oHTTP As System.Net.HttpWebRequest = System.Net.HttpWebRequest.Create(APP_CRASH_URL)

            'Post it!
            oHTTP.Method = "POST"
            oHTTP.ContentType = "application/x-www-form-urlencoded"
            ' This is a character count. It matches the UTF-8 byte count written below only while
            ' every field is ASCII.
            oHTTP.ContentLength = Dataz.Length
            oHTTP.Credentials = Nothing

            Dim oStream As System.IO.Stream = oHTTP.GetRequestStream()
            oStream.Write(System.Text.Encoding.UTF8.GetBytes(Dataz), 0, Dataz.Length)

            ' Lets queued window messages run between blocking calls. The disabled buttons stop a
            ' second send from starting.
            Application.DoEvents()

            oStream.Close()

            'Give us the response
            Dim oResponse As System.Net.WebResponse = oHTTP.GetResponse()

            'Get the handle to the response stream
            Dim oResponseStream As System.IO.Stream = oResponse.GetResponseStream()

            Application.DoEvents()

            'Create the processing stream
            Dim oStreamReader As New System.IO.StreamReader(oResponseStream)

            'Read the response (we are basically expecting an OK response)
            Dim ResponseData As String = oStreamReader.ReadToEnd()
            oStreamReader.Close()
            oResponse.Close()

            Application.DoEvents()
        Catch ex As Exception
            'Whatever :|
        End Try

        'Close the form
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDontSend.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub frmCrash_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim blacklinepen As New Pen(Color.Black, 1)
        Dim g As System.Drawing.Graphics = Me.CreateGraphics
        ' y=220 falls between Label2's bottom (42+177=219) and chkEmail's top (231).
        g.DrawLine(blacklinepen, 0, 220, Me.Width, 220)
        blacklinepen.Dispose()
        g.Dispose()
    End Sub

    Private Sub chkEmail_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEmail.CheckedChanged
        ' txtEmail starts disabled, so an address can only be typed after opting in.
        txtEmail.Enabled = chkEmail.Checked
    End Sub

    Private Sub lilblPrivacy_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lilblPrivacy.LinkClicked
        Process.Start("http://www.toolvendor.example/disclaimer.php")
    End Sub
End Class
