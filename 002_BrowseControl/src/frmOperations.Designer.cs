namespace BrowseControl
{
    partial class frmOperations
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmOperations));
            this.ilsGroup = new System.Windows.Forms.ImageList(this.components);
            this.lblGroupTitle = new System.Windows.Forms.Label();
            this.lblOperationTitle = new System.Windows.Forms.Label();
            this.btnApply = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.lnkHelp = new System.Windows.Forms.LinkLabel();
            this.lblUserPerm = new System.Windows.Forms.Label();
            this.tvwOperations = new System.Windows.Forms.TreeView();
            this.PBuserpermission = new System.Windows.Forms.PictureBox();
            this.tvwGroups = new System.Windows.Forms.TreeView();
            ((System.ComponentModel.ISupportInitialize)(this.PBuserpermission)).BeginInit();
            this.SuspendLayout();
            // 
            // ilsGroup
            // 
            this.ilsGroup.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilsGroup.ImageStream")));
            this.ilsGroup.TransparentColor = System.Drawing.Color.Transparent;
            this.ilsGroup.Images.SetKeyName(0, "root16.png");
            this.ilsGroup.Images.SetKeyName(1, "Group16.png");
            // 
            // lblGroupTitle
            // 
            this.lblGroupTitle.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblGroupTitle.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(178)));
            this.lblGroupTitle.Location = new System.Drawing.Point(7, 39);
            this.lblGroupTitle.Name = "lblGroupTitle";
            this.lblGroupTitle.Size = new System.Drawing.Size(184, 14);
            this.lblGroupTitle.TabIndex = 5;
            this.lblGroupTitle.Text = "Operator accessible groups";
            // 
            // lblOperationTitle
            // 
            this.lblOperationTitle.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblOperationTitle.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblOperationTitle.Location = new System.Drawing.Point(199, 39);
            this.lblOperationTitle.Name = "lblOperationTitle";
            this.lblOperationTitle.Size = new System.Drawing.Size(218, 23);
            this.lblOperationTitle.TabIndex = 6;
            this.lblOperationTitle.Text = "Allowed operations for the operator";
            // 
            // btnApply
            // 
            this.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnApply.Location = new System.Drawing.Point(437, 398);
            this.btnApply.Name = "btnApply";
            this.btnApply.Size = new System.Drawing.Size(75, 20);
            this.btnApply.TabIndex = 6;
            this.btnApply.Text = "Apply";
            this.btnApply.UseVisualStyleBackColor = true;
            this.btnApply.Click += new System.EventHandler(this.btnApply_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(358, 398);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 20);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOK.Location = new System.Drawing.Point(279, 398);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 20);
            this.btnOK.TabIndex = 4;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // lnkHelp
            // 
            this.lnkHelp.Location = new System.Drawing.Point(4, 403);
            this.lnkHelp.Name = "lnkHelp";
            this.lnkHelp.Size = new System.Drawing.Size(32, 16);
            this.lnkHelp.TabIndex = 3;
            this.lnkHelp.TabStop = true;
            this.lnkHelp.Text = "Help";
            this.lnkHelp.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkHelp_LinkClicked);
            // 
            // lblUserPerm
            // 
            this.lblUserPerm.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblUserPerm.Location = new System.Drawing.Point(47, 16);
            this.lblUserPerm.Name = "lblUserPerm";
            this.lblUserPerm.Size = new System.Drawing.Size(392, 23);
            this.lblUserPerm.TabIndex = 4;
            this.lblUserPerm.Text = "The accessible groups and allowed operations for the operator.";
            // 
            // tvwOperations
            // 
            this.tvwOperations.CheckBoxes = true;
            this.tvwOperations.Location = new System.Drawing.Point(199, 56);
            this.tvwOperations.Name = "tvwOperations";
            this.tvwOperations.Size = new System.Drawing.Size(312, 336);
            this.tvwOperations.TabIndex = 2;
            this.tvwOperations.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.tvwOperations_AfterCheck);
            this.tvwOperations.BeforeCheck += new System.Windows.Forms.TreeViewCancelEventHandler(this.tvwOperations_BeforeCheck);
            // 
            // PBuserpermission
            // 
            this.PBuserpermission.Image = global::BrowseControl.Properties.Resources.userper;
            this.PBuserpermission.Location = new System.Drawing.Point(7, 3);
            this.PBuserpermission.Name = "PBuserpermission";
            this.PBuserpermission.Size = new System.Drawing.Size(34, 32);
            this.PBuserpermission.TabIndex = 8;
            this.PBuserpermission.TabStop = false;
            // 
            // tvwGroups
            // 
            this.tvwGroups.CheckBoxes = true;
            this.tvwGroups.ImageIndex = 0;
            this.tvwGroups.ImageList = this.ilsGroup;
            this.tvwGroups.Location = new System.Drawing.Point(7, 56);
            this.tvwGroups.Name = "tvwGroups";
            this.tvwGroups.SelectedImageIndex = 0;
            this.tvwGroups.ShowRootLines = false;
            this.tvwGroups.Size = new System.Drawing.Size(186, 336);
            this.tvwGroups.TabIndex = 1;
            this.tvwGroups.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.tvwGroups_AfterCheck);
            this.tvwGroups.BeforeCheck += new System.Windows.Forms.TreeViewCancelEventHandler(this.tvwGroups_BeforeCheck);
            // 
            // frmOperations
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(516, 422);
            this.Controls.Add(this.tvwGroups);
            this.Controls.Add(this.tvwOperations);
            this.Controls.Add(this.lblUserPerm);
            this.Controls.Add(this.PBuserpermission);
            this.Controls.Add(this.lnkHelp);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnApply);
            this.Controls.Add(this.lblOperationTitle);
            this.Controls.Add(this.lblGroupTitle);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmOperations";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Operator Permissions";
            this.Load += new System.EventHandler(this.frmOperations_Load);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmOperations_FormClosed);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmOperations_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmOperations_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.PBuserpermission)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Label lblGroupTitle;
        private System.Windows.Forms.Label lblOperationTitle;
        private System.Windows.Forms.Button btnApply;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.LinkLabel lnkHelp;
        private System.Windows.Forms.PictureBox PBuserpermission;
        private System.Windows.Forms.Label lblUserPerm;
        private System.Windows.Forms.ImageList ilsGroup;
        private System.Windows.Forms.TreeView tvwOperations;
        private System.Windows.Forms.TreeView tvwGroups;
    }
}
