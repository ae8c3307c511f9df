Module Module1

    Public Sub CheckConnection()
        If NetworkConnected() = False Then
            Cursor.Current = Cursors.Default
            MsgBox("Your host PC seesm to be disconnected from the network.", 16, "Please Cradle")
            Exit Sub

        Else
            Dim wMCTSL As New cyneniaService.cyneniaService
            Dim pMCTSL As cyneniaService.PingResponse
            Dim mRecvMCTSL As New cyneniaService.PingRequest
            mRecvMCTSL.key = "YOUR-PING-KEY"

            Try
                pMCTSL = wMCTSL.Ping(mRecvMCTSL)
                MsgBox("Connection Successful", 64, "Ping")
            Catch we As System.Net.WebException
                Cursor.Current = Cursors.Default
                MsgBox("Cannot Connect", 16, "Web Exception")
            Catch ex As Exception
                Cursor.Current = Cursors.Default
                MsgBox("Cannot Connect", 16, "Exception")
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End If
    End Sub

    Public Function NetworkConnected() As Boolean
        Dim bNetworked As Boolean
        Try
            bNetworked = (System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName()).AddressList(0).ToString <> System.Net.IPAddress.Parse("127.0.0.1").ToString)
        Catch ex As Exception
            'no network
            Return False
        End Try
        Return bNetworked

    End Function


    Public Function GetSerialNumber() As String

        Dim oTermInfo As New Symbol.ResourceCoordination.TerminalInfo

        GetSerialNumber = oTermInfo.ESN.ToString()

    End Function

    Sub MOBI()
        On Error Resume Next
        Dim myProcess As New System.Diagnostics.Process
        myProcess.StartInfo.FileName = "\application\cemobi.exe"
        myProcess.Start()
        myProcess.WaitForExit()

        frmMain.txtPassword.Text = ""

        myProcess.StartInfo.FileName = "\windows\startup\commloader.exe"
        myProcess.StartInfo.Arguments = "-connect"
        myProcess.Start()
        On Error GoTo 0
    End Sub


    Sub UnMobi()
        frmSplash.Show()
        Application.DoEvents()

        On Error Resume Next
        Dim myProcess As New System.Diagnostics.Process
        myProcess.StartInfo.FileName = "\windows\unload_cab.exe"
        myProcess.StartInfo.Arguments = "NET_XS_700M.CAB"
        myProcess.Start()
        myProcess.WaitForExit()

        myProcess.StartInfo.FileName = "\windows\mckiosk.exe"
        myProcess.StartInfo.Arguments = "-quit"
        myProcess.Start()
        myProcess.WaitForExit()

        myProcess.StartInfo.FileName = "\windows\startup\commloader.exe"
        myProcess.StartInfo.Arguments = "-exit"
        myProcess.Start()
        myProcess.WaitForExit()

        myProcess.StartInfo.FileName = "\windows\startup\commloader.exe"
        myProcess.StartInfo.Arguments = "-uninstall /w ""Soti Mobicontrol Device Agent"""
        myProcess.Start()

        myProcess.StartInfo.FileName = "\windows\unload.exe"
        myProcess.StartInfo.Arguments = """Soti Mobicontrol Device Agent"""
        myProcess.Start()


        System.IO.Directory.Delete("\application\lockdownimage", True)
        System.IO.Directory.Delete("\application\pacstore", True)
        System.IO.Directory.Delete("\pdbinfo", True)
        System.IO.File.Delete("\application\sotimic.reg")
        System.IO.File.Delete("\application\mcportal.htz")
        System.IO.File.Delete("\application\mcupdate.htz")
        System.IO.File.Delete("\application\pdb.ini")
        System.IO.File.Delete("\application\MCSetup.ini")
        System.IO.File.Delete("\windows\pkctrlsv.dll")
        System.IO.File.Delete("\windows\pkfsh.dll")
        System.IO.File.Delete("\windows\appmgr\soti mobicontrol device agent.dll")
        System.IO.File.Delete("\windows\appmgr\soti mobicontrol device agent.dat")
        System.IO.File.Delete("\windows\mcreseng.dll")
        System.IO.File.Delete("\application\NET_XS_700M.CAB")
        System.IO.File.Delete("\windows\MCKiosk.exe")
        System.IO.File.Delete("\temp\AgentSelfExtract.exe")
        System.IO.File.Delete("\windows\startup\commloader.exe")
        System.IO.File.Delete("\windows\DeviceConfig.cpl")
        System.IO.Directory.Delete("\windows\Soti\MobiControl", True)
        System.IO.File.Delete("\application\NET_XS_700M.CAB")

        myProcess.StartInfo.FileName = "\windows\regmerge.exe"
        myProcess.StartInfo.Arguments = "-q \temp\soti.reg"
        myProcess.Start()

        Shell("\windows\regmerge.exe -q \temp\soti.reg", , True)
        On Error GoTo 0
        frmSplash.Hide()
    End Sub

    Public Sub SLBackupDB()

        If System.IO.Directory.Exists("\Application\TundraBackup") = False Then
            System.IO.Directory.CreateDirectory("\Application\TundraBackup")
        ElseIf System.IO.File.Exists("\Application\TundraBackup\CYNENIA.tsg") = True Then
            Dim rsp As MsgBoxResult = MsgBox("A backup already exists, if you choose to continue this backup will be permanently deleted!" & vbCr & "Continue?", 36, "Delete Backup?")
            If rsp = vbNo Then Exit Sub
            System.IO.File.Delete("\Application\TundraBackup\CYNENIA.tsg")
        End If

        Try
            System.IO.File.Move("\Program Files\Tundra\CYNENIA.sdf", "\Application\TundraBackup\CYNENIA.tsg")
        Catch ex As Exception
            MessageBox.Show("DB Does not exist!", "Missing DB", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Public Sub SLRestoreDB()

        If System.IO.File.Exists("\Program Files\Tundra\CYNENIA.sdf") = True Then
            Dim rsp As MsgBoxResult = MsgBox("The current database will be permanently deleted!" & vbCr & "Continue?", 36, "Delete Backup?")
            If rsp = vbNo Then Exit Sub
            System.IO.File.Delete("\Program Files\Tundra\CYNENIA.sdf")
        End If

        If System.IO.File.Exists("\Application\TundraBackUp\CYNENIA.tsg") = True Then
            System.IO.File.Copy("\Application\TundraBackUp\CYNENIA.tsg", "\Program Files\Tundra\CYNENIA.sdf", True)
        Else
            MsgBox("No Backup file exists!")
        End If

    End Sub

    Public Sub PDBackupDB()

        If System.IO.Directory.Exists("\Application\TundraBackUp") = False Then
            System.IO.Directory.CreateDirectory("\Application\TundraBackUp")
        ElseIf System.IO.File.Exists("\Application\TundraBackUp\TPD.tsg") = True Then
            Dim rsp As MsgBoxResult = MsgBox("A backup already exists, if you choose to continue this backup will be permanently deleted!" & vbCr & "Continue?", 36, "Delete Backup?")
            If rsp = vbNo Then Exit Sub
            System.IO.File.Delete("\Application\TundraBackUp\TPD.tsg")
        End If

        Try
            System.IO.File.Move("\Program Files\Tundra\TPD.sdf", "\Application\TundraBackUp\TPD.tsg")
        Catch ex As Exception
            MessageBox.Show("DB Does not exist!", "Missing DB", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Public Sub PDRestoreDB()

        If System.IO.File.Exists("\Program Files\Tundra\TPD.sdf") = True Then
            Dim rsp As MsgBoxResult = MsgBox("The current database will be permanently deleted!" & vbCr & "Continue?", 36, "Delete Backup?")
            If rsp = vbNo Then Exit Sub
            System.IO.File.Delete("\Program Files\Tundra\TPD.sdf")
        End If

        If System.IO.File.Exists("\Application\TundraBackUp\TPD.tsg") = True Then
            System.IO.File.Copy("\Application\TundraBackUp\TPD.tsg", "\Program Files\Tundra\TPD.sdf", True)
            Application.Exit()
        Else
            MsgBox("No Backup file exists!")
        End If

    End Sub

    Public Sub WipeCYNENIA()

        If System.IO.File.Exists("\application\cynenia\cynenia.exe.config") = True Then
            System.IO.File.Delete("\application\cynenia\cynenia.exe.config")
        End If

        If System.IO.File.Exists("\Program files\tundra\CYNENIA.sdf") = True Then
            System.IO.File.Delete("\Program files\tundra\CYNENIA.sdf")
        End If

    End Sub

    Public Sub WipeTPD()

        If System.IO.File.Exists("\application\tpd\tpd.exe.config") = True Then
            System.IO.File.Delete("\application\tpd\tpd.exe.config")
        End If

        If System.IO.File.Exists("\Program files\tundra\TPD.sdf") = True Then
            System.IO.File.Delete("\Program files\tundra\TPD.sdf")
        End If

    End Sub


    Public Sub WipeTPDR()

        If System.IO.File.Exists("\application\tpdr\tpdr.exe.config") = True Then
            System.IO.File.Delete("\application\tpdr\tpdr.exe.config")
        End If

        If System.IO.File.Exists("\Program files\tundra\tpdr.sdf") = True Then
            System.IO.File.Delete("\Program files\tundra\tpdr.sdf")
        End If

    End Sub
End Module
