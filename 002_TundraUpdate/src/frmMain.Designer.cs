namespace TundraUpdate
{
    partial class frmMain
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
            this.lblUpdate = new System.Windows.Forms.Label();
            this.pictureBox = new System.Windows.Forms.PictureBox();
            this.lblApplying = new System.Windows.Forms.Label();
            this.lblCopyright = new System.Windows.Forms.Label();
            this.lblProcessFin = new System.Windows.Forms.Label();
            this.tmrMain = new System.Windows.Forms.Timer();
            this.SuspendLayout();
            // 
            // lblUpdate
            // 
            this.lblUpdate.Location = new System.Drawing.Point(40, 8);
            this.lblUpdate.Name = "lblUpdate";
            this.lblUpdate.Size = new System.Drawing.Size(240, 49);
            this.lblUpdate.Text = "An application update is currently underway.  The application will start once the" +
                " upgrade is completed.";
            // 
            // pictureBox
            // 
            this.pictureBox.Image = ((System.Drawing.Image)(resources.GetObject("pictureBox.Image")));
            this.pictureBox.Location = new System.Drawing.Point(40, 98);
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.Size = new System.Drawing.Size(240, 118);
            this.pictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            // 
            // lblApplying
            // 
            this.lblApplying.Location = new System.Drawing.Point(40, 219);
            this.lblApplying.Name = "lblApplying";
            this.lblApplying.Size = new System.Drawing.Size(240, 32);
            this.lblApplying.Text = "Applying Updates...";
            // 
            // lblCopyright
            // 
            this.lblCopyright.Location = new System.Drawing.Point(43, 251);
            this.lblCopyright.Name = "lblCopyright";
            this.lblCopyright.Size = new System.Drawing.Size(234, 20);
            this.lblCopyright.Text = "Copyright © 2011 Contoso Inc";
            this.lblCopyright.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // lblProcessFin
            // 
            this.lblProcessFin.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular);
            this.lblProcessFin.Location = new System.Drawing.Point(40, 63);
            this.lblProcessFin.Name = "lblProcessFin";
            this.lblProcessFin.Size = new System.Drawing.Size(240, 30);
            this.lblProcessFin.Text = "DO NOT REMOVE BATTERY or TURN OFF THE SCANNER";
            // 
            // tmrMain
            // 
            this.tmrMain.Interval = 1000;
            this.tmrMain.Tick += new System.EventHandler(this.tmrMain_Tick);
            // 
            // frmMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.AutoScroll = true;
            this.ClientSize = new System.Drawing.Size(322, 273);
            this.ControlBox = false;
            this.Controls.Add(this.lblUpdate);
            this.Controls.Add(this.pictureBox);
            this.Controls.Add(this.lblApplying);
            this.Controls.Add(this.lblCopyright);
            this.Controls.Add(this.lblProcessFin);
            this.Name = "frmMain";
            this.Text = "Contoso Tundra";
            this.Load += new System.EventHandler(this.frmMain_Load);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Label lblUpdate;
        private System.Windows.Forms.PictureBox pictureBox;
        private System.Windows.Forms.Label lblApplying;
        private System.Windows.Forms.Label lblCopyright;
        private System.Windows.Forms.Label lblProcessFin;
        private System.Windows.Forms.Timer tmrMain;
    }
}
