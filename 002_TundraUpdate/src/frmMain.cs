/*
 * Installs pending .cab update packages from the program's Rcv folder with the device's installer,
 * then starts the updated program and exits. Load starts a one-shot timer, and its tick does the
 * whole job: it chooses the application from the install folder, installs that application's .cab,
 * then installs any other .cab files, and finally launches the application's .exe. A .cab still
 * present after the installer runs is treated as a failed install.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using TundraUpdate.Properties;

namespace TundraUpdate
{
    public partial class frmMain : Form
    {
        public frmMain()
        {
            InitializeComponent();
        }

        private void frmMain_Load(object sender, EventArgs e)
        {
            lblCopyright.Text = "Copyright © 2011 Contoso Inc v" + System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
            // Deferring the work to the timer (1000 ms in the designer) lets the form show first.
            tmrMain.Enabled = true;
        }

        private void tmrMain_Tick(object sender, EventArgs e)
        {
            // Disabled at once so the update runs only once.
            tmrMain.Enabled = false;

            string ApplicationName = "";
            // Only four folders are recognised; for any other folder the name stays empty, so the
            // paths become "Rcv\.cab" and ".exe". E.g. "\Application\TPD" gives
            // "\Application\TPD\Rcv\TPD.cab".
            if (Process.ApplicationPath().ToUpper()== "\\APPLICATION\\CYNENIA")
            {
                ApplicationName = "CYNENIA";
            }
            else if (Process.ApplicationPath().ToUpper() == "\\APPLICATION\\TPD")
            {
                ApplicationName = "TPD";
            }
            else if (Process.ApplicationPath().ToUpper() == "\\APPLICATION\\TPDR")
            {
                ApplicationName = "TPDR";
            }
            else if (Process.ApplicationPath().ToUpper() == "\\APPLICATION\\TFF")
            {
                ApplicationName = "TFF";
            }

            string FileName = string.Format("{0}\\Rcv\\{1}.cab",Process.ApplicationPath(),ApplicationName);

            bool Corrupt = false;

            if (System.IO.File.Exists(FileName))
            {
                lblApplying.Text = "Installing .cab file";

                // Blocks until the application's window closes, so the package is not installed
                // while the application is running.
                Process.FindWindow(string.Format("Contoso {0}", ApplicationName), true);

                Application.DoEvents();

                Process.CreateProcess("\\windows\\wceload.exe", string.Format("/noaskdest /noui \"{0}\" ", FileName), true);

                // A package that is still there after the installer has run counts as a failure;
                // it is renamed to .bad after any older .bad is deleted, and errors are ignored.
                if (System.IO.File.Exists(FileName))
                {
                    Corrupt = true;
                    lblApplying.Text = "Install failed!";
                    string NewFileName = System.IO.Path.ChangeExtension(FileName, ".bad");
                    try
                    {
                        System.IO.File.Delete(NewFileName);
                    }
                    catch
                    {
                    }
                    try
                    {
                        System.IO.File.Move(FileName, NewFileName);
                    }
                    catch 
                    {
                    }
                }
            }
            else
            {
                lblApplying.Text = ".cab file not found";
            }

            Application.DoEvents();

            string[] CabFiles = new string[0];
            if (System.IO.Directory.Exists(string.Format("{0}\\Rcv", Process.ApplicationPath())))
                CabFiles = System.IO.Directory.GetFiles(string.Format("{0}\\Rcv",Process.ApplicationPath()), "*.cab");

            // Each remaining .cab is installed, and any still present afterwards is deleted so it
            // is not retried.
            foreach (string FullFileName in CabFiles)
            {
                lblApplying.Text = string.Format("Installing {0}", System.IO.Path.GetFileName(FullFileName));
                Application.DoEvents();
                Process.CreateProcess("\\windows\\wceload.exe", string.Format("/noaskdest /noui \"{0}\" ", FullFileName), true);
                if (System.IO.File.Exists(FullFileName))
                {
                    try
                    {
                        System.IO.File.Delete(FullFileName);
                    }
                    catch
                    {
                    }
                }
            }

            if (Corrupt)
            {
                // Holds "Install failed!" on screen for five seconds while keeping the UI
                // responsive.
                int WaitFor = System.Environment.TickCount + 5000;
                while (System.Environment.TickCount < WaitFor)
                {
                    System.Threading.Thread.Sleep(100);
                    Application.DoEvents();
                }
            }

            string FileNameToRun = string.Format("{0}\\{1}.exe", Process.ApplicationPath(), ApplicationName);

            // Starts the application only if its .exe exists; the form exits either way.
            if (System.IO.File.Exists(FileNameToRun))
            {
                System.Diagnostics.Process.Start(FileNameToRun, "");
            }

            Application.Exit();
        }
    }
}
