/*
 * A form that records tracking numbers for a sort. Entries arrive from the barcode reader event,
 * from the Keypop callback or from typing, and each path ends in btnAdd_Click. That handler checks
 * the entry, saves a row to rpkgs unless one already exists for the same tracking number, sort
 * type and sort date, and lists the entry. Reading starts on Activated, stops on Deactivate and
 * shuts down on Closing.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Symbol.Barcode;

namespace ScanLink
{
	/// <summary>
	/// Summary description for frmWHSOut.
	/// </summary>
	public class frmWHSOut : System.Windows.Forms.Form
	{
	
		private System.ComponentModel.IContainer components;
        private System.Windows.Forms.MainMenu mainMenu1;
        private System.Windows.Forms.Label lblBatch;
        private Button btnAdd;
        private ListBox lstScans;
        private NorleRio.MyTextBox txtTrackNo;
        private Label lblRecent;
        private Label lblTrackNo;
        private Button btnExit;
        private Label lblTitle;
		private Keypop keybd;
		/// <summary>
		/// The field initializer creates the reader wrapper before the constructor runs, so
		/// InitReader can attach BarcodeRead right after InitializeComponent.
		/// </summary>
		private NorleRio.BarCode bc=new NorleRio.BarCode();

		public frmWHSOut()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			//Init keyboard
			keybd = new Keypop();
			keybd.Add(txtTrackNo, "Scan",false,false,new Keypop.CallbackDelegate(CallBack));
			bc.InitReader(new System.EventHandler(BarcodeRead));
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmWHSOut));
			this.mainMenu1 = new System.Windows.Forms.MainMenu();
			this.lblBatch = new System.Windows.Forms.Label();
			this.btnAdd = new System.Windows.Forms.Button();
			this.lstScans = new System.Windows.Forms.ListBox();
			this.txtTrackNo = new NorleRio.MyTextBox();
			this.lblRecent = new System.Windows.Forms.Label();
			this.lblTrackNo = new System.Windows.Forms.Label();
			this.btnExit = new System.Windows.Forms.Button();
			this.lblTitle = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// lblBatch
			// 
			resources.ApplyResources(this.lblBatch, "lblBatch");
			this.lblBatch.Name = "lblBatch";
			// 
			// btnAdd
			// 
			resources.ApplyResources(this.btnAdd, "btnAdd");
			this.btnAdd.Name = "btnAdd";
			this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
			// 
			// lstScans
			// 
			resources.ApplyResources(this.lstScans, "lstScans");
			this.lstScans.Name = "lstScans";
			// 
			// txtTrackNo
			// 
			resources.ApplyResources(this.txtTrackNo, "txtTrackNo");
			this.txtTrackNo.Name = "txtTrackNo";
			this.txtTrackNo.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txt_KeyPress);
			this.txtTrackNo.KeyUp += new System.Windows.Forms.KeyEventHandler(this.txt_KeyUp);
			// 
			// lblRecent
			// 
			resources.ApplyResources(this.lblRecent, "lblRecent");
			this.lblRecent.Name = "lblRecent";
			// 
			// lblTrackNo
			// 
			resources.ApplyResources(this.lblTrackNo, "lblTrackNo");
			this.lblTrackNo.Name = "lblTrackNo";
			// 
			// btnExit
			// 
			this.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.btnExit, "btnExit");
			this.btnExit.Name = "btnExit";
			// 
			// lblTitle
			// 
			resources.ApplyResources(this.lblTitle, "lblTitle");
			this.lblTitle.Name = "lblTitle";
			// 
			// frmWHSOut
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			resources.ApplyResources(this, "$this");
			this.ControlBox = false;
			this.Controls.Add(this.lblBatch);
			this.Controls.Add(this.btnAdd);
			this.Controls.Add(this.lstScans);
			this.Controls.Add(this.txtTrackNo);
			this.Controls.Add(this.lblRecent);
			this.Controls.Add(this.lblTrackNo);
			this.Controls.Add(this.btnExit);
			this.Controls.Add(this.lblTitle);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmWHSOut";
			this.Deactivate += new System.EventHandler(this.frmWHSOut_Deactivate);
			this.Load += new System.EventHandler(this.frmWHSOut_Load);
			this.Activated += new System.EventHandler(this.frmWHSOut_Activated);
			this.Closing += new System.ComponentModel.CancelEventHandler(this.frmWHSOut_Closing);
			this.ResumeLayout(false);
		}

		private void BarcodeRead(object sender, System.EventArgs evh)
		{
			ReaderData rd=bc.MyReader.GetNextReaderData();
			if (rd.Result==Symbol.Results.SUCCESS)
			{
				txtTrackNo.Text = rd.Text.ToUpper(); 
				// The reader is re-armed for the next scan before the current entry is validated
				// and saved.
				bc.StartRead(new System.EventHandler(BarcodeRead));
				// The sender and event args are passed as null because btnAdd_Click reads neither
				// of them.
				btnAdd_Click(null,null);
			}
		}

		//Call from Keypop usercontrol.  Text passed back as string.
		public void CallBack(string text)
		{
			txtTrackNo.Text = text;
			btnAdd_Click(null,null);
		}

		private void frmWHSOut_Activated(object sender, System.EventArgs e)
		{
			bc.StartRead(new System.EventHandler(this.BarcodeRead));
		}

		private void frmWHSOut_Deactivate(object sender, System.EventArgs e)
		{
			bc.StopRead();
		}

		private void frmWHSOut_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			bc.ShutDown();
		
		}

		private void frmWHSOut_Load(object sender, System.EventArgs e)
		{
			// Set full screen 			
			this.WindowState = FormWindowState.Maximized;
			txtTrackNo.Focus();
		}

		private void txt_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			Global.AlphaNumOnly(e);
		}

		private void txt_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			Global.TextBoxToUpper((TextBox)sender);
		}
		
		private void btnAdd_Click(System.Object sender, System.EventArgs e)
		{
			//Sanity check
			txtTrackNo.Text = txtTrackNo.Text.ToUpper();
			// Entry is accepted only if the checksum passes and the text is 18 characters or
			// fewer. An empty entry falls to the error branch only if DALSALORCheckSum rejects it.
			if((Global.DALSALORCheckSum(txtTrackNo.Text))  && txtTrackNo.Text.Length <= 18)	
			{
                Global.PlayAlarm(Global.SoundTypes.SUCCESS);

				//Save
                btnAdd.Enabled = false;
				txtTrackNo.Enabled = false;
				SavePkg(txtTrackNo.Text);    
				Global.PendingPkgs = true;

				//Update list
                lstScans.Items.Insert(0, txtTrackNo.Text);
				// The list is newest first and holds at most five entries. With five items,
				// inserting a sixth at index 0 makes the count six, and RemoveAt(5) drops the
				// oldest.
				if(lstScans.Items.Count > 5)
					lstScans.Items.RemoveAt(5);
				
				//Reset controls
                btnAdd.Enabled = true;
				txtTrackNo.Enabled = true;
				txtTrackNo.Text = "";
			}
			else
			{
				Global.PlayAlarm(Global.SoundTypes.ERROR);
                MessageBox.Show(
					ScanLink.Properties.Resources.msgInvalidFormat,
					ScanLink.Properties.Resources.msgInvalidEntry	);
			}

			// Focus returns to the entry box on both the accepted and rejected branches, ready for
			// the next entry.
			this.txtTrackNo.Focus();  
		}

		private static string SqlQuote(string value)
		{
			// Single quotes are doubled so the value stays inside its SQL string literal, for
			// example O'NEIL becomes O''NEIL. A null value becomes an empty string.
			return value == null ? "" : value.Replace("'", "''");
		}

		private bool SavePkg(string trackNo)
		{
			bool res = false;

			//Attempt to read from rpkg
			SqlStmt rpkg = new SqlStmt();
			NorleRio.SqlHelper Insert = new NorleRio.SqlHelper();  
 
			// The {d 'yyyy-MM-dd'} form is the ODBC date escape. Formatting SortDate with a fixed
			// pattern keeps the literal independent of culture.
			rpkg.Execute("SELECT * FROM rpkgs WHERE tracknum='" + SqlQuote(trackNo) + "'"+
				" AND sorttype='" + SqlQuote(Global.SortKey.SortType) + "'"+
				" AND sortdate={d '" + Global.SortKey.SortDate.ToString("yyyy-MM-dd") + "'}");
			// If a matching row already exists, nothing is inserted and SavePkg returns false.
			if (rpkg.Read())
			{
				//Record already exists
				res = false;
			}
			else
			{
				Insert.Add("tracknum",trackNo);
				// New rows start with a status code of three spaces.
				Insert.Add("statuscode","   ");
				Insert.Add("sorttype",Global.SortKey.SortType);
				Insert.Add("sortdate",Global.SortKey.SortDate);
				DateTime now = System.DateTime.Now;
				// The timestamp is rebuilt without its milliseconds, so 14:03:07.815 is stored as
				// 14:03:07.
				DateTime et = new DateTime(now.Year, now.Month, now.Day,now.Hour, now.Minute, now.Second);
				Insert.Add("eventtime",et);
				rpkg.ExecuteNonQuery(Insert.BuildInsert("INSERT INTO rpkgs"));
				res = true;
			}
			rpkg.Close();
			return res;
		}

	}
}
