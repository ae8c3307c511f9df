using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace TundraUpdate.Tests
{
    /// <summary>
    /// TundraUpdate placed in an application's folder on the device stand-in and started there, as
    /// the application starts it after a download.
    /// </summary>
    public class UpdateTests
    {
        const string Folder = "/Application/TPD/";
        const string Rcv = Folder + "Rcv/";

        public UpdateTests()
        {
            foreach (string file in Directory.GetFiles(Folder, "*", SearchOption.AllDirectories))
                File.Delete(file);
            foreach (string file in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory))
                if (Path.GetFileName(file).StartsWith("TundraUpdate.exe") || file.EndsWith(".so") || Path.GetFileName(file).StartsWith("System."))
                    File.Copy(file, Folder + Path.GetFileName(file));
            File.WriteAllText(Folder + "TPD.exe", "#!/bin/sh\necho started > " + Folder + "started\n");
            Process.Start("chmod", "755 " + Folder + "TPD.exe").WaitForExit();
        }

        static void Cab(string cab, string file)
        {
            File.WriteAllText(Rcv + file, file);
            Process.Start(new ProcessStartInfo("gcab", "-c " + cab + " " + file) { WorkingDirectory = Rcv, UseShellExecute = false }).WaitForExit();
            File.Delete(Rcv + file);
        }

        static TimeSpan Update()
        {
            Stopwatch clock = Stopwatch.StartNew();
            Process update = Process.Start("mono", Folder + "TundraUpdate.exe");
            Assert.True(update.WaitForExit(60000));
            for (int i = 0; i < 50 && !File.Exists(Folder + "started"); i++)
                System.Threading.Thread.Sleep(100);
            Assert.True(File.Exists(Folder + "started"));
            return clock.Elapsed;
        }

        [Fact]
        public void Update_InstallsEveryCabThenStartsTheApplication()
        {
            Cab("TPD.cab", "tpd.txt");
            Cab("second.cab", "second.txt");
            Update();
            Assert.Equal("tpd.txt", File.ReadAllText(Folder + "tpd.txt"));
            Assert.Equal("second.txt", File.ReadAllText(Folder + "second.txt"));
            Assert.Empty(Directory.GetFiles(Rcv));

            // With no receive folder, as when nothing was delivered, the application still starts.
            Directory.Delete(Rcv);
            File.Delete(Folder + "started");
            try
            {
                Update();
            }
            finally
            {
                Directory.CreateDirectory(Rcv);
            }
        }

        [Fact]
        public void Update_SetsACorruptCabAsideAndStillStarts()
        {
            File.WriteAllText(Rcv + "TPD.cab", "not a cab");
            File.WriteAllText(Rcv + "other.cab", "not a cab");
            Assert.True(Update() >= TimeSpan.FromSeconds(5));
            Assert.Equal(new[] { Rcv + "TPD.bad" }, Directory.GetFiles(Rcv));
            Assert.Equal("not a cab", File.ReadAllText(Rcv + "TPD.bad"));
        }
    }
}
