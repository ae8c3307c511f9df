/*
 * Collects a load name, a seal code and a container code, typed or scanned, and checks them in
 * Validate. btnDone_Click then looks up the matching movement in the local mvmt table for the
 * current sort key. If a load has several movements, the user picks one in frmMovements, and the
 * chosen row fills curULD and loadSum. In batch mode the container is saved through
 * Global.SaveUld; otherwise an OpenUld request goes to the web service, with retries. On success
 * the form opens frmScanULD for the container, and the scanner is only read while this form is
 * active.
 */
using System;
using System.Windows.Forms;

namespace ScanLink
{
    public partial class frmULDInfo : Form
    {

#region "Variables"
    /// <summary>
    /// Movement details from the chosen mvmt row; its loadChartId, mvmtNum and mvmtType go into the
    /// OpenUld request.
    /// </summary>
    public ScanLink.WebReference.XmlLoadPlan loadSum;
    /// <summary>
    /// Container being opened. frmULDInfo_Load sets its sort fields and empty strings, and
    /// btnDone_Click adds load, movement, container and seal before passing it to frmScanULD.
    /// </summary>
    public ScanLink.WebReference.XmlUld curULD;
    private NorleRio.BarCode _bc = new NorleRio.BarCode();
    private Keypop _keybd;
    /// <summary>
    /// True when the container box was last filled by the scanner; BarcodeRead sets it and typing
    /// in txtULD_KeyPress clears it. Validate tests a check digit, and keeps long UPST, UPSP and
    /// FSTZ codes whole, only when it is true.
    /// </summary>
    private bool _scanned;

#endregion

        public frmULDInfo()
        {
            InitializeComponent();
            _keybd = new Keypop();
            _keybd.Add(_txtULD,"Equip");
            _keybd.Add(_txtSeal,"Seal");
            _keybd.Add(_txtLoad,"Load");

            _bc.InitReader(new EventHandler(BarcodeRead));

            _lblBatch.Visible = Global.BatchMode;

            _scanned = false;
        }

        /// <summary>
        /// A successful read is upper-cased into the focused box. A container scan submits the form
        /// at once, and a load scan moves focus to the seal box. A seal starting with 'B' is also
        /// copied into the container box, while other seals move focus there. The read is then
        /// restarted so the next scan is caught.
        /// </summary>
        private void BarcodeRead(object sender, EventArgs e)
        {
            Symbol.Barcode.ReaderData rdr = _bc.MyReader.GetNextReaderData();
            if (rdr.Result == Symbol.Results.SUCCESS)
            {
                Global.PlayAlarm(Global.SoundTypes.SUCCESS);
                if (_txtULD.Focused)
                {
                    _txtULD.Text = rdr.Text.ToUpper();
                    _scanned = true;
                    btnDone_Click(null, null);
                }
                else if (_txtSeal.Focused)
                {
                    _txtSeal.Text = rdr.Text.ToUpper();
                    if (_txtSeal.Text[0] == 'B')
                    {
                        _txtULD.Text = _txtSeal.Text;
                    }
                    else
                    {
                        _txtULD.Focus();                         
                    }
                }
                else if (_txtLoad.Focused)
                {
                    _txtLoad.Text = rdr.Text.ToUpper();
                    _txtSeal.Focus();
                }
               _bc.StartRead(new EventHandler(BarcodeRead));
            }
        }

        /// <summary>
        /// Reading runs only while the form is active: it starts here, stops on Deactivate, and the
        /// reader is shut down when the form closes.
        /// </summary>
        private void frmULDInfo_Activated(object sender, EventArgs e)
        {
            _bc.StartRead(new EventHandler(BarcodeRead));
        }

        private void frmULDInfo_Deactivate(object sender, EventArgs e)
        {
            _bc.StopRead();
        }

        private void frmULDInfo_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            _bc.ShutDown();
        }

        /// <summary>
        /// The empty strings give mvmtNum a value for the Length test in btnDone_Click even when no
        /// movement was chosen.
        /// </summary>
        private void frmULDInfo_Load(object sender, EventArgs e)
        {
            this.WindowState = FormWindowState.Maximized;
            this.loadSum = new ScanLink.WebReference.XmlLoadPlan();
            this.curULD = new ScanLink.WebReference.XmlUld();
            this.curULD.uldNumber = "";
            this.curULD.sealNumber = "";
            this.curULD.loadChartId = "";
            this.curULD.mvmtNum = "";
            curULD.sortType = Global.SortKey.SortType;
            curULD.sortDate = new ScanLink.WebReference.XmlDate();
            curULD.sortDate.year = Global.SortKey.SortDate.Year;
            curULD.sortDate.month = Global.SortKey.SortDate.Month;
            curULD.sortDate.day = Global.SortKey.SortDate.Day;
        }

        private void txt_KeyPress(object sender, KeyPressEventArgs e)
        {
            Global.AlphaNumOnly(e);
        }

        private void txt_KeyUp(object sender, KeyEventArgs e)
        {
            Global.TextBoxToUpper((TextBox)sender);
        }

        /// <summary>
        /// A seal starting with 'B' in either case also serves as the container code, so the
        /// container box is cleared and disabled. Any other first character enables it again, and
        /// an empty seal leaves both boxes as they are.
        /// </summary>
        private void txtSeal_TextChanged(object sender, EventArgs e)
        {
            if (_txtSeal.Text.Length > 0)
            {
                if (_txtSeal.Text[0] == 'B' || _txtSeal.Text[0] == 'b')
                {
                    this._lblULD.Enabled = false;
                    this._txtULD.Text = "";
                    this._txtULD.Enabled = false;
                }
                else
                {
                    this._lblULD.Enabled = true;
                    this._txtULD.Enabled = true;
                }
            }
        }

        /// <summary>
        /// Doubles single quotes so the value fits inside a quoted SQL literal; for example O'HARE
        /// becomes O''HARE, and null stays null.
        /// </summary>
        private static string SqlEscape(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        private void btnDone_Click(object sender, EventArgs e)
        {
            if (!Validate())
                return;

            bool err = false;
            int num;

            this.curULD.loadChartId = this._txtLoad.Text;

            // Three-letter English weekday of the sort date in lower case, such as mon. The
            // queries use it as a column that must equal 1 for the movement to run that day.
            string sortDay = Global.SortKey.SortDate.ToString("ddd", System.Globalization.CultureInfo.CreateSpecificCulture("en-US")).ToLower();

         
            //get MVMT# for ULD
            SqlStmt sql = new SqlStmt();
            sql.Execute("SELECT mvmtnum FROM mvmt WHERE location = '" + SqlEscape(MyAppSettings.Default.Location) + "' AND sorttype = '" + SqlEscape(Global.SortKey.SortType) + "' AND " + "loadname = '" + SqlEscape(curULD.loadChartId) + "' " + "AND ({d '" + Global.SortKey.SortDate.ToString("yyyy-MM-dd") + "'} BETWEEN mvmtstartdate AND mvmtenddate) AND " + sortDay + "=1 ORDER BY mvmtnum");
            string lastMvmt = "";
            num = 0;
            // Rows come ordered by mvmtnum, so counting changes of value counts distinct
            // movements: 101, 101, 205 gives num 2.
            while (sql.Read())
            {
                if (lastMvmt != sql.fetch("mvmtnum"))
                {
                    num++;
                    lastMvmt = sql.fetch("mvmtnum");
                }
            }
            // No movement for this load on the sort date is an input error. Several movements need
            // a choice from the user, and cancelling that choice also stops the submit.
            if (num <= 0)
            {
                Global.PlayAlarm(Global.SoundTypes.ERROR);
                MessageBox.Show(ScanLink.Properties.Resources.msgLoadError,ScanLink.Properties.Resources.msgInvalidEntry);
                this.curULD.loadChartId = "";
                err = true;
                this._txtLoad.Focus();
            }
            else if (num > 1)   
            {
                frmMovements frm = new frmMovements();
                frm.load = this.curULD.loadChartId;
                DialogResult dr = frm.ShowDialog();
                if (dr == DialogResult.OK)
                {
                    this.curULD.mvmtNum = frm.mvmt;
                }
                else
                {
                    err = true;
                }
                frm.Dispose();
                frm = null;
                Global.FormBringToFront(this);
            }
            
            if (err)
            {
                sql.Close();
                return;
            }

            // When a movement was chosen, its row is fetched by number. Otherwise exactly one
            // movement exists, the unfiltered query returns its rows, and the first row is used.
            if (num > 1 && curULD.mvmtNum.Length > 0)
            {
                sql.Execute("SELECT * FROM mvmt WHERE location = '" + SqlEscape(MyAppSettings.Default.Location) + "' AND sorttype = '" + SqlEscape(Global.SortKey.SortType) + "' AND mvmtnum = '" + SqlEscape(curULD.mvmtNum) + "' AND " + "loadname = '" + SqlEscape(curULD.loadChartId) + "' " + "AND ({d '" + Global.SortKey.SortDate.ToString("yyyy-MM-dd") + "'} BETWEEN mvmtstartdate AND mvmtenddate) AND " + sortDay + "=1");
            }
            else
            {
                sql.Execute("SELECT * FROM mvmt WHERE location = '" + SqlEscape(MyAppSettings.Default.Location) + "' AND sorttype = '" + SqlEscape(Global.SortKey.SortType) + "' AND " + "loadname = '" + SqlEscape(curULD.loadChartId) + "' " + "AND ({d '" + Global.SortKey.SortDate.ToString("yyyy-MM-dd") + "'} BETWEEN mvmtstartdate AND mvmtenddate) AND " + sortDay + "=1");
            }

            // If no row comes back, curULD and loadSum keep their earlier values.
            if (sql.Read())
            {
                curULD.mvmtNum = sql.fetch("mvmtnum");
                loadSum.loadChartId = sql.fetch("loadname");
                loadSum.mvmtNum = sql.fetch("mvmtnum");
                loadSum.mvmtType = sql.fetch("mvmttype");
                loadSum.dataCaptReq = sql.fetchBool("datacapt");
            }
            sql.Close();

            
            //save to curULD now so that it is available for the rest of the batch
            curULD.uldNumber = this._txtULD.Text;
            curULD.sealNumber = this._txtSeal.Text;

            //save in batch mode
            if (Global.BatchMode)
            {
                // SaveUld returns an empty string on success and an error message otherwise.
                string strSave = Global.SaveUld(curULD);
                if (strSave == "")
                {
                    // open ULD
                    base.DialogResult = DialogResult.OK;
                }
                else
                {
                    Global.PlayAlarm(Global.SoundTypes.ERROR);
                    MessageBox.Show(strSave, "Error");
                }
            
            }
            else
            {
 
                Cursor.Current = Cursors.WaitCursor;

                ScanLink.WebReference.OpenUldResponse res = null;

                // Makes up to MAX_RETRIES attempts. An exception is swallowed and the next attempt
                // made, and the loop ends at the first non-null response. The request is rebuilt
                // on each pass, so eventTime is the time of that attempt.
                for (int i = 0; i < Global.Const.MAX_RETRIES; i++)
                {
                    try
                    {
                        ScanLink.WebReference.OpenUldRequest openuld = new ScanLink.WebReference.OpenUldRequest();
                        openuld.appVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
                        openuld.deviceName = Global.GetRegDeviceID();
                        openuld.location = MyAppSettings.Default.Location;
                        openuld.userName = MyAppSettings.Default.UserName;
                        openuld.key = MyAppSettings.Default.TODKey;
                        openuld.sealNumber = _txtSeal.Text;
                        openuld.uldNumber = _txtULD.Text;
                        openuld.loadChartId = loadSum.loadChartId;
                        openuld.mvmtNum = loadSum.mvmtNum;
                        openuld.mvmtType = loadSum.mvmtType;

                        openuld.sortType = Global.SortKey.SortType;
                        openuld.sortDate = new ScanLink.WebReference.XmlDate();
                        openuld.sortDate.year = Global.SortKey.SortDate.Year;
                        openuld.sortDate.month = Global.SortKey.SortDate.Month;
                        openuld.sortDate.day = Global.SortKey.SortDate.Day;
 
                        DateTime now = DateTime.Now;
                        openuld.eventTime = new ScanLink.WebReference.XmlDateTime();
                        openuld.eventTime.year = now.Year;
                        openuld.eventTime.month = now.Month;
                        openuld.eventTime.day = now.Day;
                        openuld.eventTime.hour = now.Hour;
                        openuld.eventTime.minute = now.Minute;
                        openuld.eventTime.second = now.Second;

                        res = Global.webService.OpenUld(openuld);
                    }
                    catch
                    {
                    }
                    if (res != null)
                    {
                        break;
                    }
                }


                Cursor.Current = Cursors.Default;

                // A null response means every attempt threw or returned nothing. A response with
                // success false is reported with its msgName.
                if (res == null)
                {
                    Global.PlayAlarm(Global.SoundTypes.FAIL);
                    MessageBox.Show(ScanLink.Properties.Resources.msgFailedWebServiceCall,ScanLink.Properties.Resources.msgConnectionFailure);
                }
                else if (res.success)
                {
                    base.DialogResult = DialogResult.OK;
                }
                else
                {
                    Global.PlayAlarm(Global.SoundTypes.ERROR);
                    MessageBox.Show(ScanLink.Properties.Resources.msgErrorReply + res.msgName);
                }
            }


            // Fall through continue (UPDATE - continue scanning)
            if (base.DialogResult == DialogResult.OK)
            {
                // Reached only after a save or open that set DialogResult to OK. The scanning form
                // then works on the same curULD, which already holds the container and seal.
                frmScanULD f = new frmScanULD();
                f.uld = curULD;
                f.ShowDialog();
                f.Dispose();
                f = null;
                Global.FormBringToFront(this);
            }
        }

        /// <summary>
        /// Trims and upper-cases all three boxes, then returns true when the input may be
        /// submitted; err is true for valid input. On a failure it shows a message and focuses the
        /// faulty box. Unless a scanned code starts with UPST, UPSP or FSTZ, a container code over
        /// 11 characters is cut to 11: typed ABCDE1234567 becomes ABCDE123456.
        /// </summary>
        private bool Validate()
        {
            bool err = true;

            #region Black Ribbon Checking

            this._txtULD.Text = this._txtULD.Text.Trim().ToUpper();
            this._txtSeal.Text = this._txtSeal.Text.Trim().ToUpper();
            this._txtLoad.Text = this._txtLoad.Text.Trim().ToUpper();

            //Truncate to 11 characters unless it is a scanned UPST, UPSP or FSTZ code
            // Padded to 4 characters, so that a scanned code shorter than that, or a box that a 'B'
            // seal cleared, matches no prefix below. Scanned UPST/UPSP/FSTZ codes keep their full
            // length here because their trailing check digit is verified and dropped below.
            string tmpULD = this._txtULD.Text.Trim().ToUpper().PadRight(4);
            if (!(_scanned && (((tmpULD.Substring(0, 4) == "UPST") || (tmpULD.Substring(0, 4) == "UPSP")) || (tmpULD.Substring(0, 4) == "FSTZ"))))
            {
                if (this._txtULD.Text.Length > 11)
                {
                    if (!(this._txtULD.Text.Length == 12 && this._txtULD.Text.Substring(0, 2) == "SC")) //codes of length 12 starting with SC are kept whole
                        this._txtULD.Text = this._txtULD.Text.Substring(0, 11);
                }
            }

            if (this._txtLoad.Text.Length == 0)
            {
                Global.PlayAlarm(Global.SoundTypes.ERROR);
                MessageBox.Show(ScanLink.Properties.Resources.msgLoadError, ScanLink.Properties.Resources.msgInvalidEntry);
                this._txtLoad.Focus();
                err = false;
            }
            else if ((this._txtSeal.Text.Length != 11 || this._txtSeal.Text[0] != 'B') && (this._txtSeal.Text.Length != 12 || this._txtSeal.Text.Substring(0, 2) != "SC") || !Global.DALSALORCheckSum(this._txtSeal.Text, false))
            {
                // The seal must be an 11-character code starting with B or a 12-character code
                // starting with SC, and it must pass DALSALORCheckSum. Because && binds before ||,
                // a failed checksum rejects either form. An empty seal fails on length before its
                // first character is read.
                Global.PlayAlarm(Global.SoundTypes.ERROR);
                MessageBox.Show(ScanLink.Properties.Resources.msgSealError, ScanLink.Properties.Resources.msgInvalidEntry);
                this._txtSeal.Focus();
                err = false;
            }
            else if (this._txtSeal.Text[0] == 'B')
            {
                // A B seal doubles as the container code, so the container box takes the seal's
                // value.
                this._txtULD.Text = this._txtSeal.Text;
            }
            else
            {
                // check the format of scanned container codes
                if (_scanned)
                {
                    // tmpULD was taken before any truncation, so the check digit is tested on the
                    // full scanned code. NONZ codes are checked here too, though they were not
                    // kept whole above.
                    if (((tmpULD.Substring(0, 4) == "UPST") || (tmpULD.Substring(0, 4) == "UPSP") || (tmpULD.Substring(0, 4) == "NONZ") || (tmpULD.Substring(0, 4) == "FSTZ")))
                    {
                        if (ValidateULD(tmpULD))
                        {	// valid check digit: drop it from the code
                            this._txtULD.Text = tmpULD.Substring(0, tmpULD.Length - 1);
                        }
                        else
                        {
                            MessageBox.Show(ScanLink.Properties.Resources.msgInvalidFormat, ScanLink.Properties.Resources.msgInvalidEntry, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1);
                            this._txtULD.Focus();
                            err = false;
                        }
                    }
                }
                
                // reject short codes and codes that look like seals
                if (this._txtULD.Text.Length < 5 || ((this._txtULD.Text.Length == 11 && this._txtULD.Text[0] == 'B') || (this._txtULD.Text.Length == 12 && this._txtULD.Text.Substring(0, 2) == "SC")) && Global.DALSALORCheckSum(this._txtULD.Text, false))
                {
                    // Rejects a code shorter than 5 characters, or one shaped like a B or SC seal
                    // that also passes DALSALORCheckSum. Because && binds first, the checksum only
                    // applies to the seal-shaped case.
                    Global.PlayAlarm(Global.SoundTypes.ERROR);
                    MessageBox.Show(ScanLink.Properties.Resources.msgInvalidFormat, ScanLink.Properties.Resources.msgInvalidEntry);
                    this._txtULD.Focus();
                    err = false;
                }
            }

            #endregion

            //validate in batch mode
            if (err && Global.BatchMode)
            {
                // CheckUld returns an empty string when the container and seal are acceptable for
                // the batch, and otherwise a message to show.
                string strULDChk = Global.CheckUld(this._txtULD.Text, this._txtSeal.Text);
                if (strULDChk != "")
                {
                    Global.PlayAlarm(Global.SoundTypes.ERROR);
                    MessageBox.Show(strULDChk, "Error");
                    this._txtULD.Focus();
                    err = false;
                }
            }

            return err;
        }

        /// <summary>
        /// Checks the last character of a container code as a check digit over the preceding characters,
        /// where characters at odd positions count double.
        /// </summary>
        /// <param name="s"></param>
        /// <returns></returns>
        private bool ValidateULD(string s)
        {
            int checkDigit = s[s.Length - 1] & 0xf;  // check digit is the last character  (& 15)
            // Upper-casing comes after the check digit is read; for '0' to '9' the masked value is
            // the digit itself.
            s = s.ToUpper();
            s = s.Substring(0, s.Length - 1);  // all but the check digit
            char[] charArray = s.ToCharArray();
            int sum = 0;

            for (int i = 0; i < charArray.Length; i++)
            {
                int value = this.convert(charArray[i]);
				
				if (i%2==0) {
					sum += value;
				} 
				else {                   
					sum += (2 * value);
				}                
                
            }
			//this is the checksum value 
			int checkSumValue = (10 - (sum % 10));
			// A sum ending in 0 gives 10, which becomes 0 so it can match a single digit. For
			// UPST11 the sum is U 2, P 7 doubled to 14, S 0, T 1 doubled to 2, and '1' 1, giving
			// 19. The check value is then 10 - 9 = 1, which matches the final '1', and Validate
			// keeps UPST1.
			if (checkSumValue == 10) { checkSumValue = 0;}
			return (checkSumValue == checkDigit);
            
        }

        private int convert(char c)
        {
            switch (c)
            {
                case '0':
                    return 0;
                case '1':
                    return 1;
                case '2':
                    return 2;
                case '3':
                    return 3;
                case '4':
                    return 4;
                case '5':
                    return 5;
                case '6':
                    return 6;
                case '7':
                    return 7;
                case '8':
                    return 8;
                case '9':
                    return 9;
                case 'A':
                    return 2;
                case 'B':
                    return 3;
                case 'C':
                    return 4;
                case 'D':
                    return 5;
                case 'E':
                    return 6;
                case 'F':
                    return 7;
                case 'G':
                    return 8;
                case 'H':
                    return 9;
                case 'I':
                    return 0;
                case 'J':
                    return 1;
                case 'K':
                    return 2;
                case 'L':
                    return 3;
                case 'M':
                    return 4;
                case 'N':
                    return 5;
                case 'O':
                    return 6;
                case 'P':
                    return 7;
                case 'Q':
                    return 8;
                case 'R':
                    return 9;
                case 'S':
                    return 0;
                case 'T':
                    return 1;
                case 'U':
                    return 2;
                case 'V':
                    return 3;
                case 'W':
                    return 4;
                case 'X':
                    return 5;
                case 'Y':
                    return 6;
                case 'Z':
                    return 7;
                default:
                    // Closest match...
                    return (c & 0xf);
            }
        }

        /// <summary>
        /// Any typed key marks the container code as entered by hand, so Validate truncates it and
        /// skips the check-digit test.
        /// </summary>
        private void txtULD_KeyPress(object sender, KeyPressEventArgs e)
        {
            Global.AlphaNumOnly(e);
            _scanned = false;
        }
    }
}
