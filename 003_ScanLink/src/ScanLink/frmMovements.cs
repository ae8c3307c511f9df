using System;
using System.Data.SqlServerCe;
using System.Drawing;
using System.Windows.Forms;

namespace ScanLink
{
	/// <summary>
	/// Lists the movements of load that run for this location, sort type and sort date, as the
	/// container screen's query finds them; OK hands the chosen one back in mvmt.
	/// </summary>
	public class frmMovements : System.Windows.Forms.Form
	{
		public string load;
		public string mvmt;

		private Label lblTitle;
		private ListBox lstMvmt;
		private Button btnOk;
		private Button btnCancel;

		public frmMovements()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.lblTitle = new Label();
			this.lstMvmt = new ListBox();
			this.btnOk = new Button();
			this.btnCancel = new Button();
			this.SuspendLayout();
			this.lblTitle.Bounds = new Rectangle(5, 5, 230, 20);
			this.lstMvmt.Bounds = new Rectangle(5, 30, 230, 230);
			this.btnOk.Bounds = new Rectangle(5, 270, 70, 30);
			this.btnOk.Text = "OK";
			this.btnOk.Click += new EventHandler(this.btnOk_Click);
			this.btnCancel.Bounds = new Rectangle(165, 270, 70, 30);
			this.btnCancel.DialogResult = DialogResult.Cancel;
			this.btnCancel.Text = "Cancel";
			this.ClientSize = new Size(240, 320);
			this.ControlBox = false;
			this.Controls.AddRange(new Control[] { this.lblTitle, this.lstMvmt, this.btnOk, this.btnCancel });
			this.Text = "Movements";
			this.Load += new EventHandler(this.frmMovements_Load);
			this.ResumeLayout(false);
		}

		private void frmMovements_Load(object sender, EventArgs e)
		{
			this.WindowState = FormWindowState.Maximized;
			lblTitle.Text = "Load " + load;

			// The sort day names the weekday column, as in the container screen.
			string sortDay = Global.SortKey.SortDate.ToString("ddd", System.Globalization.CultureInfo.CreateSpecificCulture("en-US")).ToLower();
			SqlCeCommand cmd = new SqlCeCommand("SELECT DISTINCT mvmtnum FROM mvmt WHERE location = @location AND sorttype = @sorttype AND loadname = @load " +
				"AND (@sortdate BETWEEN mvmtstartdate AND mvmtenddate) AND " + sortDay + "=1 ORDER BY mvmtnum");
			cmd.Parameters.AddWithValue("@location", MyAppSettings.Default.Location);
			cmd.Parameters.AddWithValue("@sorttype", Global.SortKey.SortType);
			cmd.Parameters.AddWithValue("@load", load);
			cmd.Parameters.AddWithValue("@sortdate", Global.SortKey.SortDate);
			SqlStmt sql = new SqlStmt();
			sql.Execute(cmd);
			while (sql.Read())
				lstMvmt.Items.Add(sql.fetch("mvmtnum"));
			sql.Close();
		}

		private void btnOk_Click(object sender, EventArgs e)
		{
			if (lstMvmt.SelectedIndex < 0)
				return;
			mvmt = (string)lstMvmt.SelectedItem;
			DialogResult = DialogResult.OK;
		}
	}
}
