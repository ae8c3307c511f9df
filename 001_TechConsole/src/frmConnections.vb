''' <summary>
''' Dialog that runs an external network configuration program, then clears the main form's password
''' box and hides itself rather than closing, so the same instance can be shown again.
''' </summary>
Public Class frmConnections

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The branches differ only in the extra -r argument and whether the minimized window takes
    ''' focus.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Me.optDALSALORWiFi.Checked = True Then
            Me.lblWiFiWarning.Visible = True
            Me.Button1.Enabled = False
            Me.Button2.Enabled = False
            ' Repaints the warning and disabled buttons before the blocking Shell call stalls the
            ' UI thread.
            Application.DoEvents()
            ' The final True makes Shell wait for the program to exit, keeping the form locked
            ' until then.
            Shell(Chr(34) + "\Program Files\DALSALORApps\NetworkConfig\NetworkConfig.exe" + Chr(34), AppWinStyle.MinimizedNoFocus, True)
            frmMain.txtPassword.Text = ""
            Me.lblWiFiWarning.Visible = False
            Me.Button1.Enabled = True
            Me.Button2.Enabled = True
            Me.Hide()
        Else
            Me.lblWiFiWarning.Visible = True
            Me.Button1.Enabled = False
            Me.Button2.Enabled = False
            Application.DoEvents()
            Shell(Chr(34) + "\Program Files\DALSALORApps\NetworkConfig\NetworkConfig.exe" + Chr(34) + " -r", AppWinStyle.MinimizedFocus, True)
            frmMain.txtPassword.Text = ""
            Me.lblWiFiWarning.Visible = False
            Me.Button1.Enabled = True
            Me.Button2.Enabled = True
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Cancel path: runs nothing but still clears the password.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        frmMain.txtPassword.Text = ""
        Me.Hide()
    End Sub

    Private Sub frmConnections_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
