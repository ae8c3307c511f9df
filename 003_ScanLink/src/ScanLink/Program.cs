using System;
using System.Collections;
using System.Windows.Forms;

namespace ScanLink
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application: one instance at a time, the services and the
        /// database opened, the background sender going while the main screen runs (its Exit stops
        /// it).
        /// </summary>
        [MTAThread]
        static void Main()
        {
            if (Global.RestoreRunningInstance())
                return;

            Global.webService = new myService();
            Global.webTODService = new myTODService();
            Global.StatusCodes = new ArrayList();
            Global.LoadConfig();
            DbFunc.OpenDatabase();
            Global.LoadStatusCodes();
            Global.CheckPendingData();
            Global.SendUld = new sendUld();

            Application.Run(new frmSort());
        }
    }
}
