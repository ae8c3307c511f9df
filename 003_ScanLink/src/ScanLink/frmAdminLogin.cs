using System;
using System.Drawing;
using System.Windows.Forms;

namespace ScanLink
{
	/// <summary>
	/// Unlocks the administrator's settings: OK only when the typed password is the administrator
	/// password kept in the device registry. With none kept, nothing unlocks.
	/// </summary>
	public class frmAdminLogin : System.Windows.Forms.Form
	{
		private Label lblPassword;
		private TextBox txtPassword;
		private Button btnOk;
		private Button btnCancel;

		public frmAdminLogin()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.lblPassword = new Label();
			this.txtPassword = new TextBox();
			this.btnOk = new Button();
			this.btnCancel = new Button();
			this.SuspendLayout();
			this.lblPassword.Bounds = new Rectangle(5, 5, 230, 20);
			this.lblPassword.Text = "Administrator Password";
			this.txtPassword.Bounds = new Rectangle(5, 30, 230, 23);
			this.txtPassword.PasswordChar = '*';
			this.btnOk.Bounds = new Rectangle(5, 65, 70, 30);
			this.btnOk.Text = "OK";
			this.btnOk.Click += new EventHandler(this.btnOk_Click);
			this.btnCancel.Bounds = new Rectangle(165, 65, 70, 30);
			this.btnCancel.DialogResult = DialogResult.Cancel;
			this.btnCancel.Text = "Cancel";
			this.ClientSize = new Size(240, 100);
			this.ControlBox = false;
			this.Controls.AddRange(new Control[] { this.lblPassword, this.txtPassword, this.btnOk, this.btnCancel });
			this.Text = "Admin Login";
			this.ResumeLayout(false);
		}

		private void btnOk_Click(object sender, EventArgs e)
		{
			string password = Global.GetRegistryParameter("AdminPassword");
			if (password != "" && txtPassword.Text == password)
			{
				DialogResult = DialogResult.OK;
				return;
			}
			MessageBox.Show("Wrong password.", ScanLink.Properties.Resources.msgInvalidEntry);
			txtPassword.Text = "";
		}
	}
}
