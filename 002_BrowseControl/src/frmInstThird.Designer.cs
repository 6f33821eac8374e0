namespace BrowseControl
{
	partial class frmInstThird
	{
		private void InitializeComponent()
		{
			this.grpHeader = new System.Windows.Forms.GroupBox();
			this.lblHeader = new System.Windows.Forms.Label();
			this.GBOptional = new System.Windows.Forms.GroupBox();
			this.lblInformation = new System.Windows.Forms.Label();
			this.txtDomainPassword = new System.Windows.Forms.TextBox();
			this.txtDomainUser = new System.Windows.Forms.TextBox();
			this.lblDomainPassword = new System.Windows.Forms.Label();
			this.lblDomainUser = new System.Windows.Forms.Label();
			this.grpFooter = new System.Windows.Forms.GroupBox();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnNext = new System.Windows.Forms.Button();
			this.btnBack = new System.Windows.Forms.Button();
			this.grpHeader.SuspendLayout();
			this.GBOptional.SuspendLayout();
			this.SuspendLayout();
			// 
			// grpHeader
			// 
			this.grpHeader.BackColor = System.Drawing.Color.White;
			this.grpHeader.Controls.Add(this.lblHeader);
			this.grpHeader.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
			this.grpHeader.Location = new System.Drawing.Point(-5, -6);
			this.grpHeader.Name = "grpHeader";
			this.grpHeader.Size = new System.Drawing.Size(644, 56);
			this.grpHeader.TabIndex = 20;
			this.grpHeader.TabStop = false;
			// 
			// lblHeader
			// 
			this.lblHeader.AutoSize = true;
			this.lblHeader.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblHeader.ForeColor = System.Drawing.Color.DarkGoldenrod;
			this.lblHeader.Location = new System.Drawing.Point(13, 21);
			this.lblHeader.Name = "lblHeader";
			this.lblHeader.Size = new System.Drawing.Size(177, 13);
			this.lblHeader.TabIndex = 12;
			this.lblHeader.Text = "Enter username and password";
			// 
			// GBOptional
			// 
			this.GBOptional.Controls.Add(this.lblInformation);
			this.GBOptional.Controls.Add(this.txtDomainPassword);
			this.GBOptional.Controls.Add(this.txtDomainUser);
			this.GBOptional.Controls.Add(this.lblDomainPassword);
			this.GBOptional.Controls.Add(this.lblDomainUser);
			this.GBOptional.Location = new System.Drawing.Point(8, 49);
			this.GBOptional.Name = "GBOptional";
			this.GBOptional.Size = new System.Drawing.Size(617, 310);
			this.GBOptional.TabIndex = 0;
			this.GBOptional.TabStop = false;
			// 
			// lblInformation
			// 
			this.lblInformation.Location = new System.Drawing.Point(164, 99);
			this.lblInformation.Name = "lblInformation";
			this.lblInformation.Size = new System.Drawing.Size(293, 46);
			this.lblInformation.TabIndex = 39;
			this.lblInformation.Text = "Please enter the domain username and password or the common username and password" +
    " for all selected computers.";
			// 
			// txtDomainPassword
			// 
			this.txtDomainPassword.Location = new System.Drawing.Point(246, 182);
			this.txtDomainPassword.MaxLength = 50;
			this.txtDomainPassword.Name = "txtDomainPassword";
			this.txtDomainPassword.PasswordChar = '*';
			this.txtDomainPassword.Size = new System.Drawing.Size(209, 20);
			this.txtDomainPassword.TabIndex = 2;
			this.txtDomainPassword.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtDomainPassword_KeyPress);
			// 
			// txtDomainUser
			// 
			this.txtDomainUser.Location = new System.Drawing.Point(246, 153);
			this.txtDomainUser.MaxLength = 50;
			this.txtDomainUser.Name = "txtDomainUser";
			this.txtDomainUser.Size = new System.Drawing.Size(209, 20);
			this.txtDomainUser.TabIndex = 1;
			this.txtDomainUser.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtDomainUser_KeyPress);
			// 
			// lblDomainPassword
			// 
			this.lblDomainPassword.AutoSize = true;
			this.lblDomainPassword.Location = new System.Drawing.Point(159, 185);
			this.lblDomainPassword.Name = "lblDomainPassword";
			this.lblDomainPassword.Size = new System.Drawing.Size(53, 13);
			this.lblDomainPassword.TabIndex = 32;
			this.lblDomainPassword.Text = "Password";
			// 
			// lblDomainUser
			// 
			this.lblDomainUser.AutoSize = true;
			this.lblDomainUser.Location = new System.Drawing.Point(159, 156);
			this.lblDomainUser.Name = "lblDomainUser";
			this.lblDomainUser.Size = new System.Drawing.Size(55, 13);
			this.lblDomainUser.TabIndex = 31;
			this.lblDomainUser.Text = "Username";
			// 
			// grpFooter
			// 
			this.grpFooter.Location = new System.Drawing.Point(-3, 358);
			this.grpFooter.Name = "grpFooter";
			this.grpFooter.Size = new System.Drawing.Size(642, 10);
			this.grpFooter.TabIndex = 40;
			this.grpFooter.TabStop = false;
			// 
			// btnCancel
			// 
			this.btnCancel.Location = new System.Drawing.Point(550, 373);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(75, 21);
			this.btnCancel.TabIndex = 6;
			this.btnCancel.Text = "&Cancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// btnNext
			// 
			this.btnNext.Location = new System.Drawing.Point(470, 373);
			this.btnNext.Name = "btnNext";
			this.btnNext.Size = new System.Drawing.Size(75, 21);
			this.btnNext.TabIndex = 5;
			this.btnNext.Text = "&Finish";
			this.btnNext.UseVisualStyleBackColor = true;
			this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
			// 
			// btnBack
			// 
			this.btnBack.Location = new System.Drawing.Point(390, 373);
			this.btnBack.Name = "btnBack";
			this.btnBack.Size = new System.Drawing.Size(75, 21);
			this.btnBack.TabIndex = 4;
			this.btnBack.Text = "< &Back";
			this.btnBack.UseVisualStyleBackColor = true;
			this.btnBack.Click += new System.EventHandler(this.btnBack_Click);
			// 
			// frmInstThird
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(629, 399);
			this.ControlBox = false;
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.btnNext);
			this.Controls.Add(this.btnBack);
			this.Controls.Add(this.grpFooter);
			this.Controls.Add(this.GBOptional);
			this.Controls.Add(this.grpHeader);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
			this.KeyPreview = true;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmInstThird";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Remote Client Install";
			this.Load += new System.EventHandler(this.frmInstThird_Load);
			this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmInstThird_KeyDown);
			this.grpHeader.ResumeLayout(false);
			this.grpHeader.PerformLayout();
			this.GBOptional.ResumeLayout(false);
			this.GBOptional.PerformLayout();
			this.ResumeLayout(false);

		}
	}
}
