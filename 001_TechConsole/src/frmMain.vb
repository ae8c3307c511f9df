Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "TechConsole"
        ' The version text is set here at load, since the designer leaves this label empty.
        lblVersion.Text = "TechConsole v.5.2012.2.27"

    End Sub

    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Trigger(txtPassword.Text)

    End Sub
    ''' <summary>
    ''' Runs one console command by name; the links pass fixed names, so tapped and typed commands
    ''' get the same cursor handling and input clearing.
    ''' </summary>
    Sub Trigger(ByVal c As String)

        Dim lret As Long
        Cursor.Current = Cursors.WaitCursor

        ' UCase makes matching case-insensitive, so "snum" and "SNUM" both run the serial number
        ' command.
        Select Case (UCase(c))
            Case "PROXY"
                CheckConnection()

            Case "CLOCK"
                lret = Shell("\windows\ctlpnl.exe cplmain.cpl,13")

            Case "REBOOT"
                lret = Shell("\application\warmboot.exe")

            Case "SNUM"
                MessageBox.Show("Serial Number:" & vbCr & GetSerialNumber(), "Serial Number", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

            Case "FILES"
                lret = Shell("\windows\explorer.exe")

            Case "IEXPLORE"
                lret = Shell("\windows\iesample.exe https://apps.example")

            Case "SCREENCAL"
                lret = Shell("\windows\ctlpnl.exe cplmain.cpl,9,1")

            Case "CONNECT"
                frmConnections.Show()

            Case "LOCALE"
                lret = Shell("\windows\ctlpnl.exe intlp.cpl")

            Case "PROGRAMS"
                lret = Shell("\windows\ctlpnl.exe cplmain.cpl,12")

            Case "RUNNINGPG"
                MsgBox("This option is not available on Windows CE platforms", MsgBoxStyle.Information, "Error")

            Case "POWER"
                lret = Shell("\windows\ctlpnl.exe cplmain.cpl,5,1")

            Case "RAM"
                lret = Shell("\windows\ctlpnl.exe cplmain.cpl,6,1")

            Case "MOBI"
                MOBI()

            Case "UNMOBI"
                UnMobi()

            Case "SLBACKUPDB"
                SLBackupDB()

            Case "SLRESTOREDB"
                SLRestoreDB()

            Case "PDBACKUPDB"
                PDBackupDB()

            Case "PDRESTOREDB"
                PDRestoreDB()

            Case "WIPETSL"
                WipeCYNENIA()

            Case "WIPETPD"
                WipeTPD()

            Case "WIPETPDR"
                WipeTPDR()


            ' Empty or unrecognised input lands here and shows the error before the box is
            ' cleared.
            Case Else
                MsgBox("The command entered in unknown", MsgBoxStyle.Critical, "Error")
                txtPassword.Text = ""


        End Select

        Cursor.Current = Cursors.Default
        ' The input is cleared after every command, so a command must be retyped to run again.
        txtPassword.Text = ""

    End Sub


    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Application.Exit()
        Me.Close()

    End Sub

    Private Sub lnkSNUM_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkSNUM.Click
        Trigger("SNUM")
    End Sub


    Private Sub lnkPROXY_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkPROXY.Click
        Trigger("PROXY")
    End Sub

    Private Sub lnkCLOCK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkCLOCK.Click
        Trigger("CLOCK")
    End Sub

End Class
