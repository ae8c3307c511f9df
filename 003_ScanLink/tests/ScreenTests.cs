using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using FileUtil = NorleRio.FileUtil;
using Xunit;
using static ScanLink.Tests.User;

namespace ScanLink.Tests
{
    /// <summary>
    /// ScanLink's screens driven as the handheld's user drives them, against the service, scanner
    /// and device stand-ins.
    /// </summary>
    public class ScreenTests : IClassFixture<Suite>
    {
        const string Scanner = "/tmp/scanlink-tests-scanner.txt";
        static readonly string[] Uploads = { "OpenUld: success", "AddToUld2: success", "RemFromUld2: success", "CloseUld: success", "DeleteUld: success" };
        private readonly Suite suite;

        public ScreenTests(Suite suite)
        {
            this.suite = suite;
            File.WriteAllText(Scanner, "");
            Global.SortKey = new Global.sortKey();
            Global.SortKey.SortType = "DAY";
        }

        static void Text(Form f, string box, string text)
        {
            Field<TextBox>(f, box).Text = text;
        }

        static TabControl Tabs(Form f)
        {
            return f.Controls.OfType<TabControl>().Single();
        }

        static int Count(string rows)
        {
            SqlStmt s = new SqlStmt();
            s.Execute("SELECT count(*) AS cnt FROM " + rows);
            s.Read();
            int count = s.fetchInt("cnt");
            s.Close();
            return count;
        }

        static void Synced()
        {
            WebReference.GetLoadPlansResponse reply = null;
            string msg = "";
            Assert.True(Global.WS_GetMovements(ref reply, ref msg));
        }

        // Containers open on the service stand-in, as frmULDInfo opens them online.
        static void Open(params string[] seals)
        {
            foreach (string seal in seals)
                Global.webService.OpenUld(new WebReference.OpenUldRequest { sealNumber = seal, sortDate = new WebReference.XmlDate { year = 2000, month = 1, day = 1 } });
        }

        // data.txt records as frmScanULD writes them online: item, seal and scan time.
        static void Scanned(FileUtil data, params string[] itemsAndSeals)
        {
            for (int i = 0; i < itemsAndSeals.Length; i += 2)
                data.Add(itemsAndSeals[i] + "\t" + itemsAndSeals[i + 1] + "\t" + DateTime.Now.ToString("yyyyMMddHHmmss"));
            data.Close();
        }

        static void Xdo(string command)
        {
            Process xdo = Process.Start(new ProcessStartInfo("timeout", "30 xdotool " + command) { UseShellExecute = false });
            xdo.WaitForExit();
            Assert.Equal(0, xdo.ExitCode);
        }

        int Mark()
        {
            lock (suite.Served)
                return suite.Served.Count;
        }

        // Syncs on the Sync screen, first doing what before does once the screen has stopped the
        // sender, and exits it; with unsent scans left, Exit asks first.
        static string[] SyncNow(Action before = null, bool unsent = false)
        {
            string[] info = null;
            User user = new User()
                .On("frmSync", f => { if (before != null) before(); Click(f, "btnSync"); })
                .On("frmSync", f => { info = Field<ListBox>(f, "lstInfo").Items.Cast<string>().ToArray(); Click(f, "btnExit"); });
            using (unsent ? user.Box() : user)
            {
                new frmSync().ShowDialog();
                Assert.True(user.Done);
                Assert.Equal(unsent ? new[] { "Confirm: Some scans have not been sent. Exit without a sync?" } : new string[0], user.Boxes);
            }
            return info;
        }

        // A link to the service stand-in that loses the first try of each call named, as a dropped
        // connection does; gives its URL.
        static string Flaky(params string[] calls)
        {
            TcpListener link = new TcpListener(IPAddress.Loopback, 0);
            link.Start();
            List<string> lost = new List<string>();
            Task.Run(() =>
            {
                while (true)
                {
                    TcpClient client = link.AcceptTcpClient(), service = new TcpClient("localhost", 8732);
                    Task.Run(() => Relay(service, client, text => false));
                    Task.Run(() => Relay(client, service, text =>
                    {
                        string call = calls.FirstOrDefault(c => text.Contains("/" + c + "\"") && !lost.Contains(c));
                        if (call != null)
                            lost.Add(call);
                        return call != null;
                    }));
                }
            });
            return "http://localhost:" + ((IPEndPoint)link.LocalEndpoint).Port + "/cynenia";
        }

        // Copies one way until an end closes or lose says the bytes are lost, then closes both ends.
        static void Relay(TcpClient from, TcpClient to, Func<string, bool> lose)
        {
            byte[] buffer = new byte[65536];
            try
            {
                for (int n; (n = from.GetStream().Read(buffer, 0, buffer.Length)) > 0 && !lose(Encoding.ASCII.GetString(buffer, 0, n));)
                    to.GetStream().Write(buffer, 0, n);
            }
            catch (IOException)
            {
            }
            from.Close();
            to.Close();
        }

        [Fact]
        public void Start_RunsOneInstanceOnly()
        {
            Process first = Process.Start("mono", "\"" + Suite.Folder + "CYNENIA.exe\"");
            bool running = !first.WaitForExit(4000);
            Process second = Process.Start("mono", "\"" + Suite.Folder + "CYNENIA.exe\"");
            bool returned = second.WaitForExit(10000);
            if (running)
                first.Kill();
            Assert.True(running);
            Assert.True(returned);
        }

        [Fact]
        public void Sort_OpensTheScreensUnderTheChosenSort()
        {
            Synced();
            Global.BatchMode = false;
            string chosen = null;
            using (User user = new User()
                .On("frmSort", f => { Field<ComboBox>(f, "cbxSortType").SelectedItem = "NIGHT"; Click(f, "btnWHSOut"); })
                .On("frmWHSOut", f => { chosen = Global.SortKey.SortType + " " + Global.SortKey.SortDate.ToShortDateString(); Click(f, "btnExit"); })
                .On("frmSort", f => Click(f, "btnExit")))
            {
                new frmSort().ShowDialog();
                Assert.True(user.Done);
            }
            Global.SendUld = new sendUld();
            Assert.Equal("NIGHT " + DateTime.Today.ToShortDateString(), chosen);
        }

        [Fact]
        public void MainScreen_ShowsTheSendersStatusAndItsExitStopsTheSender()
        {
            Global.BatchMode = false;
            Open("SEAL-C");
            List<string> shown = new List<string>();
            TcpListener silent = new TcpListener(IPAddress.Loopback, 0);
            silent.Start();
            string url = Global.webService.Url, silentUrl = "http://localhost:" + ((IPEndPoint)silent.LocalEndpoint).Port + "/cynenia";
            Global.webService.Timeout = 2000;
            using (User user = new User()
                .On("frmSort", f =>
                {
                    StatusBar bar = Field<StatusBar>(f, "statusBar");
                    bar.TextChanged += (s, e) => shown.Add(bar.Text);
                    Global.webService.Url = silentUrl;
                    Scanned(FileUtil.NewFileUtil("data.txt"), "1Z12345E0305271648", "SEAL-C");
                })
                .On("frmSort", f => shown.Contains("Retry in 30 seconds"))
                .On("frmSort", f => { Global.webService.Url = url; Global.SendUld.NapTime = 0; })
                .On("frmSort", f => shown.Contains("Success"))
                .On("frmSort", f => { Global.webService.Url = silentUrl; Scanned(FileUtil.NewFileUtil("data.txt"), "1Z999AA10123456784", "SEAL-C"); })
                .On("frmSort", f => shown.Last() == "Sending")
                .On("frmSort", f => Click(f, "btnExit")))
            {
                new frmSort().ShowDialog();
                Assert.True(user.Done);
            }
            silent.Stop();
            Global.webService.Url = url;
            Global.webService.Timeout = 100000;
            int mark = Mark();
            Global.SendUld = new sendUld();
            Assert.Equal(new[] { "Sending", "Error sending", "Retry in 30 seconds" }, shown.Take(3));
            Assert.Contains("Success", shown);
            Assert.Contains("AddToUld2 SEAL-C 1Z999AA10123456784", suite.ServedSince(mark, "AddToUld2 SEAL-C 1Z999AA10123456784"));
        }

        [Fact]
        public void About_SavesUserAndLocationButNotAnEmptyLocation()
        {
            using (User user = new User()
                .On("frmAbout", f => { Text(f, "txtUserName", "casey"); Text(f, "txtLocation", " "); Click(f, "btnOk"); }).Box()
                .On("frmAbout", f => { Text(f, "txtLocation", Suite.Location); Click(f, "btnOk"); }))
            {
                new frmAbout().ShowDialog();
                Assert.Equal(new[] { "Invalid entry: Location must be entered." }, user.Boxes);
            }
            string saved = File.ReadAllText(Suite.Folder + "cynenia.exe.config");
            Assert.Contains("key=\"UserName\" value=\"CASEY\"", saved);
            Assert.Contains("key=\"Location\" value=\"LOC1\"", saved);
        }

        [Fact]
        public void About_TestsTheConnectionAndShowsTheCommissionRefusal()
        {
            using (User user = new User()
                .On("frmAbout", f => Click(f, "btnTestConn")).Box()
                .On("frmAbout", f => { Tabs(f).SelectedIndex = 1; Click(f, "btnCommission"); }).Box()
                .On("frmAbout", f => { Global.webService.Url = "http://localhost:8739/cynenia"; Click(f, "btnTestConn"); }).Box()
                .On("frmAbout", f => Click(f, "btnCancel")))
            {
                try
                {
                    new frmAbout().ShowDialog();
                }
                finally
                {
                    Global.LoadConfig();
                }
                Assert.Equal(": Success.", user.Boxes[0]);
                Assert.Equal(": Error! Commissioning is a licence check; this stand-in refuses every device", user.Boxes[1]);
                Assert.StartsWith("Connection failure: Exception! ", user.Boxes[2]);
            }
            Assert.False(MyAppSettings.Default.Commissioned);
        }

        [Fact]
        public void About_EditStaysLockedWithoutTheAdministratorPassword()
        {
            bool editable = true;
            using (User user = new User()
                .On("frmAbout", f => { Tabs(f).SelectedIndex = 1; Click(f, "btnEdit"); })
                .On("frmAdminLogin", f => { Text(f, "txtPassword", "admin"); Click(f, "btnOk"); }).Box()
                .On("frmAdminLogin", f => Click(f, "btnOk")).Box()
                .On("frmAdminLogin", f => Click(f, "btnCancel"))
                .On("frmAbout", f => { editable = Field<Button>(f, "btnEdit").Enabled; Click(f, "btnCancel"); }))
            {
                new frmAbout().ShowDialog();
                Assert.Equal(new[] { "Invalid entry: Wrong password.", "Invalid entry: Wrong password." }, user.Boxes);
            }
            Assert.True(editable);
        }

        [Fact]
        public void Keypop_TypesRubsOutAndLeavesTheBoxOnEsc()
        {
            string typed = null, kept = null;
            using (User user = new User()
                .On("frmAbout", f => Tap(Field<TextBox>(f, "txtUserName"), 1, 1))
                .On("Form", f => Keys(f, "A", "B", "<", "C", "OK"))
                .On("frmAbout", f => { typed = Field<TextBox>(f, "txtUserName").Text; Tap(Field<TextBox>(f, "txtUserName"), 1, 1); })
                .On("Form", f => Keys(f, "X", "Esc"))
                .On("frmAbout", f => { kept = Field<TextBox>(f, "txtUserName").Text; Click(f, "btnCancel"); }))
            {
                new frmAbout().ShowDialog();
                Assert.True(user.Done);
            }
            Assert.Equal(MyAppSettings.Default.UserName + "AC", typed);
            Assert.Equal(typed, kept);
        }

        [Fact]
        public void Sync_SendsPendingScansUnderTheirSealsAndDownloadsTheLoadPlans()
        {
            Global.BatchMode = false;
            Open("SEAL-D", "SEAL-F");
            int mark = Mark();
            string[] info = SyncNow(() => Scanned(FileUtil.NewFileUtil("data.txt"), "1Z12345E0205271686", "SEAL-D", "1Z12345E6605272234", "SEAL-F", "1Z12345E0305271648", "SEAL-F"));
            Assert.Equal(new[] { "AddToUld2 SEAL-D 1Z12345E0205271686", "AddToUld2 SEAL-F 1Z12345E6605272234", "AddToUld2 SEAL-F 1Z12345E0305271648" },
                suite.ServedSince(mark, "AddToUld2 SEAL-F 1Z12345E0305271648").Where(line => line.StartsWith("AddToUld2 ")));
            Assert.Contains("Getting active movements/loads", info);
            Assert.Equal("Done", info.Last());
            Assert.Equal(new ArrayList { "DAY", "NIGHT" }, Global.GetSortTypes(DateTime.Today));
            Assert.Equal(4, Count("mvmt"));
        }

        [Fact]
        public void Online_OpensAContainerAndTheSenderDeliversItsParcels()
        {
            Synced();
            Global.BatchMode = false;
            int mark = Mark();
            using (User user = new User()
                .On("frmULDInfo", f => { Text(f, "_txtLoad", "LOAD1"); Field<TextBox>(f, "_txtULD").Focus(); File.AppendAllText(Scanner, "CONT1\n"); }).Box()
                .On("frmULDInfo", f => { Text(f, "_txtSeal", "B1234567890"); Click(f, "_btnDone"); }).Box()
                .On("frmULDInfo", f => { Text(f, "_txtSeal", "B1234567895"); Click(f, "_btnDone"); })
                .On("frmScanULD", f => File.AppendAllText(Scanner, "1Z12345E6605272234\n"))
                .On("frmScanULD", f => Field<ListBox>(f, "lstScans").Items.Count == 1)
                .On("frmScanULD", f => Tap(Field<TextBox>(f, "txtTrackNo"), 1, 1))
                .On("Form", f => Type(f, "1Z12345E0205271686"))
                .On("frmScanULD", f => Field<ListBox>(f, "lstScans").Items.Count == 2)
                .On("frmScanULD", f => Click(f, "btnExit")))
            {
                new frmULDInfo().ShowDialog();
                Assert.True(user.Done);
                Assert.Equal(new[] { "Invalid entry: The seal number is not valid.", "Invalid entry: The seal number is not valid." }, user.Boxes);
            }
            string[] served = suite.ServedSince(mark, "AddToUld2: success");
            Assert.Equal("OpenUld: success", served[0]);
            Assert.Contains("AddToUld2: success", served);
            for (int i = 0; i < 50 && new FileInfo(Suite.Folder + "data.txt").Length > 0; i++)
                Thread.Sleep(100);
            Assert.Equal(0, new FileInfo(Suite.Folder + "data.txt").Length);
        }

        [Fact]
        public void Sender_SendsEachParcelUnderItsOwnSeal()
        {
            Open("SEAL-A", "SEAL-B");
            int mark = Mark();
            Scanned(FileUtil.NewFileUtil("data.txt"), "1Z12345E0205271686", "SEAL-A", "1Z12345E6605272234", "SEAL-B", "1Z12345E0305271648", "SEAL-B");
            Assert.Equal(new[] { "AddToUld2 SEAL-A 1Z12345E0205271686", "AddToUld2 SEAL-B 1Z12345E6605272234", "AddToUld2 SEAL-B 1Z12345E0305271648" },
                suite.ServedSince(mark, "AddToUld2 SEAL-B 1Z12345E0305271648").Where(line => line.StartsWith("AddToUld2 ")));

            // A refused batch waits out the retry pause before it is sent again.
            mark = Mark();
            Scanned(FileUtil.NewFileUtil("data.txt"), "1Z12345E0205271686", "SEAL-G");
            suite.ServedSince(mark, "AddToUld2: refused, Unknown seal SEAL-G");
            Thread.Sleep(1000);
            Assert.StartsWith("Retry in ", Global.SendUld.StatusMsg);
            Assert.Single(suite.ServedSince(mark, "AddToUld2: refused, Unknown seal SEAL-G"), line => line.StartsWith("AddToUld2: "));
            Open("SEAL-G");
            Global.SendUld.NapTime = 0;
            Assert.Contains("AddToUld2 SEAL-G 1Z12345E0205271686", suite.ServedSince(mark, "AddToUld2 SEAL-G 1Z12345E0205271686"));
        }

        /// <summary>
        /// ScanLink and TundraUpdate installed in \Application\CYNENIA and driven on the display, with
        /// a stand-in of their own (port 8733) that has an update cab. Commissioning stays refused:
        /// the test writes Commissioned into the settings itself.
        /// </summary>
        [Fact]
        public void Update_TundraUpdateInstallsTheCabAndStartsScanLinkAgain()
        {
            const string Device = "/Application/CYNENIA/";
            foreach (string file in Directory.GetFiles(Device, "*", SearchOption.AllDirectories))
                File.Delete(file);
            foreach (string file in Directory.GetFiles(Suite.Folder).Where(f => !f.EndsWith("data.txt") && !f.EndsWith("cynenia.exe.config")))
                File.Copy(file, Device + Path.GetFileName(file));
            File.WriteAllText(Device + "cynenia.exe.config", "<configuration><appSettings><add key=\"Location\" value=\"LOC1\" />" +
                "<add key=\"Commissioned\" value=\"True\" /><add key=\"URL\" value=\"http://localhost:8733/cynenia\" />" +
                "<add key=\"TODurl\" value=\"http://localhost:8733/tod\" /></appSettings></configuration>");
            string cabs = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "scanlink-update")).FullName;
            File.WriteAllText(cabs + "/update.txt", "update");
            Process.Start(new ProcessStartInfo("gcab", "-c CYNENIA.cab update.txt") { WorkingDirectory = cabs, UseShellExecute = false }).WaitForExit();
            List<string> served = new List<string>();
            Process service = Suite.Serve("8733 data.xml " + cabs + "/CYNENIA.cab", served);
            try
            {
                Process scanLink = Process.Start(new ProcessStartInfo("mono", "CYNENIA.exe") { WorkingDirectory = Device, UseShellExecute = false });
                Xdo("search --sync --onlyvisible --name \"DALSALOR CYNENIA\" sleep 2 mousemove 120 220 click 1");
                Xdo("search --sync --onlyvisible --name About sleep 2 mousemove 67 11 click 1 sleep 1 mousemove 168 203 click 1");
                Assert.True(scanLink.WaitForExit(30000));
                Xdo("search --sync --onlyvisible --name \"DALSALOR CYNENIA\"");
                Assert.Equal("update", File.ReadAllText(Device + "update.txt"));
                Assert.Empty(Directory.GetFiles(Device + "Rcv"));
                // The new start finds its settings and data.txt: it sends to this stand-in.
                Scanned(new FileUtil(Device + "data.txt", FileMode.Create), "1Z12345E0205271686", "SEAL-E");
                Assert.Equal(new[] { "LocationCfg: success", "Update: success", "AddToUld2: refused, Unknown seal SEAL-E" },
                    Suite.ServedSince(served, 1, "AddToUld2: refused, Unknown seal SEAL-E").Take(3));
            }
            finally
            {
                Process.Start("pkill", "-f CYNENIA.exe").WaitForExit();
                service.Kill();
            }
        }

        [Fact]
        public void Batch_SavesContainersAndParcelsThatTheNextSyncSends()
        {
            Synced();
            Global.BatchMode = true;
            MyAppSettings.Default.DeleteULD = true;
            using (User user = new User()
                .On("frmULDInfo", f => { Text(f, "_txtLoad", "LOAD1"); Text(f, "_txtSeal", "B7654321019"); Click(f, "_btnDone"); })
                .On("frmScanULD", f => { Text(f, "txtTrackNo", "1Z12345E0305271648"); Click(f, "btnAdd"); Field<NumericUpDown>(f, "nudPctFull").Value = 80; Click(f, "btnClose"); })
                .On("frmULDInfo", f => { Text(f, "_txtLoad", "LOAD2"); Text(f, "_txtSeal", "B1111111117"); Click(f, "_btnDone"); })
                .On("frmMovements", f => { Field<ListBox>(f, "lstMvmt").SelectedItem = "M201"; Click(f, "btnOk"); })
                .On("frmScanULD", f => { Text(f, "txtTrackNo", "1Z999AA10123456784"); Click(f, "btnAdd"); Click(f, "btnDelete"); }))
            {
                new frmULDInfo().ShowDialog();
                new frmULDInfo().ShowDialog();
                Assert.True(user.Done);
            }
            SqlStmt s = new SqlStmt();
            s.Execute("SELECT * FROM uld ORDER BY sealnum");
            Assert.True(s.Read());
            Assert.Equal("M201 True", s.fetch("mvmtnum") + " " + s.fetchBool("deleteuld"));
            Assert.True(s.Read());
            Assert.Equal("True 80", s.fetchBool("closeuld") + " " + s.fetchInt("prcFull"));
            s.Close();
            Assert.Equal(2, Count("pkgs"));

            int mark = Mark();
            string url = Global.webService.Url;
            // The first tries of RemFromUld2 and AddToUld2 are lost; each is sent again and the sync
            // goes on.
            Global.webService.Url = Flaky("RemFromUld2", "AddToUld2");
            try
            {
                SyncNow();
            }
            finally
            {
                Global.webService.Url = url;
            }
            Assert.Equal(new[] { "OpenUld: success", "OpenUld: success", "RemFromUld2: success", "AddToUld2: success", "CloseUld: success", "DeleteUld: success" },
                suite.ServedSince(mark, "DeleteUld: success").Where(line => Uploads.Contains(line)));
            Assert.Equal(0, Count("uld WHERE srv=0") + Count("pkgs"));
            Assert.False(Global.BatchMode);
        }

        [Fact]
        public void WarehouseOut_SavesGoodNumbersRefusesBadOnesAndSyncSendsThem()
        {
            Global.BatchMode = false;
            using (User user = new User()
                .On("frmWHSOut", f => { Text(f, "txtTrackNo", "1Z12345E0205271686"); Click(f, "btnAdd"); Text(f, "txtTrackNo", "1Z12345E0205271680"); Click(f, "btnAdd"); }).Box()
                .On("frmWHSOut", f => Click(f, "btnExit")))
            {
                new frmWHSOut().ShowDialog();
                Assert.Equal(new[] { "Invalid entry: The number is not in a valid format." }, user.Boxes);
            }
            Assert.Equal(1, Count("rpkgs"));
            // A batch scan, saved as frmScanULD saves it, that the service refuses stays pending after
            // the warehouse out scans go.
            Global.BatchMode = true;
            using (frmScanULD scan = new frmScanULD { uld = new WebReference.XmlUld { uldNumber = "SEAL-H", sealNumber = "SEAL-H" } })
                typeof(frmScanULD).GetMethod("SavePkg", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(scan, new object[] { "1Z12345E6605272234" });
            Global.BatchMode = false;
            int mark = Mark();
            SyncNow(null, true);
            Assert.Contains("WhseOutScan: success", suite.ServedSince(mark, "WhseOutScan: success"));
            Assert.Equal(0, Count("rpkgs"));
            Assert.True(Global.PendingPkgs);
            Open("SEAL-H");
            SyncNow();
            Assert.Equal(0, Count("pkgs"));
        }
    }
}
