using System;
using System.Threading;
using System.Windows.Forms;

namespace ScanLink
{
    /// <summary>
    /// Runs a single Worker on its own thread as soon as it is built; ShutDown must be called, or
    /// the thread keeps polling data.txt.
    /// </summary>
    class sendUld
    {
        // This reference to the worker object is used to communicate
        // with the worker thread. The worker object can also be used
        // for accessing state of the worker thread, but should *not* be
        // used for modifying state; that should only be done from the
        // worker thread itself to avoid multi-threading problems.
        private Worker workerObject;
        private Thread workerThread;

        public sendUld()
        {
            workerObject = new Worker();
            workerThread = new Thread(workerObject.DoWork);
            workerThread.Start();
        }

        public void ShutDown()
        {
            workerObject.RequestStop();
            // Join blocks the caller until the current pass ends, which can include a slow web
            // service call.
            workerThread.Join();
        }
        public void SetStatus(Control parent, StatusBar statusBar)
        {
            // With no parent set, status changes stay in StatusMsg only and are never pushed to
            // the UI.
            workerObject._parent = parent;
            workerObject._statusBar = statusBar;
        }
        public bool AllSent
        {
            get
            {
                return workerObject.AllSent;
            }
        }
        public int NapTime
        {
            get { return workerObject.naptime; }
            // DoWork resets naptime to 30000 after each failure, so a value set here lasts only
            // until the next failed send.
            set { workerObject.naptime = value; }
        }
        public String StatusMsg
        {
            get { return workerObject.statusMessage; }
        }



    }


    /// <summary>
    /// One line of data.txt; offset is where the line starts and is used to delete it once it has
    /// been sent.
    /// </summary>
    class UldData
    {
        public string SealNum;
        public string Item;
        public Boolean Add;
        public DateTime EventTime;
        public int offset;
    }

    class WhsData
    {
        public string Item;
        public string WhsLocation;
        public string statusCode;
        public string SortType;
        public DateTime SortDate;
        public DateTime EventTime;
        public int offset;
    }
    class ScanData
    {
        public string Item;
        public string statusCode;
        public string SortType;
        public DateTime SortDate;
        public DateTime EventTime;
        public int offset;
    }
}
