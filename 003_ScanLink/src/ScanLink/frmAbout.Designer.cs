namespace ScanLink
{
  partial class frmAbout
  {
    private System.ComponentModel.IContainer components = null;

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
      System.Windows.Forms.TabControl tabControl;
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmAbout));
      this.tabUser = new System.Windows.Forms.TabPage();
      this.lblUConfig = new System.Windows.Forms.Label();
      this.cbxLanguage = new System.Windows.Forms.ComboBox();
      this.txtUserName = new NorleRio.MyTextBox();
      this.lblLanguage = new System.Windows.Forms.Label();
      this.lblUserName = new System.Windows.Forms.Label();
      this.tabAdmin = new System.Windows.Forms.TabPage();
      this.btnUpdate = new System.Windows.Forms.Button();
      this.btnCommission = new System.Windows.Forms.Button();
      this.chkInboundScanning = new System.Windows.Forms.CheckBox();
      this.label1 = new System.Windows.Forms.Label();
      this.chkBatchDelete = new System.Windows.Forms.CheckBox();
      this.lblBatchDelete = new System.Windows.Forms.Label();
      this.lblSConfig = new System.Windows.Forms.Label();
      this.lblSuperUser = new System.Windows.Forms.Label();
      this.chkSuperUser = new System.Windows.Forms.CheckBox();
      this.btnEdit = new System.Windows.Forms.Button();
      this.lblLocationID = new System.Windows.Forms.Label();
      this.txtLocation = new NorleRio.MyTextBox();
      this.tabAbout = new System.Windows.Forms.TabPage();
      this.lblCommissionID = new System.Windows.Forms.Label();
      this.lblSerialNum = new System.Windows.Forms.Label();
      this.lblOSVersion = new System.Windows.Forms.Label();
      this.lblHHModel = new System.Windows.Forms.Label();
      this.lblModel = new System.Windows.Forms.Label();
      this.lblOS = new System.Windows.Forms.Label();
      this.lblSerial = new System.Windows.Forms.Label();
      this.lblTODId = new System.Windows.Forms.Label();
      this.lblLocName = new System.Windows.Forms.Label();
      this.lblLocation = new System.Windows.Forms.Label();
      this.lblAConfig = new System.Windows.Forms.Label();
      this.lblVersion = new System.Windows.Forms.Label();
      this.lblBUILD = new System.Windows.Forms.Label();
      this.lblCopyright = new System.Windows.Forms.Label();
      this.btnOk = new System.Windows.Forms.Button();
      this.btnCancel = new System.Windows.Forms.Button();
      this.btnTestConn = new System.Windows.Forms.Button();
      tabControl = new System.Windows.Forms.TabControl();
      tabControl.SuspendLayout();
      this.tabUser.SuspendLayout();
      this.tabAdmin.SuspendLayout();
      this.tabAbout.SuspendLayout();
      this.SuspendLayout();
      // 
      // tabControl
      // 
      tabControl.Controls.Add(this.tabUser);
      tabControl.Controls.Add(this.tabAdmin);
      tabControl.Controls.Add(this.tabAbout);
      resources.ApplyResources(tabControl, "tabControl");
      tabControl.Name = "tabControl";
      tabControl.SelectedIndex = 0;
      // 
      // tabUser
      // 
      this.tabUser.Controls.Add(this.lblUConfig);
      this.tabUser.Controls.Add(this.cbxLanguage);
      this.tabUser.Controls.Add(this.txtUserName);
      this.tabUser.Controls.Add(this.lblLanguage);
      this.tabUser.Controls.Add(this.lblUserName);
      resources.ApplyResources(this.tabUser, "tabUser");
      this.tabUser.Name = "tabUser";
      // 
      // lblUConfig
      // 
      resources.ApplyResources(this.lblUConfig, "lblUConfig");
      this.lblUConfig.Name = "lblUConfig";
      // 
      // cbxLanguage
      // 
      this.cbxLanguage.Items.Add(resources.GetString("cbxLanguage.Items"));
      resources.ApplyResources(this.cbxLanguage, "cbxLanguage");
      this.cbxLanguage.Name = "cbxLanguage";
      // 
      // txtUserName
      // 
      resources.ApplyResources(this.txtUserName, "txtUserName");
      this.txtUserName.Name = "txtUserName";
      // 
      // lblLanguage
      // 
      resources.ApplyResources(this.lblLanguage, "lblLanguage");
      this.lblLanguage.Name = "lblLanguage";
      // 
      // lblUserName
      // 
      resources.ApplyResources(this.lblUserName, "lblUserName");
      this.lblUserName.Name = "lblUserName";
      // 
      // tabAdmin
      // 
      this.tabAdmin.Controls.Add(this.btnUpdate);
      this.tabAdmin.Controls.Add(this.btnCommission);
      this.tabAdmin.Controls.Add(this.chkInboundScanning);
      this.tabAdmin.Controls.Add(this.label1);
      this.tabAdmin.Controls.Add(this.chkBatchDelete);
      this.tabAdmin.Controls.Add(this.lblBatchDelete);
      this.tabAdmin.Controls.Add(this.lblSConfig);
      this.tabAdmin.Controls.Add(this.lblSuperUser);
      this.tabAdmin.Controls.Add(this.chkSuperUser);
      this.tabAdmin.Controls.Add(this.btnEdit);
      this.tabAdmin.Controls.Add(this.lblLocationID);
      this.tabAdmin.Controls.Add(this.txtLocation);
      resources.ApplyResources(this.tabAdmin, "tabAdmin");
      this.tabAdmin.Name = "tabAdmin";
      // 
      // btnUpdate
      // 
      resources.ApplyResources(this.btnUpdate, "btnUpdate");
      this.btnUpdate.Name = "btnUpdate";
      this.btnUpdate.Click += new System.EventHandler(this.btnUpdate_Click);
      // 
      // btnCommission
      // 
      resources.ApplyResources(this.btnCommission, "btnCommission");
      this.btnCommission.Name = "btnCommission";
      this.btnCommission.Click += new System.EventHandler(this.btnCommission_Click);
      // 
      // chkInboundScanning
      // 
      resources.ApplyResources(this.chkInboundScanning, "chkInboundScanning");
      this.chkInboundScanning.Name = "chkInboundScanning";
      // 
      // label1
      // 
      resources.ApplyResources(this.label1, "label1");
      this.label1.Name = "label1";
      // 
      // chkBatchDelete
      // 
      resources.ApplyResources(this.chkBatchDelete, "chkBatchDelete");
      this.chkBatchDelete.Name = "chkBatchDelete";
      // 
      // lblBatchDelete
      // 
      resources.ApplyResources(this.lblBatchDelete, "lblBatchDelete");
      this.lblBatchDelete.Name = "lblBatchDelete";
      // 
      // lblSConfig
      // 
      resources.ApplyResources(this.lblSConfig, "lblSConfig");
      this.lblSConfig.Name = "lblSConfig";
      // 
      // lblSuperUser
      // 
      resources.ApplyResources(this.lblSuperUser, "lblSuperUser");
      this.lblSuperUser.Name = "lblSuperUser";
      // 
      // chkSuperUser
      // 
      resources.ApplyResources(this.chkSuperUser, "chkSuperUser");
      this.chkSuperUser.Name = "chkSuperUser";
      // 
      // btnEdit
      // 
      resources.ApplyResources(this.btnEdit, "btnEdit");
      this.btnEdit.Name = "btnEdit";
      this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
      // 
      // lblLocationID
      // 
      resources.ApplyResources(this.lblLocationID, "lblLocationID");
      this.lblLocationID.Name = "lblLocationID";
      // 
      // txtLocation
      // 
      resources.ApplyResources(this.txtLocation, "txtLocation");
      this.txtLocation.Name = "txtLocation";
      this.txtLocation.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txt_KeyPress);
      this.txtLocation.KeyUp += new System.Windows.Forms.KeyEventHandler(this.txt_KeyUp);
      // 
      // tabAbout
      // 
      this.tabAbout.Controls.Add(this.lblCommissionID);
      this.tabAbout.Controls.Add(this.lblSerialNum);
      this.tabAbout.Controls.Add(this.lblOSVersion);
      this.tabAbout.Controls.Add(this.lblHHModel);
      this.tabAbout.Controls.Add(this.lblModel);
      this.tabAbout.Controls.Add(this.lblOS);
      this.tabAbout.Controls.Add(this.lblSerial);
      this.tabAbout.Controls.Add(this.lblTODId);
      this.tabAbout.Controls.Add(this.lblLocName);
      this.tabAbout.Controls.Add(this.lblLocation);
      this.tabAbout.Controls.Add(this.lblAConfig);
      this.tabAbout.Controls.Add(this.lblVersion);
      this.tabAbout.Controls.Add(this.lblBUILD);
      this.tabAbout.Controls.Add(this.lblCopyright);
      resources.ApplyResources(this.tabAbout, "tabAbout");
      this.tabAbout.Name = "tabAbout";
      // 
      // lblCommissionID
      // 
      resources.ApplyResources(this.lblCommissionID, "lblCommissionID");
      this.lblCommissionID.Name = "lblCommissionID";
      // 
      // lblSerialNum
      // 
      resources.ApplyResources(this.lblSerialNum, "lblSerialNum");
      this.lblSerialNum.Name = "lblSerialNum";
      // 
      // lblOSVersion
      // 
      resources.ApplyResources(this.lblOSVersion, "lblOSVersion");
      this.lblOSVersion.Name = "lblOSVersion";
      // 
      // lblHHModel
      // 
      resources.ApplyResources(this.lblHHModel, "lblHHModel");
      this.lblHHModel.Name = "lblHHModel";
      // 
      // lblModel
      // 
      resources.ApplyResources(this.lblModel, "lblModel");
      this.lblModel.Name = "lblModel";
      // 
      // lblOS
      // 
      resources.ApplyResources(this.lblOS, "lblOS");
      this.lblOS.Name = "lblOS";
      // 
      // lblSerial
      // 
      resources.ApplyResources(this.lblSerial, "lblSerial");
      this.lblSerial.Name = "lblSerial";
      // 
      // lblTODId
      // 
      resources.ApplyResources(this.lblTODId, "lblTODId");
      this.lblTODId.Name = "lblTODId";
      // 
      // lblLocName
      // 
      resources.ApplyResources(this.lblLocName, "lblLocName");
      this.lblLocName.Name = "lblLocName";
      // 
      // lblLocation
      // 
      resources.ApplyResources(this.lblLocation, "lblLocation");
      this.lblLocation.Name = "lblLocation";
      // 
      // lblAConfig
      // 
      resources.ApplyResources(this.lblAConfig, "lblAConfig");
      this.lblAConfig.Name = "lblAConfig";
      // 
      // lblVersion
      // 
      resources.ApplyResources(this.lblVersion, "lblVersion");
      this.lblVersion.Name = "lblVersion";
      // 
      // lblBUILD
      // 
      resources.ApplyResources(this.lblBUILD, "lblBUILD");
      this.lblBUILD.Name = "lblBUILD";
      // 
      // lblCopyright
      // 
      resources.ApplyResources(this.lblCopyright, "lblCopyright");
      this.lblCopyright.Name = "lblCopyright";
      // 
      // btnOk
      // 
      resources.ApplyResources(this.btnOk, "btnOk");
      this.btnOk.Name = "btnOk";
      this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
      // 
      // btnCancel
      // 
      this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      resources.ApplyResources(this.btnCancel, "btnCancel");
      this.btnCancel.Name = "btnCancel";
      // 
      // btnTestConn
      // 
      resources.ApplyResources(this.btnTestConn, "btnTestConn");
      this.btnTestConn.Name = "btnTestConn";
      this.btnTestConn.Click += new System.EventHandler(this.btnTestConn_Click);
      // 
      // frmAbout
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
      resources.ApplyResources(this, "$this");
      this.ControlBox = false;
      this.Controls.Add(this.btnTestConn);
      this.Controls.Add(this.btnCancel);
      this.Controls.Add(this.btnOk);
      this.Controls.Add(tabControl);
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "frmAbout";
      this.Load += new System.EventHandler(this.frmAbout_Load);
      tabControl.ResumeLayout(false);
      this.tabUser.ResumeLayout(false);
      this.tabAdmin.ResumeLayout(false);
      this.tabAbout.ResumeLayout(false);
      this.ResumeLayout(false);
    }

    private System.Windows.Forms.TabPage tabAdmin;
    private System.Windows.Forms.TabPage tabUser;
    private System.Windows.Forms.Label lblUConfig;
    private System.Windows.Forms.Button btnOk;
    private System.Windows.Forms.Button btnCancel;
    private NorleRio.MyTextBox txtUserName;
    private System.Windows.Forms.Label lblLanguage;
    private System.Windows.Forms.Label lblUserName;
    private System.Windows.Forms.ComboBox cbxLanguage;
    private System.Windows.Forms.Label lblLocationID;
    private NorleRio.MyTextBox txtLocation;
    private System.Windows.Forms.Button btnEdit;
    private System.Windows.Forms.CheckBox chkSuperUser;
    private System.Windows.Forms.Label lblSuperUser;
    private System.Windows.Forms.Button btnTestConn;
    private System.Windows.Forms.Label lblSConfig;
    private System.Windows.Forms.TabPage tabAbout;
    private System.Windows.Forms.Label lblCopyright;
    private System.Windows.Forms.Label lblVersion;
    private System.Windows.Forms.Label lblBUILD;
    private System.Windows.Forms.Label lblAConfig;
    private System.Windows.Forms.CheckBox chkInboundScanning;
    private System.Windows.Forms.Label label1;
    private System.Windows.Forms.CheckBox chkBatchDelete;
    private System.Windows.Forms.Label lblBatchDelete;
    private System.Windows.Forms.Button btnUpdate;
    private System.Windows.Forms.Button btnCommission;
    private System.Windows.Forms.Label lblCommissionID;
    private System.Windows.Forms.Label lblSerialNum;
    private System.Windows.Forms.Label lblOSVersion;
    private System.Windows.Forms.Label lblHHModel;
    private System.Windows.Forms.Label lblModel;
    private System.Windows.Forms.Label lblOS;
    private System.Windows.Forms.Label lblSerial;
    private System.Windows.Forms.Label lblTODId;
    private System.Windows.Forms.Label lblLocName;
    private System.Windows.Forms.Label lblLocation;
  }
}
