<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.txtDetails = New System.Windows.Forms.TextBox()
        Me.prgCurrent = New System.Windows.Forms.ProgressBar()
        Me.prgTotal = New System.Windows.Forms.ProgressBar()
        Me.lblCurrentOperation = New System.Windows.Forms.Label()
        Me.lblTotalProgress = New System.Windows.Forms.Label()
        Me.lblDetails = New System.Windows.Forms.Label()
        Me.cmbLanguages = New System.Windows.Forms.ComboBox()
        Me.mnuBlank = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmdAbout = New System.Windows.Forms.Button()
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.tmrColourShift = New System.Windows.Forms.Timer(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblProg = New System.Windows.Forms.Label()
        Me.chckNoChanges = New System.Windows.Forms.CheckBox()
        Me.tmrPrep = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtDetails
        '
        Me.txtDetails.BackColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(52, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.txtDetails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDetails.ForeColor = System.Drawing.Color.White
        Me.txtDetails.Location = New System.Drawing.Point(9, 239)
        Me.txtDetails.Multiline = True
        Me.txtDetails.Name = "txtDetails"
        Me.txtDetails.ReadOnly = True
        Me.txtDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDetails.Size = New System.Drawing.Size(470, 121)
        Me.txtDetails.TabIndex = 0
        Me.txtDetails.Visible = False
        '
        'prgCurrent
        '
        Me.prgCurrent.Location = New System.Drawing.Point(8, 128)
        Me.prgCurrent.Name = "prgCurrent"
        Me.prgCurrent.Size = New System.Drawing.Size(468, 29)
        Me.prgCurrent.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.prgCurrent.TabIndex = 1
        Me.prgCurrent.Visible = False
        '
        'prgTotal
        '
        Me.prgTotal.Location = New System.Drawing.Point(8, 184)
        Me.prgTotal.Name = "prgTotal"
        Me.prgTotal.Size = New System.Drawing.Size(468, 29)
        Me.prgTotal.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.prgTotal.TabIndex = 2
        Me.prgTotal.Visible = False
        '
        'lblCurrentOperation
        '
        Me.lblCurrentOperation.AutoSize = True
        Me.lblCurrentOperation.Font = New System.Drawing.Font("Verdana", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentOperation.ForeColor = System.Drawing.Color.White
        Me.lblCurrentOperation.Location = New System.Drawing.Point(8, 109)
        Me.lblCurrentOperation.Name = "lblCurrentOperation"
        Me.lblCurrentOperation.Size = New System.Drawing.Size(144, 16)
        Me.lblCurrentOperation.TabIndex = 3
        Me.lblCurrentOperation.Text = "Current Operation:"
        Me.lblCurrentOperation.Visible = False
        '
        'lblTotalProgress
        '
        Me.lblTotalProgress.AutoSize = True
        Me.lblTotalProgress.Font = New System.Drawing.Font("Verdana", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalProgress.ForeColor = System.Drawing.Color.White
        Me.lblTotalProgress.Location = New System.Drawing.Point(8, 165)
        Me.lblTotalProgress.Name = "lblTotalProgress"
        Me.lblTotalProgress.Size = New System.Drawing.Size(117, 16)
        Me.lblTotalProgress.TabIndex = 4
        Me.lblTotalProgress.Text = "Total Progress:"
        Me.lblTotalProgress.Visible = False
        '
        'lblDetails
        '
        Me.lblDetails.AutoSize = True
        Me.lblDetails.Font = New System.Drawing.Font("Verdana", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDetails.ForeColor = System.Drawing.Color.White
        Me.lblDetails.Location = New System.Drawing.Point(8, 220)
        Me.lblDetails.Name = "lblDetails"
        Me.lblDetails.Size = New System.Drawing.Size(63, 16)
        Me.lblDetails.TabIndex = 5
        Me.lblDetails.Text = "Details:"
        Me.lblDetails.Visible = False
        '
        'cmbLanguages
        '
        Me.cmbLanguages.BackColor = System.Drawing.Color.Black
        Me.cmbLanguages.ContextMenuStrip = Me.mnuBlank
        Me.cmbLanguages.DropDownHeight = 400
        Me.cmbLanguages.Enabled = False
        Me.cmbLanguages.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbLanguages.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.cmbLanguages.ForeColor = System.Drawing.Color.White
        Me.cmbLanguages.FormattingEnabled = True
        Me.cmbLanguages.IntegralHeight = False
        Me.cmbLanguages.Items.AddRange(New Object() {"Shqip", "لعربية", "Brasileiro", "简体中文", "繁體中文", "Dansk", "Nederlands", "English", "Eesti", "Français", "Deutsch", "Ελληνικά", "עברית", "Magyar", "Italiano", "한국어", "Norsk", "Polski", "Português", "Русский", "Español", "Svenska", "Türkçe"})
        Me.cmbLanguages.Location = New System.Drawing.Point(184, 72)
        Me.cmbLanguages.Name = "cmbLanguages"
        Me.cmbLanguages.Size = New System.Drawing.Size(104, 24)
        Me.cmbLanguages.TabIndex = 6
        Me.cmbLanguages.Text = "English"
        Me.cmbLanguages.Visible = False
        '
        'mnuBlank
        '
        Me.mnuBlank.Name = "mnuBlank"
        Me.mnuBlank.Size = New System.Drawing.Size(61, 4)
        '
        'cmdAbout
        '
        Me.cmdAbout.BackColor = System.Drawing.Color.Black
        Me.cmdAbout.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdAbout.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdAbout.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAbout.Location = New System.Drawing.Point(352, 72)
        Me.cmdAbout.Name = "cmdAbout"
        Me.cmdAbout.Size = New System.Drawing.Size(113, 24)
        Me.cmdAbout.TabIndex = 7
        Me.cmdAbout.Text = "About"
        Me.cmdAbout.UseVisualStyleBackColor = False
        Me.cmdAbout.Visible = False
        '
        'cmdStart
        '
        Me.cmdStart.BackColor = System.Drawing.Color.Black
        Me.cmdStart.Enabled = False
        Me.cmdStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdStart.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStart.Location = New System.Drawing.Point(140, 372)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(81, 25)
        Me.cmdStart.TabIndex = 8
        Me.cmdStart.Text = "START"
        Me.cmdStart.UseVisualStyleBackColor = False
        Me.cmdStart.Visible = False
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.Color.Black
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdClose.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.Location = New System.Drawing.Point(254, 372)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(81, 25)
        Me.cmdClose.TabIndex = 9
        Me.cmdClose.Text = "CLOSE"
        Me.cmdClose.UseVisualStyleBackColor = False
        Me.cmdClose.Visible = False
        '
        'tmrColourShift
        '
        Me.tmrColourShift.Enabled = True
        Me.tmrColourShift.Interval = 10
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(23, Byte), Integer), CType(CType(19, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(-1, 408)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 25)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Status:"
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(23, Byte), Integer), CType(CType(19, Byte), Integer))
        Me.lblStatus.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.lblStatus.Location = New System.Drawing.Point(55, 408)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(438, 35)
        Me.lblStatus.TabIndex = 11
        Me.lblStatus.Text = "Loading..."
        '
        'lblProg
        '
        Me.lblProg.Font = New System.Drawing.Font("Verdana", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProg.ForeColor = System.Drawing.Color.White
        Me.lblProg.Location = New System.Drawing.Point(389, 109)
        Me.lblProg.Name = "lblProg"
        Me.lblProg.Size = New System.Drawing.Size(87, 16)
        Me.lblProg.TabIndex = 12
        '
        'chckNoChanges
        '
        Me.chckNoChanges.AutoSize = True
        Me.chckNoChanges.Location = New System.Drawing.Point(368, 374)
        Me.chckNoChanges.Name = "chckNoChanges"
        Me.chckNoChanges.Size = New System.Drawing.Size(85, 17)
        Me.chckNoChanges.TabIndex = 13
        Me.chckNoChanges.Text = "No Changes"
        Me.chckNoChanges.UseVisualStyleBackColor = True
        Me.chckNoChanges.Visible = False
        '
        'tmrPrep
        '
        Me.tmrPrep.Enabled = True
        Me.tmrPrep.Interval = 1000
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(177, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(432, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 20)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Beta"
        Me.Label1.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(52, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(482, 429)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chckNoChanges)
        Me.Controls.Add(Me.lblProg)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.cmbLanguages)
        Me.Controls.Add(Me.cmdAbout)
        Me.Controls.Add(Me.lblDetails)
        Me.Controls.Add(Me.lblTotalProgress)
        Me.Controls.Add(Me.lblCurrentOperation)
        Me.Controls.Add(Me.prgTotal)
        Me.Controls.Add(Me.prgCurrent)
        Me.Controls.Add(Me.txtDetails)
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MSN Virus Remover                       Virus Database  "
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtDetails As System.Windows.Forms.TextBox
    Friend WithEvents prgCurrent As System.Windows.Forms.ProgressBar
    Friend WithEvents prgTotal As System.Windows.Forms.ProgressBar
    Friend WithEvents lblCurrentOperation As System.Windows.Forms.Label
    Friend WithEvents lblTotalProgress As System.Windows.Forms.Label
    Friend WithEvents lblDetails As System.Windows.Forms.Label
    Friend WithEvents cmbLanguages As System.Windows.Forms.ComboBox
    Friend WithEvents mnuBlank As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmdAbout As System.Windows.Forms.Button
    Friend WithEvents cmdStart As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents tmrColourShift As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblProg As System.Windows.Forms.Label
    Friend WithEvents chckNoChanges As System.Windows.Forms.CheckBox
    Friend WithEvents tmrPrep As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
