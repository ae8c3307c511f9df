/*
 * Runs and optionally waits on native processes, watches for a window to close, and finds the
 * program's folder, all by calling the device's coredll.dll directly. The form calls
 * ApplicationPath to build its paths, FindWindow to wait for a running application to close, and
 * CreateProcess to run an installer and learn whether it succeeded.
 */
using System;

using System.Runtime.InteropServices;
using System.Windows.Forms;


namespace TundraUpdate
{
    class Process
    {
        /// <summary>
        /// Sequential layout so the native CreateProcess can fill the fields in order; as a class
        /// it is passed by reference, and the handle fields are cast to IntPtr before use.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public class ProcessInfo
        {
            public int hProcess;
            public int hThread;
            public int ProcessID;
            public int ThreadID; 
        }
        
        [DllImport("Coredll.dll", SetLastError = true)]
        private static extern int CreateProcess(string imageName, string cmdLine, IntPtr lpProcessAttributes, IntPtr lpThreadAttributes, int boolInheritHandles, int dwCreationFlags, IntPtr lpEnvironment, IntPtr lpszCurrentDir, IntPtr si, ProcessInfo pi);

        [DllImport("coredll.dll", SetLastError = true)]
        private static extern int WaitForSingleObject(IntPtr Handle, int Wait);

        [DllImport("CoreDll.dll",EntryPoint="CloseHandle")]
        static extern int CloseHandle(IntPtr hProcess);

        [DllImport("CoreDll.dll",EntryPoint="GetLastError")]
        static extern int GetLastError();

        [DllImport("CoreDll.dll",EntryPoint="GetExitCodeProcess")]
        static extern int GetExitCodeProcess(IntPtr hProcess, out int exitcode);

        [DllImport("coredll.dll")]
        public static extern int FindWindow(string lpClassName, string lpWindowName);

        /// <summary>
        /// With wait set, polls every 50 ms while the window still exists, then always pumps
        /// messages for two more seconds; returns the last handle found, which is 0 once a
        /// waited-for window has closed.
        /// </summary>
        public static int FindWindow(string windowName, bool wait)
        {
            int tmpWin = FindWindow(null, windowName);
            while (wait && (tmpWin != 0))
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(50);
                tmpWin = FindWindow(null, windowName);
            }
            int Stop = System.Environment.TickCount + 2000;
            while (System.Environment.TickCount < Stop)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(50);
            }
            return tmpWin;
        }

        /// <summary>
        /// Returns false if the launch fails; with wait it blocks with no timeout and returns false
        /// on an unreadable or nonzero exit code. Without wait, exitcode stays 0, so a successful
        /// launch returns true.
        /// </summary>
        public static bool CreateProcess(string ExeName, string CmdLine, bool wait)
        {
            ProcessInfo pinfo = new ProcessInfo();

            int nret = CreateProcess(ExeName, CmdLine, IntPtr.Zero, IntPtr.Zero, 0, 0, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, pinfo);

            if (nret == 0)
                return false;

            int exitcode = 0;

            if (wait)
            {
                WaitForSingleObject((IntPtr)pinfo.hProcess, -1);
                int ret = GetExitCodeProcess((IntPtr)pinfo.hProcess, out exitcode);
                if (ret == 0)
                {
                    CloseHandle((IntPtr)pinfo.hThread);
                    CloseHandle((IntPtr)pinfo.hProcess);
                    return false;
                }
            }
            // Both handles are closed on every path after a successful launch.
            CloseHandle((IntPtr)pinfo.hThread);
            CloseHandle((IntPtr)pinfo.hProcess);
            if (exitcode != 0)
                return false;

            return true;
        }

        public static string ApplicationPath()
        {
            // CodeBase is a URI, so it is turned into a local path before the directory is taken.
            string CodeBase = new Uri(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase).LocalPath;
            return System.IO.Path.GetDirectoryName(CodeBase).Replace('/', '\\');
        }
    } 
}
