using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;

namespace ScanLink.Tests
{
    /// <summary>
    /// ScanLink joined as Program.Main joins it (services, a new database, the background sender),
    /// against a service stand-in of its own on port 8732, whose lines land in Served.
    /// </summary>
    public class Suite : IDisposable
    {
        public const string Location = "LOC1";
        public static readonly string Folder = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/') + "/";
        public readonly List<string> Served = new List<string>();
        private readonly Process service;

        public Suite()
        {
            File.Delete("/Program Files/Tundra/CYNENIA.sdf");
            File.Delete(Folder + "data.txt");
            File.Delete(Folder + "cynenia.exe.config");
            service = Serve("8732 data.xml", Served);

            MyAppSettings.Default.URL = "http://localhost:8732/cynenia";
            MyAppSettings.Default.TODurl = "http://localhost:8732/tod";
            MyAppSettings.Default.Location = Location;
            MyAppSettings.Default.UserName = "TESTER";
            Global.webService = new myService();
            Global.webTODService = new myTODService();
            Global.StatusCodes = new ArrayList();
            Global.LoadConfig();
            DbFunc.OpenDatabase();
            Global.LoadStatusCodes();
            Global.CheckPendingData();
            Global.SendUld = new sendUld();
        }

        // A service stand-in started on the port and data that its arguments name, its lines landing in
        // served.
        public static Process Serve(string arguments, List<string> served)
        {
            Process service = Process.Start(new ProcessStartInfo("mono", "Service.exe " + arguments) { WorkingDirectory = Folder, UseShellExecute = false, RedirectStandardOutput = true });
            service.OutputDataReceived += (s, e) => { lock (served) served.Add(e.Data); };
            service.BeginOutputReadLine();
            ServedSince(served, 0, "Serving on port " + arguments.Split(' ')[0]);
            return service;
        }

        // The stand-in's lines since the mark, waiting a little for the expected line.
        public static string[] ServedSince(List<string> served, int mark, string expected)
        {
            for (int i = 0; i < 100; i++)
            {
                lock (served)
                    if (served.Skip(mark).Contains(expected))
                        break;
                Thread.Sleep(100);
            }
            lock (served)
                return served.Skip(mark).ToArray();
        }

        public string[] ServedSince(int mark, string expected)
        {
            return ServedSince(Served, mark, expected);
        }

        public void Dispose()
        {
            Global.SendUld.ShutDown();
            service.Kill();
        }
    }
}
