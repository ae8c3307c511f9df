<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConnections
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.optDALSALORWiFi = New System.Windows.Forms.RadioButton()
        Me.optNonDALSALORWiFi = New System.Windows.Forms.RadioButton()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblWiFiWarning = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'optDALSALORWiFi
        '
        Me.optDALSALORWiFi.Location = New System.Drawing.Point(90, 78)
        Me.optDALSALORWiFi.Name = "optDALSALORWiFi"
        Me.optDALSALORWiFi.Size = New System.Drawing.Size(150, 20)
        Me.optDALSALORWiFi.TabIndex = 0
        Me.optDALSALORWiFi.Text = "DALSALOR Brown Wi-Fi"
        '
        'optNonDALSALORWiFi
        '
        Me.optNonDALSALORWiFi.Location = New System.Drawing.Point(90, 104)
        Me.optNonDALSALORWiFi.Name = "optNonDALSALORWiFi"
        Me.optNonDALSALORWiFi.Size = New System.Drawing.Size(150, 20)
        Me.optNonDALSALORWiFi.TabIndex = 1
        Me.optNonDALSALORWiFi.Text = "Non DALSALOR Wi-Fi"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(63, 209)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 30)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "OK"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(189, 209)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(72, 30)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(63, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(198, 63)
        Me.Label1.Text = "Please select the type of Wi-Fi Connection you are attempting to connect."
        '
        'lblWiFiWarning
        '
        Me.lblWiFiWarning.Location = New System.Drawing.Point(63, 143)
        Me.lblWiFiWarning.Name = "lblWiFiWarning"
        Me.lblWiFiWarning.Size = New System.Drawing.Size(198, 63)
        Me.lblWiFiWarning.Text = "Please wait, your settings are being applied.  This may take a few minutes."
        Me.lblWiFiWarning.Visible = False
        '
        'frmConnections
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(322, 299)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblWiFiWarning)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.optNonDALSALORWiFi)
        Me.Controls.Add(Me.optDALSALORWiFi)
        Me.MaximizeBox = False
        Me.Menu = Me.mainMenu1
        Me.MinimizeBox = False
        Me.Name = "frmConnections"
        Me.Text = "Connections"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents optDALSALORWiFi As System.Windows.Forms.RadioButton
    Friend WithEvents optNonDALSALORWiFi As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblWiFiWarning As System.Windows.Forms.Label

End Class
