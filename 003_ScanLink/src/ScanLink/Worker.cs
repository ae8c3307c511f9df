/*
 * Runs a background loop that, every 50 ms, reads pending records from data.txt, sends them in
 * batches to the web service and deletes the batch once the service accepts it. After a failed
 * send it waits naptime milliseconds, set to 30000, before trying again, counting down in the
 * status bar. Status text reaches the UI thread through BeginInvoke on _parent. statusMessage,
 * _allSent and naptime are shared with the thread that owns sendUld. RequestStop ends the loop at
 * its next pass.
 */
using System;
using System.Threading;
using System.Windows.Forms;
using System.Collections;
using System.Data;
using System.Reflection;
using System.Diagnostics.CodeAnalysis;
using System.Xml.Serialization;
using System.Web.Services;
using System.Security.Policy;
using NorleRio;
using ScanLink.WebReference;

namespace ScanLink
{
    public class Worker
    {
        /// <summary>
        /// Written on the worker thread and read by UpdateStatus on the UI thread.
        /// </summary>
        public String statusMessage = "";
        /// <summary>
        /// Volatile so the loop sees a stop requested from another thread.
        /// </summary>
        private volatile bool _shouldStop;
        public StatusBar _statusBar;
        private EventHandler _eventHandler;
        public Control _parent;
        private bool _allSent = false;
        /// <summary>
        /// Retry pause in milliseconds. DoWork starts it at 1 and sets it to 30000 after each
        /// failed send, and sendUld can also change it.
        /// </summary>
        public int naptime;
        int napFlex;
        int napInbd;

        public Worker()
        {
            _eventHandler = new EventHandler(UpdateStatus);
        }

        public void DoWork()
        {
            bool retryActive = false;
            naptime = 1;
            napFlex = 45000;
            napInbd = 45000;

            TimeSpan retryStartTime = TimeSpan.FromTicks(System.DateTime.Now.Ticks);
            TimeSpan currentTime, retryElapsedTime;
            // Holds the last whole second reported, so the countdown text changes once a second
            // rather than on every 50 ms pass.
            int lastSecond = -1;
            bool transmitAttempt;

            while (_shouldStop == false)
            {
                Thread.Sleep(50);
                transmitAttempt = true;
                // Did a RETRY fail?
                if (retryActive)
                {
                    currentTime = TimeSpan.FromTicks(System.DateTime.Now.Ticks);
                    retryElapsedTime = currentTime.Subtract(retryStartTime);
                    if ((int)retryElapsedTime.TotalSeconds != lastSecond)
                    {
                        lastSecond = (int)retryElapsedTime.TotalSeconds;
                        // With naptime 30000 and 12.4 s elapsed, this shows "Retry in 18 seconds".
                        MyStatusUpdate("Retry in " + (naptime / 1000 - (int)retryElapsedTime.TotalSeconds).ToString() + " seconds");
                    }
                    // Outside a retry, every pass tries to send. During a retry, sending waits
                    // until the pause has elapsed.
                    transmitAttempt = retryElapsedTime.TotalMilliseconds >= naptime;
                }

                if (transmitAttempt)
                {
                    string sealNumber = "";
                    ArrayList uldList = new ArrayList();

                    // The file is read from the start on each pass, so records left by a failed
                    // batch or an earlier break are read again.
                    FileUtil fileReader = FileUtil.NewFileUtil("data.txt");
                    fileReader.Seek(0, 0);
                    String line;
                    int offset;
                    while (fileReader.NextString(out line, out offset))
                    {
                        // Fields are tab separated: item, seal number, then a stamp whose
                        // characters 0–3, 4–5, 6–7, 8–9, 10–11 and 12–13 give year, month, day,
                        // hour, minute and second. A shorter stamp, or fewer than three fields,
                        // throws here.
                        string[] values = line.Split('\t');
                        UldData ud = new UldData();
                        ud.Item = values[0];
                        ud.EventTime = new DateTime(Global.atoi(values[2].Substring(0,4)),
                                                    Global.atoi(values[2].Substring(4,2)),
                                                    Global.atoi(values[2].Substring(6,2)),
                                                    Global.atoi(values[2].Substring(8,2)),
                                                    Global.atoi(values[2].Substring(10,2)),
                                                    Global.atoi(values[2].Substring(12,2)));
                        // The record's offset lets SendBatch delete exactly this record after the
                        // service accepts it.
                        ud.offset = offset;
                        if (sealNumber == "") sealNumber = values[1];
                        // A record of the next seal ends the batch and stays in data.txt for the
                        // next pass, so each batch holds the records of one seal only.
                        if (sealNumber != values[1]) break;
                        uldList.Add(ud);
                        // Batches are also capped at Global.Const.MAX_BATCH records; the rest are
                        // read on later passes.
                        if (uldList.Count == Global.Const.MAX_BATCH) break;
                    }
                    fileReader.Close();
                    if (uldList.Count > 0)
                    {
                        // SendBatch returns true on failure, so a failure starts the retry pause
                        // and a success clears it.
                        retryActive = SendBatch(uldList, sealNumber);
                        if (retryActive)
                        {
                            naptime = 30000;
                            retryStartTime = TimeSpan.FromTicks(System.DateTime.Now.Ticks);
                        }
                    }

                    ArrayList inbdList = new ArrayList();
                    ArrayList flixList = new ArrayList();
                    ArrayList unsortList = new ArrayList();
                    ArrayList whsList = new ArrayList();
                    ArrayList accepList = new ArrayList();

                    // The other lists are created empty just above, so _allSent becomes true on a
                    // pass that finds no record. SendBatch clears it again.
                    if ((uldList.Count == 0) && (inbdList.Count == 0) && (flixList.Count == 0) && (unsortList.Count == 0) && (whsList.Count == 0) && (accepList.Count == 0))
                    {
                        // All records are now sent
                        _allSent = true;
                    }
                }
            }
        }

        public bool AllSent
        {
            get
            {
                return _allSent;
            }
        }


        // This method will run on the main UI thread. 
        private void UpdateStatus(Object sender, EventArgs args)
        {
            try
            {
                if (_statusBar != null)
                {
                    _statusBar.Text = statusMessage;
                }
            }
                // Ignore any exceptions in the UI.
            catch { }
        }

        /// <summary>
        /// Called from another thread. A send already under way finishes before the loop sees the
        /// flag.
        /// </summary>
        public void RequestStop()
        {
            _shouldStop = true;
        }

        // This method will be called from the worker thread 
        // when it wants to communicate with the UI thread. 
        private void MyStatusUpdate(String m)
        {
            statusMessage = m;

            // Without a parent control, the message is only stored.
            if (_parent != null)
            {
                // BeginInvoke does not wait for the UI thread, which may itself be waiting in
                // ShutDown for this thread to end.
                _parent.BeginInvoke(_eventHandler);
            }
        }
        #region sending methods

        private bool SendBatch(ArrayList list, string SealNum)
        {
            MyStatusUpdate("Sending");
            // Cleared before sending, so AllSent stays false while a batch is in flight or still
            // pending.
            _allSent = false;

            bool hadError = false;
            int k = 0;
            // One XmlEvent per record, with the event time split into separate year to second
            // fields.
            XmlEvent[] eventList = new XmlEvent[list.Count];

            foreach (UldData ud in list)
            {
                eventList[k] = new XmlEvent();
                eventList[k].item = ud.Item;
                eventList[k].time = new XmlDateTime();
                eventList[k].time.year = ud.EventTime.Year;
                eventList[k].time.month = ud.EventTime.Month;
                eventList[k].time.day = ud.EventTime.Day;
                eventList[k].time.hour = ud.EventTime.Hour;
                eventList[k].time.minute = ud.EventTime.Minute;
                eventList[k].time.second = ud.EventTime.Second;
                k++;
            }

            AddToUld2Response addResp = null;
            // Any exception while building the request, raising the connection or calling the
            // service is swallowed. That leaves addResp null, which counts as an error below.
            try
            {
                AddToUld2Request req = new AddToUld2Request();
                req.appVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                //Get and send register ID
                req.deviceName = Global.GetRegDeviceID();
                req.location = MyAppSettings.Default.Location;
                req.userName = MyAppSettings.Default.UserName;
                req.key = MyAppSettings.Default.TODKey;
                req.parentSeal = SealNum;
                req.events = eventList;
                Global.webService.RaiseGPRSConnection();
                addResp = Global.webService.AddToUld2(req);
            }
            catch
            {
                //Do nothing
            }

            if (addResp != null)
            {
                // A reply with success false deletes nothing and is reported as an error, so the
                // same records are sent again after the retry pause.
                if (addResp.success)
                {
                    // Each sent record is deleted by the offset it was read at. Then Truncate is
                    // called and the file is closed before the next pass rereads it.
                    FileUtil fileReadWriter = FileUtil.NewFileUtil("data.txt");
                    foreach (UldData ud in list)
                    {
                        fileReadWriter.Delete(ud.offset);
                    }
                    fileReadWriter.Truncate();
                    fileReadWriter.Close();
                }
                else
                {
                    hadError = true;
                }
            }
            else
            {
                hadError = true;
            }

            if (hadError)
            {
                MyStatusUpdate("Error sending");
            }
            else
            {
                MyStatusUpdate("Success");
            }

            // True means failure, the value DoWork uses as its retry flag.
            return hadError;
        }
        #endregion
    }
}
