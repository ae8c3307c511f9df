<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.lblVersion = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.lnkSNUM = New System.Windows.Forms.LinkLabel
        Me.lnkCLOCK = New System.Windows.Forms.LinkLabel
        Me.lnkPROXY = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(55, 245)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(200, 15)
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(29, 180)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(261, 23)
        Me.txtPassword.TabIndex = 9
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(29, 209)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 33)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(218, 209)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 33)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(55, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(200, 65)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label8.Location = New System.Drawing.Point(36, 82)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(245, 20)
        Me.Label8.Text = "TechHelper:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lnkSNUM
        '
        Me.lnkSNUM.Location = New System.Drawing.Point(36, 102)
        Me.lnkSNUM.Name = "lnkSNUM"
        Me.lnkSNUM.Size = New System.Drawing.Size(245, 20)
        Me.lnkSNUM.TabIndex = 13
        Me.lnkSNUM.Text = "Get Serial Number (SNUM)"
        Me.lnkSNUM.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lnkCLOCK
        '
        Me.lnkCLOCK.Location = New System.Drawing.Point(36, 122)
        Me.lnkCLOCK.Name = "lnkCLOCK"
        Me.lnkCLOCK.Size = New System.Drawing.Size(245, 20)
        Me.lnkCLOCK.TabIndex = 14
        Me.lnkCLOCK.Text = "Adjust Time/Date/Zone (CLOCK)"
        Me.lnkCLOCK.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lnkPROXY
        '
        Me.lnkPROXY.Location = New System.Drawing.Point(36, 142)
        Me.lnkPROXY.Name = "lnkPROXY"
        Me.lnkPROXY.Size = New System.Drawing.Size(244, 24)
        Me.lnkPROXY.TabIndex = 15
        Me.lnkPROXY.Text = "Check Connection Status (PROXY)"
        Me.lnkPROXY.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lnkPROXY.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.ControlBox = False
        Me.Controls.Add(Me.lnkPROXY)
        Me.Controls.Add(Me.lnkCLOCK)
        Me.Controls.Add(Me.lnkSNUM)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblVersion)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.Text = "frmMain"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lnkSNUM As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkCLOCK As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkPROXY As System.Windows.Forms.LinkLabel

End Class
