using System;
using System.Drawing;
using System.Windows.Forms;

namespace ScanLink
{
	/// <summary>
	/// The main screen: picks the sort type and sort date that the scanning screens work under
	/// (Global.SortKey) and opens them. As the main screen it also opens Sync and About; in batch
	/// mode (Sync's Next) it is Sync's, and Exit goes back there. Its status bar shows the background
	/// sender's status.
	/// </summary>
	public class frmSort : System.Windows.Forms.Form
	{
		private Label lblTitle;
		private Label lblSortType;
		private ComboBox cbxSortType;
		private Label lblSortDate;
		private DateTimePicker dtpSortDate;
		private Button btnULD;
		private Button btnWHSOut;
		private Button btnSync;
		private Button btnAbout;
		private Button btnExit;
		private StatusBar statusBar;

		public frmSort()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.lblTitle = new Label();
			this.lblSortType = new Label();
			this.cbxSortType = new ComboBox();
			this.lblSortDate = new Label();
			this.dtpSortDate = new DateTimePicker();
			this.btnULD = new Button();
			this.btnWHSOut = new Button();
			this.btnSync = new Button();
			this.btnAbout = new Button();
			this.btnExit = new Button();
			this.statusBar = new StatusBar();
			this.SuspendLayout();
			this.lblTitle.Bounds = new Rectangle(5, 5, 230, 20);
			this.lblTitle.Text = "Sort";
			this.lblSortType.Bounds = new Rectangle(5, 35, 70, 20);
			this.lblSortType.Text = "Sort Type";
			this.cbxSortType.Bounds = new Rectangle(80, 35, 155, 23);
			this.cbxSortType.DropDownStyle = ComboBoxStyle.DropDownList;
			this.lblSortDate.Bounds = new Rectangle(5, 65, 70, 20);
			this.lblSortDate.Text = "Sort Date";
			this.dtpSortDate.Bounds = new Rectangle(80, 65, 155, 23);
			this.dtpSortDate.Format = DateTimePickerFormat.Short;
			this.btnULD.Bounds = new Rectangle(5, 100, 230, 30);
			this.btnULD.Text = "ULD";
			this.btnULD.Click += new EventHandler(this.btnULD_Click);
			this.btnWHSOut.Bounds = new Rectangle(5, 135, 230, 30);
			this.btnWHSOut.Text = "Warehouse Out";
			this.btnWHSOut.Click += new EventHandler(this.btnWHSOut_Click);
			this.btnSync.Bounds = new Rectangle(5, 170, 230, 30);
			this.btnSync.Text = "Sync";
			this.btnSync.Click += new EventHandler(this.btnSync_Click);
			this.btnAbout.Bounds = new Rectangle(5, 205, 230, 30);
			this.btnAbout.Text = "About";
			this.btnAbout.Click += new EventHandler(this.btnAbout_Click);
			this.btnExit.Bounds = new Rectangle(165, 265, 70, 30);
			this.btnExit.Text = "Exit";
			this.btnExit.Click += new EventHandler(this.btnExit_Click);
			this.ClientSize = new Size(240, 320);
			this.ControlBox = false;
			this.Controls.AddRange(new Control[] { this.lblTitle, this.lblSortType, this.cbxSortType, this.lblSortDate,
				this.dtpSortDate, this.btnULD, this.btnWHSOut, this.btnSync, this.btnAbout, this.btnExit, this.statusBar });
			this.Text = "DALSALOR CYNENIA";
			this.Load += new EventHandler(this.frmSort_Load);
			this.ResumeLayout(false);
		}

		private void frmSort_Load(object sender, EventArgs e)
		{
			this.WindowState = FormWindowState.Maximized;
			btnSync.Visible = !Global.BatchMode;
			btnAbout.Visible = !Global.BatchMode;
			dtpSortDate.Value = DateTime.Today;
			LoadSortTypes();
			Global.SendUld.SetStatus(this, statusBar);
		}

		private void LoadSortTypes()
		{
			cbxSortType.Items.Clear();
			foreach (string sortType in Global.GetSortTypes(dtpSortDate.Value))
				cbxSortType.Items.Add(sortType);
			if (cbxSortType.Items.Count > 0)
				cbxSortType.SelectedIndex = 0;
		}

		private bool SetSortKey()
		{
			if (cbxSortType.SelectedIndex < 0)
			{
				MessageBox.Show("Choose a sort type; Sync loads them.", ScanLink.Properties.Resources.msgInvalidEntry);
				return false;
			}
			Global.SortKey = new Global.sortKey();
			Global.SortKey.SortType = (string)cbxSortType.SelectedItem;
			Global.SortKey.SortDate = dtpSortDate.Value.Date;
			return true;
		}

		private void Open(Form frm)
		{
			frm.ShowDialog();
			frm.Dispose();
			// An update's Application.Exit closes this screen too, but under Mono only the dialog's
			// loop ends with it and the main loop waits on, so the program ends here.
			if (IsDisposed)
				Environment.Exit(0);
			else
				Global.FormBringToFront(this);
		}

		private void btnULD_Click(object sender, EventArgs e)
		{
			if (SetSortKey())
				Open(new frmULDInfo());
		}

		private void btnWHSOut_Click(object sender, EventArgs e)
		{
			if (SetSortKey())
				Open(new frmWHSOut());
		}

		private void btnSync_Click(object sender, EventArgs e)
		{
			Open(new frmSync());
			LoadSortTypes();
			// Sync's Exit starts a new sender.
			Global.SendUld.SetStatus(this, statusBar);
		}

		private void btnAbout_Click(object sender, EventArgs e)
		{
			Open(new frmAbout());
		}

		private void btnExit_Click(object sender, EventArgs e)
		{
			// The sender stops while this screen, which it updates, is still up (in batch mode
			// Sync has stopped it already).
			Global.SendUld.ShutDown();
			Close();
		}
	}
}
