/*
 * Uploads scan data stored on the device to a web service, then downloads current movements and
 * open ULDs, all from one maximized form. Pressing sync runs fixed stages in order: OpenUld calls
 * built from the local mvmt and uld tables, the pending scans in data.txt, the pkgs, wpkgs, ipkgs,
 * epkgs and rpkgs tables, then CloseUld and DeleteUld calls, then the downloads. Each web call is
 * retried up to Global.Const.MAX_RETRIES times. Local rows or file lines are deleted only after
 * the server reports success for them. When any call gets no response at all, the form-wide
 * connError flag is set and every later upload stage is skipped. Progress text goes to lstInfo
 * through UpdateInfo, and the pending flags in Global together with PendingOnlinePkgs decide
 * whether the red upload label shows.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Drawing;
using System.Data.SqlServerCe;
using System.Reflection;
using System.Collections;
using NorleRio;

namespace ScanLink
{
    /// <summary>
    /// Form with no control box and no minimize or maximize buttons, so the user leaves it only
    /// through btnExit. btnNext opens the sort screen in batch mode, and btnSync runs the whole
    /// upload and download sequence on the UI thread.
    /// </summary>
    public class frmSync : Form
    {
        /// <summary>
        /// Designer container for components; Dispose releases it when the form is disposed.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label lblSyncScanner;
        private System.Windows.Forms.Button btnExit;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnSync;
        private System.Windows.Forms.ListBox lstInfo;
        private System.Windows.Forms.Label lblUpload;
        private System.Windows.Forms.Label lblConn;
        private System.Windows.Forms.Button btnNext;
        public System.Windows.Forms.CheckBox chkGetInbounds;

        /// <summary>
        /// Set when a web call still has no response after every retry, or when
        /// Global.GetCurrentStatus fails. It is cleared at the start of each sync, and once set it
        /// makes every remaining upload stage skip. SendUldBatch and the Send*Pkgs methods set it
        /// directly, not through their return values.
        /// </summary>
        public bool connError;
        /// <summary>
        /// True when the background sender in Global.SendUld still had unsent items when the form
        /// loaded. It is cleared only when a sync pass finds data.txt empty. Together with the
        /// Global pending flags it drives the red upload label and the confirmation shown on exit.
        /// </summary>
        public bool PendingOnlinePkgs;

        public frmSync()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Standard designer dispose: the container is disposed only when disposing is true, and
        /// the base Form cleanup always runs.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Text, position and size of every control come from the form's resource file through
        /// ApplyResources. Only the two label colours and the event hookups, including the form's
        /// Load, GotFocus and LostFocus handlers, are set in code here.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSync));
            this.lblSyncScanner = new System.Windows.Forms.Label();
            this.btnExit = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.btnSync = new System.Windows.Forms.Button();
            this.lstInfo = new System.Windows.Forms.ListBox();
            this.lblUpload = new System.Windows.Forms.Label();
            this.lblConn = new System.Windows.Forms.Label();
            this.btnNext = new System.Windows.Forms.Button();
            this.chkGetInbounds = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            // 
            // lblSyncScanner
            // 
            resources.ApplyResources(this.lblSyncScanner, "lblSyncScanner");
            this.lblSyncScanner.Name = "lblSyncScanner";
            // 
            // btnExit
            // 
            resources.ApplyResources(this.btnExit, "btnExit");
            this.btnExit.Name = "btnExit";
            this.btnExit.Click += new System.EventHandler(this.btnExit_Click);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // btnSync
            // 
            resources.ApplyResources(this.btnSync, "btnSync");
            this.btnSync.Name = "btnSync";
            this.btnSync.Click += new System.EventHandler(this.btnSync_Click);
            // 
            // lstInfo
            // 
            resources.ApplyResources(this.lstInfo, "lstInfo");
            this.lstInfo.Name = "lstInfo";
            // 
            // lblUpload
            // 
            resources.ApplyResources(this.lblUpload, "lblUpload");
            this.lblUpload.ForeColor = System.Drawing.Color.Red;
            this.lblUpload.Name = "lblUpload";
            // 
            // lblConn
            // 
            resources.ApplyResources(this.lblConn, "lblConn");
            this.lblConn.ForeColor = System.Drawing.Color.ForestGreen;
            this.lblConn.Name = "lblConn";
            // 
            // btnNext
            // 
            resources.ApplyResources(this.btnNext, "btnNext");
            this.btnNext.Name = "btnNext";
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
            // 
            // chkGetInbounds
            // 
            resources.ApplyResources(this.chkGetInbounds, "chkGetInbounds");
            this.chkGetInbounds.Name = "chkGetInbounds";
            // 
            // frmSync
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            resources.ApplyResources(this, "$this");
            this.ControlBox = false;
            this.Controls.Add(this.chkGetInbounds);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.btnNext);
            this.Controls.Add(this.lblConn);
            this.Controls.Add(this.lblUpload);
            this.Controls.Add(this.lstInfo);
            this.Controls.Add(this.btnSync);
            this.Controls.Add(this.btnExit);
            this.Controls.Add(this.lblSyncScanner);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmSync";
            this.Load += new System.EventHandler(this.frmSync_Load);
            this.LostFocus += new System.EventHandler(this.frmSync_LostFocus);
            this.GotFocus += new System.EventHandler(this.frmSync_GotFocus);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Prepares the form for syncing. It stops the background ULD sender, checks the server
        /// connection, and records whether that sender left anything unsent.
        /// </summary>
        private void frmSync_Load(object sender, EventArgs e)
        {
            WindowState = FormWindowState.Maximized;

            chkGetInbounds.Visible = false;

            // The sender is shut down before the form reads its AllSent flag, so the flag reflects
            // what the sender stopped with.
            if (Global.SendUld != null)
            {
                // The wait cursor covers ShutDown, which may block while the sender stops.
                Cursor.Current = Cursors.WaitCursor;
                Global.SendUld.ShutDown();
                Cursor.Current = Cursors.Default;
            }

            string msg = "";
            // WS_CheckConnection reports failure by filling msg, so an empty msg means the server
            // answered and the green label is shown.
            Global.WS_CheckConnection(MyAppSettings.Default.Location, MyAppSettings.Default.UserName, ref msg);
            lblConn.Visible = (msg.Length == 0);

            // After ShutDown, any item the sender did not deliver counts as pending, and syncing
            // is expected to move it through data.txt.
            PendingOnlinePkgs = !Global.SendUld.AllSent;

            btnExit.Enabled = true;
            btnNext.Enabled = true;
            btnSync.Enabled = true;
        }

        /// <summary>
        /// Recomputed every time the form regains focus, for example after the modal sort screen
        /// closes. Scans taken there can change the Global pending flags.
        /// </summary>
        private void frmSync_GotFocus(object sender, EventArgs e)
        {
            lblUpload.Visible = (Global.PendingUlds || Global.PendingPkgs || PendingOnlinePkgs);
        }

        /// <summary>
        /// Clears the progress log whenever another window takes focus, so each return to this form
        /// starts with an empty list.
        /// </summary>
        private void frmSync_LostFocus(object sender, EventArgs e)
        {
            lstInfo.Items.Clear();
        }

        /// <summary>
        /// If anything is still pending, the user must confirm leaving without a sync; No is the
        /// default button and cancels the exit. Otherwise, or on Yes, batch mode ends and a fresh
        /// background sender replaces the one stopped in Load before the form closes.
        /// </summary>
        private void btnExit_Click(object sender, EventArgs e)
        {
            if (PendingOnlinePkgs || Global.PendingUlds || Global.PendingPkgs)
            {
                if (MessageBox.Show(Properties.Resources.msgExitNoSync, Properties.Resources.msgConfirm,
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                        MessageBoxDefaultButton.Button2) == DialogResult.No)
                    return;
            }

            Global.BatchMode = false;
            // The sender shut down in Load is not restarted; a new sendUld instance takes its
            // place in Global.
            Global.SendUld = new sendUld();

            Global.FormBringToFront(this);

            Close();
        }

        /// <summary>
        /// Switches the application into batch mode and shows the sort screen modally. BatchMode
        /// stays true after the dialog closes and is reset to false only by btnExit.
        /// </summary>
        private void btnNext_Click(object sender, EventArgs e)
        {
            Global.BatchMode = true;

            frmSort frm = new frmSort();
            frm.ShowDialog();
            // The dialog is disposed as soon as ShowDialog returns, because a form shown modally
            // is not disposed automatically when it closes.
            frm.Dispose(); frm = null;

            Global.FormBringToFront(this);
        }

        /// <summary>
        /// Runs the full sync. All three buttons stay disabled until the end so the run cannot be
        /// restarted or left halfway. Because this runs on the UI thread, the log stays visible
        /// during the run only through the Refresh calls in UpdateInfo.
        /// </summary>
        private void btnSync_Click(object sender, EventArgs e)
        {
            btnExit.Enabled = false;
            btnNext.Enabled = false;
            btnSync.Enabled = false;

            lstInfo.Items.Clear();

            string msg = "";

            // The connection is checked first. If it fails, the message is logged, the buttons are
            // enabled again, and nothing is sent or deleted.
            UpdateInfo("Checking connection");

            Global.WS_CheckConnection(MyAppSettings.Default.Location, MyAppSettings.Default.UserName, ref msg);
            lblConn.Visible = (msg.Length == 0);
            lblConn.Refresh();
            if (msg.Length > 0)
            {
                UpdateInfo(msg);

                btnExit.Enabled = true;
                btnNext.Enabled = true;
                btnSync.Enabled = true;

                return;
            }

            SqlStmt sql = new SqlStmt();
            int i;
            int j;
            bool error = false;
            bool done = false;

            // connError is reset for this run. Every stage below checks it, and SendUldBatch and
            // the Send*Pkgs methods may set it.
            connError = false;

            msg = "";

            UpdateInfo("Sending Batch ULDs");

            // PendingUlds is cleared before the stage and set again only if an OpenUld call gets
            // no response.
            Global.PendingUlds = false;

            ScanLink.WebReference.OpenUldResponse res2 = null;
            ScanLink.WebReference.OpenUldRequest openuld = new ScanLink.WebReference.OpenUldRequest();

            // These hold the key of the previous row: uldnum, sorttype, loadname, and mvmtnum in
            // the variable named seal. Starting them empty makes the first row count as a new
            // group.
            string uld = "";
            string stype = "";
            string seal = "";
            string lpid = "";

            // Rows are ordered by the same four columns used for the group key, so rows with equal
            // keys are adjacent and each key is met as one run.
            sql.Execute("SELECT m.mvmtnum, m.mvmttype, m.loadname, m.sorttype, m.datacapt, u.sortdate, u.uldnum, u.sealnum, u.srv, u.eventtime FROM mvmt m, uld u WHERE m.mvmtnum=u.mvmtnum AND m.loadname=u.loadname AND m.sorttype=u.sorttype ORDER BY u.uldnum, u.sorttype, u.loadname, u.mvmtnum");

            while (sql.Read())
            {
                // Only the first row of each key run can send an OpenUld. For example, rows
                // (U1,A,L1,M1), (U1,A,L1,M1), (U1,A,L1,M2) give at most two calls.
                if (uld != sql.fetch("uldnum") ||
                    stype != sql.fetch("sorttype") ||
                    lpid != sql.fetch("loadname") ||
                    seal != sql.fetch("mvmtnum"))
                {
                    // Send OpenUld
                    if (!sql.fetchBool("srv") || Global.FoundPkgs(sql.fetch("uldnum"), sql.fetch("sealnum")))
                    {
                        // The call is made when the row's srv flag is false, or when
                        // Global.FoundPkgs reports packages for its uldnum and sealnum. Otherwise
                        // the group is skipped without a call.
                        res2 = null;

                        // An exception is caught into msg and the call is retried. The first
                        // non-null response ends the loop, whether it reports success or a
                        // rejection.
                        for (j = 0; j < Global.Const.MAX_RETRIES; j++)
                        {
                            msg = "";

                            try
                            {
                                // The same request object is refilled on every attempt and for
                                // every group, so each field must be assigned here and none may be
                                // left over from the previous group.
                                openuld.appVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                                openuld.deviceName = Global.GetRegDeviceID();
                                openuld.location = MyAppSettings.Default.Location;
                                openuld.userName = MyAppSettings.Default.UserName;
                                openuld.key = MyAppSettings.Default.TODKey;
                                openuld.sealNumber = sql.fetch("sealnum");
                                openuld.uldNumber = sql.fetch("uldnum");
                                openuld.loadChartId = sql.fetch("loadname");
                                openuld.mvmtNum = sql.fetch("mvmtnum");
                                openuld.mvmtType = sql.fetch("mvmttype");
                                openuld.sortType = sql.fetch("sorttype");

                                // Only the date parts of sortdate are sent; its time of day is
                                // dropped.
                                DateTime date = sql.fetchDateTime("sortdate");
                                openuld.sortDate = new ScanLink.WebReference.XmlDate();
                                openuld.sortDate.year = date.Year;
                                openuld.sortDate.month = date.Month;
                                openuld.sortDate.day = date.Day;

                                // eventtime is sent to the second; fractions of a second are
                                // dropped.
                                date = sql.fetchDateTime("eventtime");
                                openuld.eventTime = new ScanLink.WebReference.XmlDateTime();
                                openuld.eventTime.year = date.Year;
                                openuld.eventTime.month = date.Month;
                                openuld.eventTime.day = date.Day;
                                openuld.eventTime.hour = date.Hour;
                                openuld.eventTime.minute = date.Minute;
                                openuld.eventTime.second = date.Second;

                                res2 = Global.webService.OpenUld(openuld);
                            }
                            catch (Exception ex)
                            {
                                msg = "Exception! " + ex.Message;
                            }

                            if (res2 != null)
                                break;
                        }

                        // No response after all retries: the stage stops at this group, connError
                        // blocks every later upload stage, and PendingUlds stays set so the red
                        // label and the exit confirmation show. Only the last exception message is
                        // logged.
                        if (res2 == null)
                        {
                            error = true;
                            connError = true;

                            Global.PendingUlds = true;

                            if (msg.Length > 0)
                            {
                                UpdateInfo(msg);
                                msg = "";
                            }

                            break;
                        }
                        else if (!res2.success)
                        {
                            // A rejection is logged with the ULD number but neither sets error nor
                            // stops the loop, so the remaining groups are still sent.
                            UpdateInfo(openuld.uldNumber + ": " + res2.msgName);
                        }
                    }

                    // The key is updated even when the srv/FoundPkgs test skipped the call, so
                    // later rows of a skipped group do not trigger a call either.
                    uld = sql.fetch("uldnum");
                    stype = sql.fetch("sorttype");
                    lpid = sql.fetch("loadname");
                    seal = sql.fetch("mvmtnum");
                }
            }

            // Sends the lines queued in data.txt in passes. Each pass takes one run of lines with
            // the same value in the second column and deletes those lines once the server accepts
            // them.
            if (!connError)
            {
                done = false;
                
                UpdateInfo("Sending pending scans");

                ArrayList list = new ArrayList();

                // Each pass reads data.txt from the start again, because SendUldBatch removes the
                // lines of every accepted batch. The loop ends when a pass reads no usable lines,
                // or at the first failed batch.
                while (!done)
                {
                    int counter = 0;
                    int batch = 1;
                    // Set from the second column of the first line of the pass. It is passed to
                    // SendUldBatch as its sealnumber argument and sent as the parentSeal of every
                    // event in the batch.
                    string lastStype = "";

                    list.Clear();

                    // offset is the position FileUtil reports for each line. It is kept with the
                    // line so that SendUldBatch can delete exactly the lines it sent.
                    NorleRio.FileUtil fu = NorleRio.FileUtil.NewFileUtil("data.txt");
                    fu.Seek(0, SeekOrigin.Begin);

                    string line;
                    int offset;

                    while (fu.NextString(out line, out offset))
                    {
                        // counter also counts the line that ends the pass, so that line is read
                        // but not added to the list.
                        counter++;

                        // Each line is tab-separated: the item, the group value, then a 14-digit
                        // timestamp. Its characters 0-3 are the year, 4-5 the month, 6-7 the day,
                        // 8-9 the hour, 10-11 the minute and 12-13 the second.
                        string[] str = line.Split('\t');
                        UldData uld2 = new UldData();
                        uld2.Item = str[0];
                        // A timestamp shorter than 14 characters makes Substring throw, and
                        // out-of-range parts make the DateTime constructor throw. Neither is
                        // caught in this method.
                        uld2.EventTime = new DateTime(Global.atoi(str[2].Substring(0, 4)), Global.atoi(str[2].Substring(4, 2)), Global.atoi(str[2].Substring(6, 2)), Global.atoi(str[2].Substring(8, 2)), Global.atoi(str[2].Substring(10, 2)), Global.atoi(str[2].Substring(12, 2)));
                        uld2.offset = offset;

                        if (lastStype == "")
                        {
                            lastStype = str[1];
                        }

                        // A batch ends after 50 lines, or before the first line whose sort type
                        // differs from the one on the first line; that line waits for the next pass.
                        if (lastStype != str[1] || counter > Global.Const.MAX_BATCH)
                        {
                            break;
                        }

                        list.Add(uld2);
                    }

                    // The file is closed before sending because SendUldBatch opens data.txt again
                    // to delete the sent lines.
                    fu.Close();

                    if (list.Count > 0)
                    {
                        UpdateInfo("... pending scans - batch " + batch.ToString());

                        msg = "";
                        // batch=false tells SendUldBatch that the list holds UldData to convert
                        // and lines to delete from the file; addp=true selects AddToUld2. On
                        // failure the lines stay in data.txt and PendingOnlinePkgs stays true.
                        if (!SendUldBatch(list, lastStype, false, true, ref msg))
                        {
                            done = false;
                            error = true;
                            if (msg.Length > 0)
                            {
                                UpdateInfo(msg);
                                msg = "";
                            }
                            break;
                        }

                        batch++;
                    }
                    else
                    {
                        // An empty read means every queued online scan has been accepted, so the
                        // pending flag from Load is cleared.
                        done = true;
                        PendingOnlinePkgs = false;
                    }
                }
            }

            if (!connError)
            {
                UpdateInfo("Sending Batch scans");
                msg = "";

                // Each Send*Pkgs stage below writes its own result into error, and a failed stage
                // leaves Global.PendingPkgs set for the stages after it.
                error = !SendBatchPkgs(ref msg);

                // Assigned rather than OR-ed, so the first scan stage replaces whatever value was
                // left from an earlier sync.
                Global.PendingPkgs = error;

                if (msg.Length > 0)
                {
                    UpdateInfo(msg);
                    msg = "";
                }
            }

            if (!connError)
            {
                UpdateInfo("Sending Warehouse Scans");
                msg = "";

                // OR-ed, so a failure in any scan stage keeps PendingPkgs set until a later sync
                // clears it.
                error = !SendWhsPkgs(ref msg);

                Global.PendingPkgs |= error;

                if (msg.Length > 0)
                {
                    UpdateInfo(msg);
                    msg = "";
                }
            }

            if (!connError)
            {
                UpdateInfo("Sending Inbound Scans");
                msg = "";

                error = !SendInbPkgs(ref msg);

                Global.PendingPkgs |= error;

                if (msg.Length > 0)
                {
                    UpdateInfo(msg);
                    msg = "";
                }
            }

            if (!connError)
            {
                UpdateInfo("Sending Exception Scans");
                msg = "";

                error = !SendExcPkgs(ref msg);

                Global.PendingPkgs |= error;

                if (msg.Length > 0)
                {
                    UpdateInfo(msg);
                    msg = "";
                }
            }

            if (!connError)
            {
                UpdateInfo("Sending Warehouse Out Scans");
                msg = "";

                error = !SendWhsOutPkgs(ref msg);

                Global.PendingPkgs |= error;

                if (msg.Length > 0)
                {
                    UpdateInfo(msg);
                    msg = "";
                }
            }

            // Sends CloseUld for every ULD row marked closed but not deleted, oldest event first.
            // ULDs marked for deletion are left to the next stage.
            if (!connError)
            {
                UpdateInfo("Closing Batch ULDs");

                // Cleared again before this stage; only a call with no response sets it back.
                Global.PendingUlds = false;

                ScanLink.WebReference.CloseUldResponse res3 = null;
                ScanLink.WebReference.CloseUldRequest closeuld = new ScanLink.WebReference.CloseUldRequest();

                sql.Execute("SELECT * FROM uld WHERE closeuld=1 AND deleteuld=0 ORDER BY eventtime");

                while (sql.Read())
                {
                    res3 = null;

                    for (i = 0; i < Global.Const.MAX_RETRIES; i++)
                    {
                        msg = "";

                        try
                        {
                            closeuld.appVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                            closeuld.deviceName = Global.GetRegDeviceID();
                            closeuld.location = MyAppSettings.Default.Location;
                            closeuld.userName = MyAppSettings.Default.UserName;
                            closeuld.key = MyAppSettings.Default.TODKey;
                            closeuld.sealNumber = sql.fetch("sealnum");
                            // prcFull is read as an integer and sent as the ULD's percentage full.
                            closeuld.pctFull = sql.fetchInt("prcFull");

                            DateTime date = sql.fetchDateTime("eventtime");

                            closeuld.eventTime = new ScanLink.WebReference.XmlDateTime();
                            closeuld.eventTime.year = date.Year;
                            closeuld.eventTime.month = date.Month;
                            closeuld.eventTime.day = date.Day;
                            closeuld.eventTime.hour = date.Hour;
                            closeuld.eventTime.minute = date.Minute;
                            closeuld.eventTime.second = date.Second;

                            res3 = Global.webService.CloseUld(closeuld);
                        }
                        catch (Exception ex)
                        {
                            msg = "Exception! " + ex.Message;
                        }

                        if (res3 != null)
                            break;
                    }

                    // Same handling as the open stage: no response ends the stage and sets
                    // connError, which skips the delete stage. A rejection is only logged.
                    if (res3 == null)
                    {
                        error = true;
                        connError = true;
                        Global.PendingUlds = true;

                        if (msg.Length > 0)
                        {
                            UpdateInfo(msg);
                            msg = "";
                        }

                        break;
                    }
                    else if (!res3.success)
                    {
                        UpdateInfo(closeuld.sealNumber + ": " + res3.msgName);
                    }
                }
            }

            // Send DeleteUld to server
            if (!connError)
            {
                // Every row marked deleteuld is sent, whether or not it is also marked closeuld,
                // oldest first.
                UpdateInfo("Deleting Batch ULDs");

                Global.PendingUlds = false;

                ScanLink.WebReference.DeleteUldResponse res4 = null;
                ScanLink.WebReference.DeleteUldRequest deleteuld = new ScanLink.WebReference.DeleteUldRequest();

                sql.Execute("SELECT * FROM uld WHERE deleteuld=1 ORDER BY eventtime");

                while (sql.Read())
                {
                    res4 = null;

                    for (i = 0; i < Global.Const.MAX_RETRIES; i++)
                    {
                        msg = "";

                        try
                        {
                            deleteuld.appVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                            deleteuld.deviceName = Global.GetRegDeviceID();
                            deleteuld.location = MyAppSettings.Default.Location;
                            deleteuld.userName = MyAppSettings.Default.UserName;
                            deleteuld.key = MyAppSettings.Default.TODKey;
                            deleteuld.sealNumber = sql.fetch("sealnum");

                            // Unlike the open and close stages, the event time sent is the
                            // device's current time, not the row's stored eventtime.
                            DateTime now = DateTime.Now;
                            deleteuld.eventTime = new ScanLink.WebReference.XmlDateTime();
                            deleteuld.eventTime.year = now.Year;
                            deleteuld.eventTime.month = now.Month;
                            deleteuld.eventTime.day = now.Day;
                            deleteuld.eventTime.hour = now.Hour;
                            deleteuld.eventTime.minute = now.Minute;
                            deleteuld.eventTime.second = now.Second;

                            // This stage calls RaiseGPRSConnection before each DeleteUld attempt;
                            // no other stage in this form calls it.
                            Global.webService.RaiseGPRSConnection();

                            res4 = Global.webService.DeleteUld(deleteuld);
                        }
                        catch (Exception ex)
                        {
                            msg = "Exception! " + ex.Message;
                        }

                        if (res4 != null)
                            break;
                    }

                    if (res4 == null)
                    {
                        error = true;
                        connError = true;
                        Global.PendingUlds = true;

                        if (msg.Length > 0)
                        {
                            UpdateInfo(msg);
                            msg = "";
                        }

                        break;
                    }
                    else if (!res4.success)
                    {
                        UpdateInfo(deleteuld.sealNumber + ": " + res4.msgName);
                    }
                }
            }

            // The statement object shared by the ULD stages is closed here, and each Send*Pkgs
            // method opens its own.
            sql.Close();

            // Runs only when every upload stage got a response from the server.
            if (!connError)
                Global.UpdateUld(null);

            // Upload failures are forgotten here, so the final status shown depends on connError
            // and on the download steps below.
            error = false;

            if (!connError)
            {
                UpdateInfo("Getting active movements/loads");

                ScanLink.WebReference.GetLoadPlansResponse res5 = null;
                // A failure to get any response sets error and logs msg. A rejected reply is only
                // logged, and in that case the open-ULD download below is skipped.
                if (!Global.WS_GetMovements(ref res5, ref msg))
                {
                    error = true;
                    if (msg.Length > 0)
                    {
                        UpdateInfo(msg);
                        msg = "";
                    }
                }
                else if (!res5.success)
                {
                    UpdateInfo(Properties.Resources.msgErrorReply + res5.msgName);
                }
                else
                {
                    UpdateInfo("Getting active ULDs");

                    Cursor.Current = Cursors.WaitCursor;

                    // Open ULDs are requested for three sort dates, yesterday, today and tomorrow:
                    // the first pass uses Today minus one day and each pass adds one day.
                    DateTime date = DateTime.Today.AddDays(-1);

                    for (i = 0; i < 3; i++)
                    {
                        ScanLink.WebReference.GetOpenUldsResponse res3 = null;

                        for (j = 0; j < Global.Const.MAX_RETRIES; j++)
                        {
                            msg = "";

                            try
                            {
                                ScanLink.WebReference.GetOpenUldsRequest getuld = new ScanLink.WebReference.GetOpenUldsRequest();
                                getuld.appVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                                getuld.deviceName = Global.GetRegDeviceID();
                                getuld.location = MyAppSettings.Default.Location;
                                getuld.userName = MyAppSettings.Default.UserName;
                                getuld.key = MyAppSettings.Default.TODKey;
                                getuld.sortDate = new ScanLink.WebReference.XmlDate();
                                getuld.sortDate.year = date.Year;
                                getuld.sortDate.month = date.Month;
                                getuld.sortDate.day = date.Day;

                                res3 = Global.webService.GetOpenUlds(getuld);
                            }
                            catch (Exception ex)
                            {
                                msg = "Exception! " + ex.Message;
                            }

                            if (res3 != null)
                                break;
                        }

                        // No response sets error and stops the date loop. connError is not set
                        // here, but the status download below is still skipped because error is
                        // true.
                        if (res3 == null)
                        {
                            error = true;
                            if (msg.Length > 0)
                            {
                                UpdateInfo(msg);
                                msg = "";
                            }
                        }
                        else
                        {
                            // A rejected reply is logged, and its ulds are still handed to
                            // Global.UpdateUld.
                            if (!res3.success)
                            {
                                UpdateInfo(Properties.Resources.msgErrorReply + res3.msgName);
                            }

                            Global.UpdateUld(res3.ulds, true);
                        }

                        if (error)
                            break;

                        date = date.AddDays(1);
                    }

                    Cursor.Current = Cursors.Default;
                }
            }

            // The status download runs only for devices with the Inbound setting and only when
            // every earlier step succeeded. A failure sets connError. msg is always logged, and an
            // empty msg adds no line.
            if (MyAppSettings.Default.Inbound && !error && !connError)
            {
                UpdateInfo("Getting status data");

                Cursor.Current = Cursors.WaitCursor;

                connError = !Global.GetCurrentStatus(ref msg, false);
                UpdateInfo(msg);

                Cursor.Current = Cursors.Default;
            }

            // With connError set, or with error set and msg empty, the connection-failure message
            // is shown. Otherwise the app checks for an update. For example, error=true with a
            // non-empty msg still counts as reached and runs the update check.
            if (connError || (error && msg.Length == 0))
                UpdateInfo(Properties.Resources.msgConnectionFailure);
            else
            {
                UpdateInfo("Checking for updates");
                Global.CheckForUpdate(false);
            }

            UpdateInfo("Done");

            // The green label uses the inverse of the failure condition above, so it shows exactly
            // when the update check ran.
            lblConn.Visible = (!connError && (!error || msg.Length != 0));
            lblUpload.Visible = (Global.PendingUlds || Global.PendingPkgs || PendingOnlinePkgs);

            btnExit.Enabled = true;
            btnNext.Enabled = true;
            btnSync.Enabled = true;
        }

        /// <summary>
        /// Appends a message to the log in pieces of at most 35 characters after trimming. An
        /// 80-character message becomes three items of 35, 35 and 10. Selecting the last item
        /// scrolls the list to it; on an empty list the index is -1, which clears the selection.
        /// </summary>
        private void UpdateInfo(string msg)
        {
            string message = msg.Trim();

            const int linesize = 35;

            while (message != "")
            {
                if (message.Length > linesize)
                {
                    lstInfo.Items.Insert(lstInfo.Items.Count, message.Substring(0, linesize));
                    message = message.Substring(linesize);
                }
                else
                {
                    lstInfo.Items.Insert(lstInfo.Items.Count, message);
                    message = "";
                }
            }

            lstInfo.Refresh();
            lstInfo.SelectedIndex = lstInfo.Items.Count - 1;
        }

        /// <summary>
        /// Sends one group of events to AddToUld2, or to RemFromUld2 when addp is false, with
        /// sealnumber as parentSeal. When batch is true the list must hold XmlEvent objects; when
        /// false it must hold UldData, whose data.txt lines are deleted on success. Returns true
        /// only when the server reports success.
        /// </summary>
        private bool SendUldBatch(ArrayList list, string sealnumber, bool batch, bool addp, ref string errMsg)
        {
            // error starts true, so the method returns false when every attempt throws and no
            // response arrives.
            bool error = true;
            int counter = 0;

            // The array has one slot per list entry, and counter fills it in list order.
            ScanLink.WebReference.XmlEvent[] events = new ScanLink.WebReference.XmlEvent[list.Count];

            if (batch)
            {
                // Create array for call to server
                foreach (ScanLink.WebReference.XmlEvent xmlevent in list)
                {
                    // In batch mode the list already holds XmlEvent objects built by
                    // SendBatchPkgs, and they are placed in the array as they are.
                    events[counter] = xmlevent;
                    counter++;
                }
            }
            else
            {
                // Create array for call to server
                foreach (UldData xmlevent in list)
                {
                    // Converts a line read from data.txt into the service's event type, with its
                    // time to the second.
                    events[counter] = new ScanLink.WebReference.XmlEvent();
                    events[counter].item = xmlevent.Item;
                    events[counter].time = new ScanLink.WebReference.XmlDateTime();
                    events[counter].time.year = xmlevent.EventTime.Year;
                    events[counter].time.month = xmlevent.EventTime.Month;
                    events[counter].time.day = xmlevent.EventTime.Day;
                    events[counter].time.hour = xmlevent.EventTime.Hour;
                    events[counter].time.minute = xmlevent.EventTime.Minute;
                    events[counter].time.second = xmlevent.EventTime.Second;
                    counter++;
                }
            }

            // Only a thrown call is retried. The first response ends the loop, and a rejection
            // fills errMsg with "Error! " and the server's message name without another attempt.
            for (int i = 0; i < Global.Const.MAX_RETRIES; i++)
            {
                if (addp)
                {
                    ScanLink.WebReference.AddToUld2Response res4 = null;
                    errMsg = "";

                    try
                    {
                        ScanLink.WebReference.AddToUld2Request addtoUldRequest = new ScanLink.WebReference.AddToUld2Request();
                        addtoUldRequest.appVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                        addtoUldRequest.deviceName = Global.GetRegDeviceID();
                        addtoUldRequest.location = MyAppSettings.Default.Location;
                        addtoUldRequest.userName = MyAppSettings.Default.UserName;
                        addtoUldRequest.key = MyAppSettings.Default.TODKey;
                        addtoUldRequest.parentSeal = sealnumber;
                        addtoUldRequest.events = events;

                        res4 = Global.webService.AddToUld2(addtoUldRequest);
                    }
                    catch (Exception e)
                    {
                        errMsg = "Exception! " + e.Message;
                    }

                    if (res4 != null)
                    {
                        // error follows the server's success flag, which is what the method
                        // returns.
                        error = !res4.success;
                        if (res4.success)
                            break;

                        errMsg = "Error! " + res4.msgName;
                        break;
                    }

                    // Reached only when the call threw. After the second throw the form-wide
                    // connError is set, so the caller's later stages are skipped.
                    if (i == Global.Const.MAX_RETRIES - 1)
                        connError = true;
                }
                else
                {
                    // Same request and retry handling as the add branch, but it sends RemFromUld2
                    // to take the events off the parent seal.
                    ScanLink.WebReference.RemFromUld2Response res4 = null;
                    errMsg = "";

                    try
                    {
                        ScanLink.WebReference.RemFromUld2Request remfromUldRequest = new ScanLink.WebReference.RemFromUld2Request();
                        remfromUldRequest.appVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                        remfromUldRequest.deviceName = Global.GetRegDeviceID();
                        remfromUldRequest.location = MyAppSettings.Default.Location;
                        remfromUldRequest.userName = MyAppSettings.Default.UserName;
                        remfromUldRequest.key = MyAppSettings.Default.TODKey;
                        remfromUldRequest.parentSeal = sealnumber;
                        remfromUldRequest.events = events;

                        res4 = Global.webService.RemFromUld2(remfromUldRequest);
                    }
                    catch (Exception e)
                    {
                        errMsg = "Exception! " + e.Message;
                    }

                    if (res4 != null)
                    {
                        error = !res4.success;
                        if (res4.success)
                            break;

                        errMsg = "Error! " + res4.msgName;
                        break;
                    }

                    // As in the add branch, this line is reached only when the last attempt also
                    // threw, and then connError is set.
                    if (i == Global.Const.MAX_RETRIES - 1)
                        connError = true;
                }
            }

            // Only the file-based lists are cleaned up here. pkgs rows from SendBatchPkgs are
            // deleted by the caller through DeletePkgs.
            if (!error && !batch)
            {

                NorleRio.FileUtil fu = NorleRio.FileUtil.NewFileUtil("data.txt");

                foreach (UldData xmlevent in list)
                {
                    // Each line is deleted by the offset recorded when it was read. data.txt must
                    // not change between the read in btnSync_Click and this delete, or the offsets
                    // no longer match their lines.
                    fu.Delete(xmlevent.offset);
                }

                // FileUtil.Truncate runs once after all deletes, and the file is closed before the
                // method returns.
                fu.Truncate();
                fu.Close();
            }

            return (!error);
        }

        /// <summary>
        /// Sends the pkgs table in groups. Each pass queries again, takes the first run of rows
        /// with the same sealnum and direction, up to MAX_BATCH rows, sends it through
        /// SendUldBatch, and deletes those ids. It stops at the first failure, leaving the rest for
        /// a later sync.
        /// </summary>
        private bool SendBatchPkgs(ref string errMsg)
        {
            bool error = false;
            bool done = false;

            ArrayList list = new ArrayList();
            ArrayList list2 = new ArrayList();

            SqlStmt sql = new SqlStmt();

            string seal = "";
            bool addp;
            int batch = 1;

            while (!done)
            {
                seal = "";
                addp = true;

                list.Clear();
                list2.Clear();

                // The query runs again on every pass, since accepted rows were deleted. The first
                // row read is therefore always the oldest unsent row of the lowest seal.
                sql.Execute("SELECT * FROM pkgs ORDER BY sealnum, eventtime, id");

                while (sql.Read())
                {
                    // The group ends on a full batch, a new seal, or a direction change. With rows
                    // (S1 add), (S1 add), (S1 remove), two are sent; the next pass starts at S1
                    // remove. In a remove run, a row is kept only if its remp flag is true.
                    if (list.Count == Global.Const.MAX_BATCH || ((list.Count > 0) && (seal != sql.fetch("sealnum") || (addp && !sql.fetchBool("addp")) || (!addp && !sql.fetchBool("remp")))))
                    {
                        break;
                    }

                    // seal and addp take the values from the group's first row and are sent with
                    // the whole batch.
                    seal = sql.fetch("sealnum");
                    addp = sql.fetchBool("addp");

                    ScanLink.WebReference.XmlEvent scan = new ScanLink.WebReference.XmlEvent();
                    scan.item = sql.fetch("tracknum");

                    DateTime date = sql.fetchDateTime("eventtime");
                    scan.time = new ScanLink.WebReference.XmlDateTime();
                    scan.time.year = date.Year;
                    scan.time.month = date.Month;
                    scan.time.day = date.Day;
                    scan.time.hour = date.Hour;
                    scan.time.minute = date.Minute;
                    scan.time.second = date.Second;

                    list.Add(scan);
                    // The row ids are kept in list2, in the same order as list, for the delete
                    // after success.
                    list2.Add(sql.fetchInt("id"));
                }

                if (list.Count > 0)
                {
                    UpdateInfo("... Batch scans - batch " + batch.ToString());

                    batch++;

                    if (SendUldBatch(list, seal, true, addp, ref errMsg))
                    {
                        // Rows are deleted only after the server accepts the batch. A failed batch
                        // stays in pkgs and is sent again on the next sync.
                        DeletePkgs("pkgs", list2);
                    }
                    else
                    {
                        error = true;
                        break;
                    }
                }
                else
                {
                    done = true;
                }
            }

            sql.Close();

            return (!error);
        }

        /// <summary>
        /// Builds one statement of the form DELETE FROM table WHERE id IN (4, 7, 9) for ids 4, 7
        /// and 9. An empty list runs nothing. The table name is pasted into the SQL text, and the
        /// callers pass only fixed table names.
        /// </summary>
        private void DeletePkgs(string tablename, ArrayList ids)
        {
            if (ids.Count > 0)
            {
                int counter = 0;

                SqlStmt sql = new SqlStmt();

                string stmt = "DELETE FROM " + tablename + " WHERE id IN (";

                foreach (int id in ids)
                {
                    stmt += id.ToString();
                    counter++;
                    // A comma is added after every id except the last, so the list never ends with
                    // a separator.
                    if (counter < ids.Count)
                        stmt += ", ";
                }

                stmt += ")";

                sql.ExecuteNonQuery(stmt);
                sql.Close();
            }
        }

        /// <summary>
        /// Sends wpkgs rows through WhseScan in groups that share one warehouse location, at most
        /// MAX_BATCH rows each, querying again after each accepted group. Returns false at the
        /// first rejected or unanswered group and leaves its rows in place.
        /// </summary>
        private bool SendWhsPkgs(ref string errMsg)
        {
            bool error = false;
            bool done = false;

            string whseloc = "";
            SqlStmt sql = new SqlStmt();

            ArrayList list = new ArrayList();
            ArrayList list2 = new ArrayList();

            int counter = 0;
            int batch = 1;

            while (!done)
            {
                whseloc = "";

                list.Clear();
                list2.Clear();

                sql.Execute("SELECT * FROM wpkgs ORDER BY whslocation, eventtime, id");

                while (sql.Read())
                {
                    // A group ends on a new location or a full batch. Locations A, A, B give one
                    // call for the two A rows, and B is sent on the next pass.
                    if ((list.Count > 0 && whseloc != sql.fetch("whslocation")) || list.Count == Global.Const.MAX_BATCH)
                    {
                        break;
                    }

                    whseloc = sql.fetch("whslocation");

                    ScanLink.WebReference.XmlWhseEvent scan = new ScanLink.WebReference.XmlWhseEvent();
                    scan.whseLoc = sql.fetch("whslocation");
                    scan.item = sql.fetch("tracknum");
                    scan.statusCode = sql.fetchFull("statuscode");
                    scan.sortType = sql.fetch("sorttype");

                    DateTime date = sql.fetchDateTime("sortdate");
                    scan.sortDate = new ScanLink.WebReference.XmlDate();
                    scan.sortDate.year = date.Year;
                    scan.sortDate.month = date.Month;
                    scan.sortDate.day = date.Day;

                    date = sql.fetchDateTime("eventtime");
                    scan.time = new ScanLink.WebReference.XmlDateTime();
                    scan.time.year = date.Year;
                    scan.time.month = date.Month;
                    scan.time.day = date.Day;
                    scan.time.hour = date.Hour;
                    scan.time.minute = date.Minute;
                    scan.time.second = date.Second;

                    list.Add(scan);
                    list2.Add(sql.fetchInt("id"));
                }

                if (list.Count > 0)
                {
                    UpdateInfo("... Warehouse scans - batch " + batch.ToString());

                    batch++;

                    // counter is reused to fill the request array from the list in order.
                    counter = 0;
                    ScanLink.WebReference.XmlWhseEvent[] events = new ScanLink.WebReference.XmlWhseEvent[list.Count];

                    foreach (ScanLink.WebReference.XmlWhseEvent scan in list)
                    {
                        events[counter] = scan;
                        counter++;
                    }

                    ScanLink.WebReference.WhseScanResponse res2 = null;
                    ScanLink.WebReference.WhseScanRequest scanRequest = new ScanLink.WebReference.WhseScanRequest();

                    // Only a thrown call is retried. The first response ends the loop whether it
                    // succeeds or not, and a rejection sets errMsg from the server's message name.
                    for (int i = 0; i < Global.Const.MAX_RETRIES; i++)
                    {
                        errMsg = "";

                        try
                        {
                            scanRequest.appVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                            scanRequest.deviceName = Global.GetRegDeviceID();
                            scanRequest.location = MyAppSettings.Default.Location;
                            scanRequest.userName = MyAppSettings.Default.UserName;
                            scanRequest.key = MyAppSettings.Default.TODKey;
                            scanRequest.scans = events;

                            res2 = Global.webService.WhseScan(scanRequest);
                        }
                        catch (Exception e)
                        {
                            errMsg = "Exception! " + e.Message;
                        }

                        if (res2 != null)
                        {
                            error = !res2.success;
                            if (res2.success)
                                break;

                            errMsg = "Error! " + res2.msgName;
                            break;
                        }
                    }

                    // No response after all retries sets the form-wide connError, which makes
                    // btnSync_Click skip the stages after this one.
                    if (res2 == null)
                    {
                        error = true;
                        connError = true;
                        break;
                    }

                    // A rejection also stops the stage but leaves connError alone, so later stages
                    // still run.
                    if (!error)
                    {
                        DeletePkgs("wpkgs", list2);
                    }
                    else
                    {
                        break;
                    }
                }
                else
                {
                    done = true;
                }
            }

            sql.Close();

            return (!error);
        }

        /// <summary>
        /// Sends ipkgs rows through Scan, oldest event first. Batches have no grouping beyond
        /// MAX_BATCH, and the table is queried again after each accepted batch. Failure handling
        /// matches SendWhsPkgs: no response sets connError, and a rejection only stops this stage.
        /// </summary>
        private bool SendInbPkgs(ref string errMsg)
        {
            bool error = false;
            bool done = false;

            SqlStmt sql = new SqlStmt();

            ArrayList list = new ArrayList();
            ArrayList list2 = new ArrayList();

            int counter = 0;
            int batch = 1;

            while (!done)
            {
                list.Clear();
                list2.Clear();

                sql.Execute("SELECT * FROM ipkgs ORDER BY eventtime, id");

                while (sql.Read())
                {
                    // Rows have no grouping key here, so a batch ends only when it is full or the
                    // rows run out.
                    if (list.Count == Global.Const.MAX_BATCH)
                    {
                        break;
                    }

                    ScanLink.WebReference.XmlScanEvent scan = new ScanLink.WebReference.XmlScanEvent();
                    scan.item = sql.fetch("tracknum");
                    scan.statusCode = sql.fetchFull("statuscode");
                    scan.sortType = sql.fetch("sorttype");

                    DateTime date = sql.fetchDateTime("sortdate");
                    scan.sortDate = new ScanLink.WebReference.XmlDate();
                    scan.sortDate.year = date.Year;
                    scan.sortDate.month = date.Month;
                    scan.sortDate.day = date.Day;

                    date = sql.fetchDateTime("eventtime");
                    scan.time = new ScanLink.WebReference.XmlDateTime();
                    scan.time.year = date.Year;
                    scan.time.month = date.Month;
                    scan.time.day = date.Day;
                    scan.time.hour = date.Hour;
                    scan.time.minute = date.Minute;
                    scan.time.second = date.Second;

                    list.Add(scan);
                    list2.Add(sql.fetchInt("id"));
                }

                if (list.Count > 0)
                {
                    UpdateInfo("... Inbound scans - batch " + batch.ToString());

                    batch++;

                    counter = 0;
                    ScanLink.WebReference.XmlScanEvent[] events = new ScanLink.WebReference.XmlScanEvent[list.Count];

                    foreach (ScanLink.WebReference.XmlScanEvent scan in list)
                    {
                        events[counter] = scan;
                        counter++;
                    }

                    ScanLink.WebReference.ScanResponse res2 = null;
                    ScanLink.WebReference.ScanRequest scanRequest = new ScanLink.WebReference.ScanRequest();

                    for (int i = 0; i < Global.Const.MAX_RETRIES; i++)
                    {
                        errMsg = "";

                        try
                        {
                            scanRequest.appVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                            scanRequest.deviceName = Global.GetRegDeviceID();
                            scanRequest.location = MyAppSettings.Default.Location;
                            scanRequest.userName = MyAppSettings.Default.UserName;
                            scanRequest.key = MyAppSettings.Default.TODKey;
                            scanRequest.scans = events;

                            res2 = Global.webService.Scan(scanRequest);
                        }
                        catch (Exception e)
                        {
                            errMsg = "Exception! " + e.Message;
                        }

                        if (res2 != null)
                        {
                            error = !res2.success;
                            if (res2.success)
                                break;

                            errMsg = "Error! " + res2.msgName;
                            break;
                        }
                    }

                    // Reached only when every attempt threw, because any response ends the retry
                    // loop above.
                    if (res2 == null)
                    {
                        error = true;
                        connError = true;
                        break;
                    }

                    if (!error)
                    {
                        DeletePkgs("ipkgs", list2);
                    }
                    else
                    {
                        break;
                    }
                }
                else
                {
                    done = true;
                }
            }

            sql.Close();

            return (!error);

        }

        /// <summary>
        /// Sends epkgs rows through XcpScan in plain batches of up to MAX_BATCH, oldest first,
        /// deleting each accepted batch before querying again. Each event gets a fixed remark and a
        /// shipper value.
        /// </summary>
        private bool SendExcPkgs(ref string errMsg)
        {
            bool error = false;
            bool done = false;

            SqlStmt sql = new SqlStmt();

            ArrayList list = new ArrayList();
            ArrayList list2 = new ArrayList();

            int counter = 0;
            int batch = 1;

            while (!done)
            {
                list.Clear();
                list2.Clear();

                sql.Execute("SELECT * FROM epkgs ORDER BY eventtime, id");

                while (sql.Read())
                {
                    if (list.Count == Global.Const.MAX_BATCH)
                    {
                        break;
                    }

                    ScanLink.WebReference.XmlXcpEvent scan = new ScanLink.WebReference.XmlXcpEvent();
                    // Every event carries the same remark text; no value from the table goes into
                    // it.
                    scan.remark = "N/A";
                    scan.item = sql.fetch("tracknum");

                    // The shipper is taken from the item only when it is an 18-character number
                    // that starts with "1Z" and passes Global.DALSALORCheckSum. In that case it is
                    // characters 2 to 7: "1Z" followed by "ABC123" and ten more characters gives
                    // "ABC123". Any other item is sent with "000000".
                    string shipper = "000000";
                    if (scan.item.Length == 18 && scan.item.Substring(0, 2) == "1Z" && Global.DALSALORCheckSum(scan.item))
                    {
                        shipper = scan.item.Substring(2, 6);
                    }

                    scan.shipper = shipper;
                    // For these events the status code comes from the exceptcode column, not from
                    // statuscode.
                    scan.statusCode = sql.fetchFull("exceptcode");
                    scan.sortType = sql.fetch("sorttype");

                    DateTime date = sql.fetchDateTime("sortdate");
                    scan.sortDate = new ScanLink.WebReference.XmlDate();
                    scan.sortDate.year = date.Year;
                    scan.sortDate.month = date.Month;
                    scan.sortDate.day = date.Day;

                    date = sql.fetchDateTime("eventtime");
                    scan.time = new ScanLink.WebReference.XmlDateTime();
                    scan.time.year = date.Year;
                    scan.time.month = date.Month;
                    scan.time.day = date.Day;
                    scan.time.hour = date.Hour;
                    scan.time.minute = date.Minute;
                    scan.time.second = date.Second;

                    list.Add(scan);
                    list2.Add(sql.fetchInt("id"));
                }

                if (list.Count > 0)
                {
                    UpdateInfo("... Exception scans - batch " + batch.ToString());

                    batch++;

                    counter = 0;
                    ScanLink.WebReference.XmlXcpEvent[] events = new ScanLink.WebReference.XmlXcpEvent[list.Count];

                    foreach (ScanLink.WebReference.XmlXcpEvent scan in list)
                    {
                        events[counter] = scan;
                        counter++;
                    }

                    ScanLink.WebReference.XcpScanResponse res2 = null;
                    ScanLink.WebReference.XcpScanRequest scanRequest = new ScanLink.WebReference.XcpScanRequest();

                    for (int i = 0; i < Global.Const.MAX_RETRIES; i++)
                    {
                        errMsg = "";

                        try
                        {
                            scanRequest.appVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                            scanRequest.deviceName = Global.GetRegDeviceID();
                            scanRequest.location = MyAppSettings.Default.Location;
                            scanRequest.userName = MyAppSettings.Default.UserName;
                            scanRequest.key = MyAppSettings.Default.TODKey;
                            scanRequest.scans = events;

                            res2 = Global.webService.XcpScan(scanRequest);
                        }
                        catch (Exception e)
                        {
                            errMsg = "Exception! " + e.Message;
                        }

                        if (res2 != null)
                        {
                            error = !res2.success;
                            if (res2.success)
                                break;

                            errMsg = "Error! " + res2.msgName;
                            break;
                        }
                    }

                    // As in the other stages, no response after all retries sets connError, while
                    // a rejection only ends this stage.
                    if (res2 == null)
                    {
                        error = true;
                        connError = true;
                        break;
                    }

                    if (!error)
                    {
                        DeletePkgs("epkgs", list2);
                    }
                    else
                    {
                        break;
                    }
                }
                else
                {
                    done = true;
                }
            }

            sql.Close();

            return (!error);

        }

        /// <summary>
        /// Sends rpkgs rows through WhseOutScan in plain batches of up to MAX_BATCH, oldest first,
        /// and logs them as release scans. It follows the same send, delete and query-again cycle
        /// and the same failure handling as SendInbPkgs.
        /// </summary>
        private bool SendWhsOutPkgs(ref string errMsg)
        {
            bool error = false;
            bool done = false;

            SqlStmt sql = new SqlStmt();

            ArrayList list = new ArrayList();
            ArrayList list2 = new ArrayList();

            int counter = 0;
            int batch = 1;

            while (!done)
            {
                list.Clear();
                list2.Clear();

                sql.Execute("SELECT * FROM rpkgs ORDER BY eventtime, id");

                while (sql.Read())
                {
                    // The batch ends only on size, so rows from different sort types or dates can
                    // share one request.
                    if (list.Count == Global.Const.MAX_BATCH)
                    {
                        break;
                    }

                    ScanLink.WebReference.XmlScanEvent scan = new ScanLink.WebReference.XmlScanEvent();
                    scan.item = sql.fetch("tracknum");
                    scan.statusCode = sql.fetchFull("statuscode");
                    scan.sortType = sql.fetch("sorttype");

                    DateTime date = sql.fetchDateTime("sortdate");
                    scan.sortDate = new ScanLink.WebReference.XmlDate();
                    scan.sortDate.year = date.Year;
                    scan.sortDate.month = date.Month;
                    scan.sortDate.day = date.Day;

                    date = sql.fetchDateTime("eventtime");
                    scan.time = new ScanLink.WebReference.XmlDateTime();
                    scan.time.year = date.Year;
                    scan.time.month = date.Month;
                    scan.time.day = date.Day;
                    scan.time.hour = date.Hour;
                    scan.time.minute = date.Minute;
                    scan.time.second = date.Second;

                    list.Add(scan);
                    list2.Add(sql.fetchInt("id"));
                }

                if (list.Count > 0)
                {
                    UpdateInfo("... Release scans - batch " + batch.ToString());

                    batch++;

                    counter = 0;
                    ScanLink.WebReference.XmlScanEvent[] events = new ScanLink.WebReference.XmlScanEvent[list.Count];

                    foreach (ScanLink.WebReference.XmlScanEvent scan in list)
                    {
                        events[counter] = scan;
                        counter++;
                    }

                    ScanLink.WebReference.WhseOutScanResponse res2 = null;
                    ScanLink.WebReference.WhseOutScanRequest scanRequest = new ScanLink.WebReference.WhseOutScanRequest();

                    for (int i = 0; i < Global.Const.MAX_RETRIES; i++)
                    {
                        errMsg = "";

                        try
                        {
                            scanRequest.appVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                            scanRequest.deviceName = Global.GetRegDeviceID();
                            scanRequest.location = MyAppSettings.Default.Location;
                            scanRequest.userName = MyAppSettings.Default.UserName;
                            scanRequest.key = MyAppSettings.Default.TODKey;
                            scanRequest.scans = events;

                            res2 = Global.webService.WhseOutScan(scanRequest);
                        }
                        catch (Exception e)
                        {
                            errMsg = "Exception! " + e.Message;
                        }

                        if (res2 != null)
                        {
                            error = !res2.success;
                            if (res2.success)
                                break;

                            errMsg = "Error! " + res2.msgName;
                            break;
                        }
                    }

                    if (res2 == null)
                    {
                        error = true;
                        connError = true;
                        break;
                    }

                    if (!error)
                    {
                        // The accepted ids are deleted from rpkgs, so the next pass's query starts
                        // at the first unsent row.
                        DeletePkgs("rpkgs", list2);
                    }
                    else
                    {
                        break;
                    }
                }
                else
                {
                    done = true;
                }
            }

            // The statement is closed whether the stage emptied the table or stopped at a failure.
            sql.Close();

            return (!error);

        }
    }
}
