<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' TechConsole's commands, typed into the main window's default instance as the technician types
''' them, against the device stand-in.
''' </summary>
Public Class CommandTests

    Private Const Database As String = "/Program Files/Tundra/CYNENIA.sdf"
    Private Const Backup As String = "/Application/TundraBackup/CYNENIA.tsg"
    Private ReadOnly console As frmMain = TechConsole.My.MyProject.Forms.frmMain

    Public Sub New()
        console.Show()
    End Sub

    Private Sub Type(ByVal command As String)
        console.txtPassword.Text = command
        console.cmdOK.PerformClick()
    End Sub

    Private Shared Sub Lay(ByVal path As String, ByVal content As String)
        If content Is Nothing Then File.Delete(path) Else File.WriteAllText(path, content)
    End Sub

    <Fact>
    Public Sub Start_OpensTheMainWindowWithItsVersion()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TechConsole.exe")
        Dim info As New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False, .RedirectStandardError = True}
        Dim program As Process = Process.Start(info)
        Dim started As Boolean = Not program.WaitForExit(3000)
        If started Then program.Kill()
        Assert.True(started, program.StandardError.ReadToEnd())
        console.Show()
        Assert.Equal("TechConsole v.5.2012.2.27", console.lblVersion.Text)
    End Sub

    <Fact>
    Public Sub Snum_ShowsTheSerialNumber()
        Using device As New Device()
            Type("snum")
            Assert.Equal({"Serial Number: Serial Number:" & vbCr & New Symbol.ResourceCoordination.TerminalInfo().ESN}, device.Shown)
        End Using
        Assert.Equal("", console.txtPassword.Text)
    End Sub

    <Fact>
    Public Sub Clock_StartsTheControlPanel()
        Using device As New Device()
            Type("CLOCK")
            Assert.Equal({"/windows/ctlpnl.exe cplmain.cpl,13"}, device.Programs(1))
        End Using
    End Sub

    <Fact>
    Public Sub Connect_AppliesTheChosenWiFi()
        Dim connections As frmConnections = TechConsole.My.MyProject.Forms.frmConnections
        Using device As New Device()
            Type("CONNECT")
            Assert.True(connections.Visible)
            connections.Button1.PerformClick()
            Assert.False(connections.Visible)
            Type("CONNECT")
            connections.optDALSALORWiFi.Checked = True
            connections.Button1.PerformClick()
            Assert.Equal({"/Program Files/DALSALORApps/NetworkConfig/NetworkConfig.exe -r",
                          "/Program Files/DALSALORApps/NetworkConfig/NetworkConfig.exe "}, device.Programs(2))
        End Using
    End Sub

    ''' <summary>
    ''' Needs this machine's name away from 127.0.0.1, as on a networked host (test.sh sees to it).
    ''' </summary>
    <Fact>
    Public Sub Proxy_PingsTheServiceOrCannotConnect()
        Dim service As Process = Process.Start(New ProcessStartInfo("mono", "Service.exe 8731 data.xml") With {
            .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, .UseShellExecute = False, .RedirectStandardOutput = True})
        service.StandardOutput.ReadLine()
        Using device As New Device()
            Type("PROXY")
            service.Kill()
            service.WaitForExit()
            Type("PROXY")
            Assert.Equal({"Ping: Connection Successful", "Web Exception: Cannot Connect"}, device.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub BackupThenRestore_MovesTheDatabaseAndBack()
        Lay(Backup, Nothing)
        Lay(Database, "parcels")
        Using device As New Device()
            Type("SLBACKUPDB")
            Assert.False(File.Exists(Database))
            Assert.Equal("parcels", File.ReadAllText(Backup))
            Type("SLRESTOREDB")
            Assert.Equal("parcels", File.ReadAllText(Database))
            Assert.Empty(device.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub Backup_AsksBeforeReplacingAndSaysWhatIsMissing()
        Lay(Backup, "old")
        Lay(Database, "new")
        Using device As New Device("No")
            Type("SLBACKUPDB")
            Type("SLRESTOREDB")
            Assert.Equal("old", File.ReadAllText(Backup))
            Assert.Equal("new", File.ReadAllText(Database))
            Assert.Equal(2, device.Shown.Count)
        End Using
        Using device As New Device("Yes")
            Type("SLBACKUPDB")
            Assert.Equal("new", File.ReadAllText(Backup))
            Type("SLBACKUPDB")
            Lay(Backup, Nothing)
            Type("SLRESTOREDB")
            Assert.False(File.Exists(Database))
            Dim replace As String = "Delete Backup?: A backup already exists, if you choose to continue this backup will be permanently deleted!" & vbCr & "Continue?"
            Assert.Equal({replace, replace, "Missing DB: DB Does not exist!",
                          "TechConsole: No Backup file exists!"}, device.Shown)
        End Using
    End Sub

    <Fact>
    Public Sub Wipe_DeletesTheSettingsAndDatabaseThatTheApplicationsUse()
        Lay("/Application/CYNENIA/cynenia.exe.config", "settings")
        Lay(Database, "parcels")
        Lay("/Application/TPD/tpd.exe.config", "settings")
        Lay("/Program Files/Tundra/TPD.sdf", "parcels")
        Type("WIPETSL")
        Type("WIPETPD")
        Assert.False(File.Exists("/Application/CYNENIA/cynenia.exe.config"))
        Assert.False(File.Exists(Database))
        Assert.False(File.Exists("/Application/TPD/tpd.exe.config"))
        Assert.False(File.Exists("/Program Files/Tundra/TPD.sdf"))
    End Sub

    <Fact>
    Public Sub Mobi_StartsTheAgentThenConnects()
        Using device As New Device()
            Type("MOBI")
            Assert.Equal({"/application/cemobi.exe", "/windows/startup/commloader.exe -connect"}, Array.ConvertAll(device.Programs(2), Function(l) l.Trim()))
        End Using
    End Sub

    <Fact>
    Public Sub UnMobi_QuitsTheKioskAndDeletesIt()
        Dim programs As String()
        Using device As New Device()
            Type("UNMOBI")
            programs = device.Programs(7)
        End Using
        Dim kiosk As Exception = Record.Exception(Function() File.ReadAllText("/windows/mckiosk.exe"))
        File.Copy("/windows/ctlpnl.exe", "/windows/MCKiosk.exe")
        File.Copy("/windows/ctlpnl.exe", "/windows/startup/commloader.exe")
        Assert.Contains("/windows/mckiosk.exe -quit", programs)
        Assert.IsType(Of FileNotFoundException)(kiosk)
    End Sub

    <Fact>
    Public Sub UnknownWord_IsAnError()
        Using device As New Device()
            Type("HELLO")
            Assert.Equal({"Error: The command entered in unknown"}, device.Shown)
        End Using
        Assert.Equal("", console.txtPassword.Text)
    End Sub
End Class
