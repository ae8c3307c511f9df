/*
 * Edits, checks and saves the handheld's app settings (user name, language, location, super-user
 * flag) and shows device and version details. Load copies MyAppSettings into the controls, and OK
 * runs ValidateAll, then SaveParams, before closing with DialogResult.OK. Once the device is
 * commissioned, the location and super-user fields are locked; a successful admin login through
 * btnEdit unlocks them. Commissioning first saves the fields, then sends the location and device
 * details to the web service, stores the returned key, sets Commissioned and locks the fields
 * again.
 */
using System;
using System.Windows.Forms;
using System.Data.SqlServerCe;
using System.Reflection;
using Microsoft.Win32;
using System.Runtime.InteropServices;
using ScanLink.WebTODReference;

using ScanLink.Properties;

namespace ScanLink
{
  public partial class frmAbout : Form
  {
    /// <summary>
    /// Keypop instance; the constructor registers both text boxes with it, each under a caption.
    /// </summary>
    private Keypop keybd;

    public frmAbout()
    {
      InitializeComponent();

      keybd = new Keypop();
      keybd.Add(txtUserName, "User Name");
      keybd.Add(txtLocation, "Location");
    }

    private void frmAbout_Load(object sender, EventArgs e)
    {
      this.WindowState = FormWindowState.Maximized;

      txtUserName.Text = MyAppSettings.Default.UserName;
      // The LanguageCode enum value is used directly as the combo index, so the enum order must
      // match the order of the combo items.
      cbxLanguage.SelectedIndex = (int)MyAppSettings.Default.LanguageCode;
      txtLocation.Text = MyAppSettings.Default.Location;
      chkSuperUser.Checked = MyAppSettings.Default.SuperUser;
      chkBatchDelete.Checked = MyAppSettings.Default.DeleteULD;
      chkInboundScanning.Checked = MyAppSettings.Default.Inbound;

      lblLocName.Text = MyAppSettings.Default.Location;

      if (MyAppSettings.Default.TODKey != "")
      {
        // Only the first six characters of the stored key are shown, followed by asterisks.
        lblCommissionID.Text = MyAppSettings.Default.TODKey.Substring(0, 6) + "***";
      }
      
      lblSerialNum.Text = Global.GetRegDeviceID();
      lblOSVersion.Text = Environment.OSVersion.Version.ToString();
      lblHHModel.Text = DbFunc.GetOEMInfo();
      lblVersion.Text = Assembly.GetExecutingAssembly().GetName().Version.ToString();
      // A commissioned device hides the commission button and locks location and super-user
      // editing until an admin login.
      btnCommission.Visible = !MyAppSettings.Default.Commissioned;
      txtLocation.Enabled = !MyAppSettings.Default.Commissioned;
      chkSuperUser.Enabled = !MyAppSettings.Default.Commissioned;
    }

    private void btnCheckUpdate_Click(object sender, EventArgs e)
    {
    }

    private void button1_Click(object sender, EventArgs e)
    {
      // Rewrites the default locale and code page values under the nls registry key and the LCID
      // override. It reads the override back into a message box, then calls KernelIoControl with
      // the reboot code so the device restarts.
      RegistryKey oKey = Registry.LocalMachine.OpenSubKey(@"nls", true);

      object oLCID = oKey.GetValue("DefaultLCID");

      UInt32 LCID = Convert.ToUInt32(oLCID);

      oKey.SetValue("DefaultLCID", Convert.ToUInt32("00000c0c", 16));
      oKey.SetValue("DefaultACP", Convert.ToUInt32("00000352", 16));

      oKey.Close();

      oKey = Registry.LocalMachine.OpenSubKey(@"nls\overrides", true);
      oKey.SetValue("LCID", Convert.ToUInt32("00000c0c", 16));
      oKey.Close();

      oKey = Registry.LocalMachine.OpenSubKey(@"nls\overrides", true);
      oLCID = oKey.GetValue("LCID");
      UInt32 uLCID = Convert.ToUInt32(oLCID);
      MessageBox.Show("lcid " + uLCID);

      oKey.Close();


      const Int32 IOCTL_HAL_REBOOT = 0x101004C;
      Int32 dwBytesReturned = 0;

      KernelIoControl(IOCTL_HAL_REBOOT, IntPtr.Zero, 0, IntPtr.Zero, 0, ref dwBytesReturned);
    }

    /// <summary>
    /// Returns false without saving anything when ValidateAll fails. Otherwise it persists the
    /// settings and returns true.
    /// </summary>
    private bool SaveParams()
    {
      bool OK = false;
      if (ValidateAll())
      {
        MyAppSettings.Default.UserName = txtUserName.Text;
        MyAppSettings.Default.LanguageCode = (Global.LanguageCodes)cbxLanguage.SelectedIndex;

        // Location and super-user are only written while the field is unlocked. For example, on a
        // commissioned device without an admin login, a changed location in the box is not saved.
        if (txtLocation.Enabled == true)
        {
          MyAppSettings.Default.Location = txtLocation.Text;
          MyAppSettings.Default.SuperUser = chkSuperUser.Checked;
        }

        MyAppSettings.Default.Save();
        OK = true;
      }
      return OK;
    }

    private void btnEdit_Click(object sender, EventArgs e)
    {
      // Only DialogResult.OK from the admin login unlocks the fields; btnEdit is then disabled so
      // the login is not asked for twice.
      frmAdminLogin frmLogin = new frmAdminLogin();

      DialogResult result = frmLogin.ShowDialog();

      if (result == DialogResult.OK)
      {
        txtLocation.Enabled = true;
        chkSuperUser.Enabled = true;
        btnEdit.Enabled = false;
      }

      frmLogin.Dispose();
      frmLogin = null;

      Global.FormBringToFront(this);
    }

    private void btnOk_Click(object sender, EventArgs e)
    {
      if (SaveParams())
      {
        DialogResult = DialogResult.OK;
      }
    }

    private void btnTestConn_Click(object sender, System.EventArgs e)
    {
      string error_msg = "";

      // WS_CheckConnection reports failure only through error_msg. An empty string after the call
      // means success.
      Global.WS_CheckConnection(txtLocation.Text.Trim(), txtUserName.Text.Trim(), ref error_msg);

      if (error_msg.Length > 0)
      {
        MessageBox.Show(error_msg, Resources.msgConnectionFailure);
      }
      else //No error, so show success message
      {
        MessageBox.Show("Success.");
      }
    }

    /// <summary>
    /// Shared by txtLocation's KeyPress, filtering typed characters through Global.AlphaNumOnly.
    /// </summary>
    private void txt_KeyPress(object sender, KeyPressEventArgs e)
    {
      Global.AlphaNumOnly(e);
    }

    private void txt_KeyUp(object sender, KeyEventArgs e)
    {
      // Runs after each key release so the location text stays in upper case as it is typed.
      Global.TextBoxToUpper((TextBox)sender);
    }

    private bool ValidateAll()
    {
      bool OK = false;

      //Force uppercase
      txtUserName.Text = txtUserName.Text.Trim().ToUpper();

      if (txtLocation.Text.Trim() == "")
      {
        MessageBox.Show("Location must be entered.", Resources.msgInvalidEntry);
      }
      else if (txtUserName.Text == "")
      {
        MessageBox.Show("Name must be entered.", Resources.msgInvalidEntry);
      }
      else
      {
        OK = true;
      }

      return OK;
    }


    //This HH control code is used to reboot the device (as opposed to performing a warm boot)

    [DllImport("Coredll.dll")]
    private static extern int KernelIoControl(
                            int dwIoControlCode,
                            IntPtr lpInBuf,
                            int nInBufSize,
                            IntPtr lpOutBuf,
                            int nOutBufSize,
                            ref int lpBytesReturned);

    private void btnCommission_Click(object sender, EventArgs e)
    {
      //Save the field values
      if (!SaveParams())
      {
        return;
      }

      // All exit and action buttons are disabled while the blocking web call runs, so the dialog
      // cannot close mid-commission.
      btnCommission.Enabled = false;
      btnOk.Enabled = false;
      btnTestConn.Enabled = false;
      btnCancel.Enabled = false;

      Cursor.Current = Cursors.WaitCursor;

      TODService todService = new TODService();

      string error_msg = "";

      CommissionResponse response = null;

      //Try commission twice
      for (int i = 0; i < 2; i++)
      {
        error_msg = "";

        try
        {
          CommissionRequest cr = new CommissionRequest();
          cr.appAbbr = "CYNENIA";
          cr.key = "<COMMISSION_KEY>";
          cr.locCode = txtLocation.Text.Trim();
          cr.model = DbFunc.GetOEMInfo();
          cr.os = Environment.OSVersion.Version.ToString();
          cr.serialNum = Global.GetRegDeviceID();

          response = Global.webTODService.Commission(cr);
        }
        catch (Exception ex)
        {
          error_msg = "Exception! " + ex.Message;
          // Overwrites the previous line, so the user sees only the network message.
          error_msg = "Web Exception! Check network connection.";
        }

        if (response != null)
        {
          break;
        }
      }

      Cursor.Current = Cursors.Default;

      // The exception text is shown only when no response arrived at all. A response with success
      // false reports its own reason below.
      if (response == null && error_msg != "")
      {
        MessageBox.Show(error_msg);
      }

      if (response != null)
      {
        if (response.success == true)
        {
          // The key, Commissioned flag and earlier settings are saved together before the fields
          // are locked and an update check is run.
          MyAppSettings.Default.TODKey = response.key;
          MyAppSettings.Default.Commissioned = true;
          MyAppSettings.Default.Save();

          lblCommissionID.Text = MyAppSettings.Default.TODKey.Substring(0, 6) + "***";

          btnCommission.Visible = false;
          txtLocation.Enabled = false;
          chkSuperUser.Enabled = false;

          Global.CheckForUpdate(true);
        }
        else
        {
          MessageBox.Show("Error! " + response.error.reason);
        }
      }

      btnOk.Enabled = true;
      btnTestConn.Enabled = true;
      btnCancel.Enabled = true;
      // The commission button is re-enabled only if commissioning failed, because success hides
      // it.
      if (btnCommission.Visible)
      {
        btnCommission.Enabled = true;
      }

      Global.FormBringToFront(this);
    }

    private void btnUpdate_Click(object sender, EventArgs e)
    {
      Global.CheckForUpdate(true);
    }
  }
}
