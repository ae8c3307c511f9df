using System;
using System.Drawing;
using System.Windows.Forms;

using Symbol.Barcode;

namespace ScanLink
{
	/// <summary>
	/// Scans parcels into the container in uld. Online a parcel becomes a data.txt record
	/// (item, seal, time) that the background sender or Sync delivers; in batch mode it is a pkgs
	/// row of the container, and the container can be closed here with how full it is, or deleted
	/// where the DeleteULD setting allows; the next Sync sends them.
	/// </summary>
	public class frmScanULD : System.Windows.Forms.Form
	{
		public ScanLink.WebReference.XmlUld uld;

		private Label lblTitle;
		private Label lblTrackNo;
		private NorleRio.MyTextBox txtTrackNo;
		private Button btnAdd;
		private Label lblRecent;
		private ListBox lstScans;
		private Label lblCount;
		private Label lblPctFull;
		private NumericUpDown nudPctFull;
		private Button btnClose;
		private Button btnDelete;
		private Button btnExit;
		private Keypop keybd;
		private NorleRio.BarCode bc = new NorleRio.BarCode();

		public frmScanULD()
		{
			InitializeComponent();

			keybd = new Keypop();
			// A keypad entry is submitted as a scan, as on the warehouse out screen.
			keybd.Add(txtTrackNo, "Scan", false, false, new Keypop.CallbackDelegate(CallBack));
			bc.InitReader(new EventHandler(BarcodeRead));
		}

		private void InitializeComponent()
		{
			this.lblTitle = new Label();
			this.lblTrackNo = new Label();
			this.txtTrackNo = new NorleRio.MyTextBox();
			this.btnAdd = new Button();
			this.lblRecent = new Label();
			this.lstScans = new ListBox();
			this.lblCount = new Label();
			this.lblPctFull = new Label();
			this.nudPctFull = new NumericUpDown();
			this.btnClose = new Button();
			this.btnDelete = new Button();
			this.btnExit = new Button();
			this.SuspendLayout();
			this.lblTitle.Bounds = new Rectangle(5, 5, 230, 20);
			this.lblTrackNo.Bounds = new Rectangle(5, 30, 230, 18);
			this.lblTrackNo.Text = "Track No";
			this.txtTrackNo.Bounds = new Rectangle(5, 50, 230, 23);
			this.txtTrackNo.KeyPress += new KeyPressEventHandler(this.txt_KeyPress);
			this.txtTrackNo.KeyUp += new KeyEventHandler(this.txt_KeyUp);
			this.btnAdd.Bounds = new Rectangle(5, 78, 70, 28);
			this.btnAdd.Text = "Add";
			this.btnAdd.Click += new EventHandler(this.btnAdd_Click);
			this.lblCount.Bounds = new Rectangle(85, 82, 150, 20);
			this.lblRecent.Bounds = new Rectangle(5, 110, 230, 18);
			this.lblRecent.Text = "Recent";
			this.lstScans.Bounds = new Rectangle(5, 130, 230, 90);
			this.lblPctFull.Bounds = new Rectangle(5, 228, 70, 20);
			this.lblPctFull.Text = "% Full";
			this.nudPctFull.Bounds = new Rectangle(80, 226, 60, 23);
			this.btnClose.Bounds = new Rectangle(5, 270, 70, 30);
			this.btnClose.Text = "Close";
			this.btnClose.Click += new EventHandler(this.btnClose_Click);
			this.btnDelete.Bounds = new Rectangle(85, 270, 70, 30);
			this.btnDelete.Text = "Delete";
			this.btnDelete.Click += new EventHandler(this.btnDelete_Click);
			this.btnExit.Bounds = new Rectangle(165, 270, 70, 30);
			this.btnExit.DialogResult = DialogResult.Cancel;
			this.btnExit.Text = "Exit";
			this.ClientSize = new Size(240, 320);
			this.ControlBox = false;
			this.Controls.AddRange(new Control[] { this.lblTitle, this.lblTrackNo, this.txtTrackNo, this.btnAdd, this.lblCount,
				this.lblRecent, this.lstScans, this.lblPctFull, this.nudPctFull, this.btnClose, this.btnDelete, this.btnExit });
			this.Text = "Scan ULD";
			this.Load += new EventHandler(this.frmScanULD_Load);
			this.Activated += new EventHandler(this.frmScanULD_Activated);
			this.Deactivate += new EventHandler(this.frmScanULD_Deactivate);
			this.Closing += new System.ComponentModel.CancelEventHandler(this.frmScanULD_Closing);
			this.ResumeLayout(false);
		}

		private void frmScanULD_Load(object sender, EventArgs e)
		{
			this.WindowState = FormWindowState.Maximized;
			lblTitle.Text = uld.uldNumber + " / " + uld.sealNumber;
			lblCount.Visible = Global.BatchMode;
			lblPctFull.Visible = Global.BatchMode;
			nudPctFull.Visible = Global.BatchMode;
			btnClose.Visible = Global.BatchMode;
			btnDelete.Visible = Global.BatchMode && MyAppSettings.Default.DeleteULD;
			UpdateCount();
			txtTrackNo.Focus();
		}

		private void BarcodeRead(object sender, EventArgs e)
		{
			ReaderData rd = bc.MyReader.GetNextReaderData();
			if (rd.Result == Symbol.Results.SUCCESS)
			{
				txtTrackNo.Text = rd.Text.ToUpper();
				bc.StartRead(new EventHandler(BarcodeRead));
				btnAdd_Click(null, null);
			}
		}

		//Call from Keypop usercontrol.  Text passed back as string.
		public void CallBack(string text)
		{
			txtTrackNo.Text = text;
			btnAdd_Click(null, null);
		}

		private void frmScanULD_Activated(object sender, EventArgs e)
		{
			bc.StartRead(new EventHandler(this.BarcodeRead));
		}

		private void frmScanULD_Deactivate(object sender, EventArgs e)
		{
			bc.StopRead();
		}

		private void frmScanULD_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			bc.ShutDown();
		}

		private void txt_KeyPress(object sender, KeyPressEventArgs e)
		{
			Global.AlphaNumOnly(e);
		}

		private void txt_KeyUp(object sender, KeyEventArgs e)
		{
			Global.TextBoxToUpper((TextBox)sender);
		}

		private void btnAdd_Click(object sender, EventArgs e)
		{
			txtTrackNo.Text = txtTrackNo.Text.ToUpper();
			if (Global.DALSALORCheckSum(txtTrackNo.Text) && txtTrackNo.Text.Length <= 18)
			{
				Global.PlayAlarm(Global.SoundTypes.SUCCESS);
				SavePkg(txtTrackNo.Text);

				lstScans.Items.Insert(0, txtTrackNo.Text);
				if (lstScans.Items.Count > 5)
					lstScans.Items.RemoveAt(5);
				UpdateCount();
				txtTrackNo.Text = "";
			}
			else
			{
				Global.PlayAlarm(Global.SoundTypes.ERROR);
				MessageBox.Show(
					ScanLink.Properties.Resources.msgInvalidFormat,
					ScanLink.Properties.Resources.msgInvalidEntry);
			}
			txtTrackNo.Focus();
		}

		private void SavePkg(string trackNo)
		{
			DateTime now = DateTime.Now;
			DateTime et = new DateTime(now.Year, now.Month, now.Day, now.Hour, now.Minute, now.Second);
			if (Global.BatchMode)
			{
				NorleRio.SqlHelper insert = new NorleRio.SqlHelper();
				insert.Add("tracknum", trackNo);
				insert.Add("uldnum", uld.uldNumber);
				insert.Add("sealnum", uld.sealNumber);
				insert.Add("addp", true);
				insert.Add("remp", false);
				insert.Add("eventtime", et);
				SqlStmt pkg = new SqlStmt();
				pkg.ExecuteNonQuery(insert.BuildInsert("INSERT INTO pkgs"));
				pkg.Close();
				Global.PendingPkgs = true;
			}
			else
			{
				NorleRio.FileUtil fu = NorleRio.FileUtil.NewFileUtil("data.txt");
				fu.Add(trackNo + "\t" + uld.sealNumber + "\t" + et.ToString("yyyyMMddHHmmss"));
				fu.Close();
			}
		}

		private void UpdateCount()
		{
			if (Global.BatchMode)
				lblCount.Text = Global.GetCount(uld.uldNumber, uld.sealNumber).ToString() + " pkgs";
		}

		private void btnClose_Click(object sender, EventArgs e)
		{
			string err = Global.SaveUld(uld, true, (int)nudPctFull.Value);
			if (err != "")
			{
				MessageBox.Show(err, "Error");
				return;
			}
			Global.PendingUlds = true;
			DialogResult = DialogResult.OK;
		}

		private void btnDelete_Click(object sender, EventArgs e)
		{
			if (!Global.DeleteUld(uld.sealNumber))
			{
				MessageBox.Show("Only a container opened on this device can be deleted.", "Error");
				return;
			}
			Global.PendingUlds = true;
			DialogResult = DialogResult.OK;
		}
	}
}
