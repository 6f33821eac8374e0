/*
 * Shows a borderless tip box whose heading, text and numbering depend on which console form owns
 * it, and closes when any part of it is clicked or Escape is pressed. The constructor builds the
 * controls at fixed designer sizes. Load then compares Owner with the form references kept in
 * comn.config and fills the three labels for the one that matches. It also grows or shrinks the
 * labels, the group box and the form by about the same step so they stay aligned. Every closing
 * path ends with comn.config.g_frmHelpform set to null, either in closeForm or in FormClosed.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using FirebirdSql.Data.FirebirdClient; 


namespace BrowseControl
{
	public class frmHelp : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label lblHelpTitle;
		private System.Windows.Forms.Label lblHelp;
        /// <summary>
        /// An 8-pixel-wide column to the left of lblHelp that holds the item numbers; the line
        /// breaks and spacing in its strings put each number beside its sentence, so edit it
        /// together with lblHelp's text.
        /// </summary>
        private System.Windows.Forms.Label lblSno;
        /// <summary>
        /// Placed at y = -6 so its top border sits above the form's edge; its height is kept in
        /// step with the form's height in every branch of Load.
        /// </summary>
        private System.Windows.Forms.GroupBox GBHelp;
		private System.ComponentModel.IContainer components;

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.lblHelpTitle = new System.Windows.Forms.Label();
            this.lblHelp = new System.Windows.Forms.Label();
            this.lblSno = new System.Windows.Forms.Label();
            this.GBHelp = new System.Windows.Forms.GroupBox();
            this.GBHelp.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblHelpTitle
            // 
            this.lblHelpTitle.BackColor = System.Drawing.SystemColors.Info;
            this.lblHelpTitle.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblHelpTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblHelpTitle.ForeColor = System.Drawing.Color.Brown;
            this.lblHelpTitle.Location = new System.Drawing.Point(8, 16);
            this.lblHelpTitle.Name = "lblHelpTitle";
            this.lblHelpTitle.Size = new System.Drawing.Size(328, 23);
            this.lblHelpTitle.TabIndex = 3;
            this.lblHelpTitle.Click += new System.EventHandler(this.lblHelpTitle_Click);
            // 
            // lblHelp
            // 
            this.lblHelp.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblHelp.Location = new System.Drawing.Point(24, 40);
            this.lblHelp.Name = "lblHelp";
            this.lblHelp.Size = new System.Drawing.Size(312, 56);
            this.lblHelp.TabIndex = 4;
            this.lblHelp.Click += new System.EventHandler(this.lblHelp_Click);
            // 
            // lblSno
            // 
            this.lblSno.BackColor = System.Drawing.SystemColors.Info;
            this.lblSno.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.lblSno.Location = new System.Drawing.Point(8, 40);
            this.lblSno.Name = "lblSno";
            this.lblSno.Size = new System.Drawing.Size(8, 40);
            this.lblSno.TabIndex = 5;
            this.lblSno.Click += new System.EventHandler(this.lblSno_Click);
            // 
            // GBHelp
            // 
            this.GBHelp.Controls.Add(this.lblSno);
            this.GBHelp.Controls.Add(this.lblHelp);
            this.GBHelp.Controls.Add(this.lblHelpTitle);
            this.GBHelp.Location = new System.Drawing.Point(0, -6);
            this.GBHelp.Name = "GBHelp";
            this.GBHelp.Size = new System.Drawing.Size(343, 101);
            this.GBHelp.TabIndex = 0;
            this.GBHelp.TabStop = false;
            this.GBHelp.Enter += new System.EventHandler(this.GBHelp_Enter);
            this.GBHelp.MouseCaptureChanged += new System.EventHandler(this.GBHelp_MouseCaptureChanged);
            // 
            // frmHelp
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.BackColor = System.Drawing.SystemColors.Info;
            this.ClientSize = new System.Drawing.Size(343, 95);
            this.Controls.Add(this.GBHelp);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmHelp";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Text = "frmHelp";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmHelp_FormClosed);
            this.Click += new System.EventHandler(this.frmHelp_Click);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmHelp_KeyDown);
            this.Load += new System.EventHandler(this.frmHelp_Load);
            this.GBHelp.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Controls start at their designer sizes; text and final heights are only set in Load,
		/// once Owner is known.
		/// </summary>
		public frmHelp()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		/// <summary>
		/// Owner must be set before the form is shown; if it matches none of the config references,
		/// every label stays blank at its designer size.
		/// </summary>
		private void frmHelp_Load(object sender, System.EventArgs e)
		{
			try
			{
                 // Four sentences need more room: lblHelp goes from 56 to 111, lblSno from 40 to
                 // 95, GBHelp from 101 to 156, and the borderless form from 95 to 150, which keeps
                 // the group box bottom (-6 + 156) level with the form's bottom edge.
                 if (this.Owner == comn.config.g_frmApp)
                 {
                     lblHelpTitle.Text     = " Tips for Adding New Applications";
                     lblHelp.Text          = "Use 'Browse' button to choose the Application." + "'OR' " + "Enter the Original File name of the application."
                                             + System.Environment.NewLine + "To locate the Original File name, right click on the exe file and select Properties."
                                             + System.Environment.NewLine + "Select the Version tab and click on Original File name in the Item Name box."
                                             + System.Environment.NewLine + "The value of the Original File name is located in the adjacent Value box.";
                     lblSno.Text           = "1. " + System.Environment.NewLine + "2. " + System.Environment.NewLine + "3. " + System.Environment.NewLine + "4.";
                     lblHelp.Height        += 55;
                     lblSno.Height         += 55;
                     GBHelp.Height         += 55;
                     this.Height           += 55;

                 }
                 else if (this.Owner == comn.config.g_frmURL)
                 {
                     lblHelpTitle.Text     = "Tips for Adding New URLs";
                     lblHelp.Text          = "Enter the domain name or IP Address in the URL field." + System.Environment.NewLine + "eg: www.sample-site.example" + System.Environment.NewLine + "Do not enter http:// prefix for URLs.";
                     lblSno.Text           = "1. " + System.Environment.NewLine + "2.";

                     // The custom list adds a sentence about its limit and one more number, so
                     // every element grows by about 10 pixels.
                     if (comn.config.g_frmURL.blnCustom == true)
                     {
                         lblSno.Text        = "1. " + System.Environment.NewLine + "2. 3.";
                         lblHelp.Text       += System.Environment.NewLine + "Maximum number of URLs which can be added to the Custom Allowed List is 50, for one schedule";
                         lblHelp.Height     += 10;
                         lblSno.Height      += 10;
                         GBHelp.Height      += 11;
                         this.Height        += 10;
                     }
                 }
                 else if (this.Owner == comn.config.g_frmUser)
                 {
                     lblHelpTitle.Text     = "Tips for Managing Operator";
                     lblHelp.Text          = "Click on 'Operator Permissions' button to set permissions for an operator."
                                             + System.Environment.NewLine + "Add at least one Administrator to enable the password security for the console."
                                             + System.Environment.NewLine + "Operator's role cannot be changed later."
                                             + System.Environment.NewLine + "Add at least one operator to access 'Operator Permissions'.";
                     lblSno.Text           = "1. " + System.Environment.NewLine + "2. " + System.Environment.NewLine + "3. 4.";
                     lblHelp.Height        += 10;
                     lblSno.Height         += 25;
                     GBHelp.Height         += 10;
                     this.Height           += 10;
                 }
                 else if (this.Owner == comn.config.g_frmDomainOp)
                 {
                     lblHelpTitle.Text     = "Tips for Importing Operators";
                     lblHelp.Text          = "Default Operator password will be the operator name in small case(retrieves first 15 characters).";
                     lblSno.Text           = "1. ";
                     // A single sentence needs less room, so everything shrinks, for example the
                     // form from 95 to 85.
                     lblHelp.Height        -= 10;
                     lblSno.Height         -= 5;
                     GBHelp.Height         -= 10;
                     this.Height           -= 10;
                 }
                 else if (this.Owner == comn.config.g_frmC)
                 {
                     // Two sentences fit the designer sizes, so no height changes.
                     lblHelpTitle.Text     = "Tips for Copying Settings";
                     lblHelp.Text          = "Select the source group, destination group(s) and the settings to copy." + System.Environment.NewLine + "Click on 'Copy' button, the selected settings of the source group will be applied to the destination group(s).";
                     lblSno.Text           = "1." + System.Environment.NewLine + "2.";
                 }
                 else if (this.Owner == comn.config.g_frmOp)
                 {
                     lblHelpTitle.Text     = "Tips for Operator Permissions";
                     lblHelp.Text          = "The selected operations will apply to all child groups within a group." +System.Environment.NewLine + "Only main level groups will be shown under operator accessible groups.";
                     lblSno.Text           = "1." + System.Environment.NewLine + "2.";
                 }
                 else if (this.Owner == comn.config.g_frmSched)
                 {
                     // A value of 1 gives the internet scheduler tips and 2 gives the application
                     // scheduler tips; any other value leaves the labels blank.
                     if (comn.config.g_frmSched.m_intSchFor == 1)
                     {
                         lblHelpTitle.Text     = "Tips for Internet Scheduler";
                         lblHelp.Text          = "Internet will be available only during scheduled periods." 
                                                    + System.Environment.NewLine + "Disabling the internet scheduler will switch back to the previous internet setting."
                                                    + System.Environment.NewLine + "For Schedule Type,"
                                                    + System.Environment.NewLine + "a. Internet ON - Gives internet access to all sites other than those in blocked list, during the scheduled period."
                                                    + System.Environment.NewLine + "b. Custom Allowed List ON - Gives internet acess to sites added in Custom Allowed List and Allowed List during the scheduled period."
                                                    + System.Environment.NewLine + "Ensure that the 'Enabled URL Filter' is selected in the 'URL Filter' screen, to use the Custom Allowed List"
                                                    + System.Environment.NewLine + "Custom Allowed List will work even if the URL was already added into Blocked List.";
                         lblSno.Text           = "1. 2.  3.            4.   5.";
                         // Seven lines of text: lblHelp goes from 56 to 156 and the form from 95
                         // to 195, while GBHelp reaches 202 so its bottom lands near the form's
                         // edge.
                         lblHelp.Height        += 100;
                         lblSno.Height         += 102;
                         GBHelp.Height         += 101;
                         this.Height           += 100;
                     }
                     else if (comn.config.g_frmSched.m_intSchFor == 2)
                     {
                         lblHelpTitle.Text = "Tips for AppBlocker Scheduler";
                         lblHelp.Text = "Blocked Applications will be accessible during the scheduled periods while scheduler is enabled."
                                                    + System.Environment.NewLine + "Disabling the application scheduler will not give access to blocked applications in scheduled periods also.";
                         lblSno.Text = "1." + System.Environment.NewLine + "2.";
                     }
                 }
                 else if (this.Owner == comn.config.g_frmSett)
                 {
                     lblHelpTitle.Text     = "Tips for Filter Options";
                     lblHelp.Text          = "'Disable image filtering' will speed up browsing."
                                                + System.Environment.NewLine + "Downloads such as .exe files can be blocked irrespective of the Internet settings."
                                                + System.Environment.NewLine + "All ports except the HTTP filter can be blocked irrespective of the Internet settings.";
                     lblSno.Text           = "1. 2." + System.Environment.NewLine + "3.";
                     lblHelp.Height        += 10;
                     lblSno.Height         += 10;
                     GBHelp.Height         += 10;
                     this.Height           += 10;
                 }
                 else if(this.Owner==comn.config.g_frmShtSched )
                 {
                     lblHelpTitle.Text     = "Tips for Shutdown Scheduler";
                     lblHelp.Text          = "Shutdown/Boot of client computers can be scheduled."
                                                + System.Environment.NewLine + "The specified operation will be performed at the specified time.";
                     lblSno.Text           = "1." + System.Environment.NewLine + "2.";
                 }
			}
			catch(Exception error)
			{
				// Logs the HRESULT, the message and the stack trace, then reports the message; the
				// form still opens with whatever text was set before the failure.
				comn.clsLogToFile.WriteFile( Marshal.GetHRForException(error)+ ": "+error.Message+System.Environment.NewLine+error.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError,true);
				MessageBox.Show( error.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation );
			}
		}
		/// <summary>
		/// Shared by all click handlers so that closing and clearing the global reference happen
		/// together; a failure is logged and shown rather than thrown from the event.
		/// </summary>
		private void closeForm()
		{
			try
			{
                Close();
				comn.config.g_frmHelpform	=	null;
			}
			catch(Exception error)
			{
				comn.clsLogToFile.WriteFile( Marshal.GetHRForException( error )+ ": "+error.Message+System.Environment.NewLine+error.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError,true );
				MessageBox.Show( error.Message, comn.config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation );
			}
		}
		private void frmHelp_Click(object sender, System.EventArgs e)
		{
			closeForm();
		}
		/// <summary>
		/// KeyPreview is on, so the form gets Escape even when a child control has focus; this path
		/// skips closeForm and relies on FormClosed to clear the reference.
		/// </summary>
		private void frmHelp_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			if(e.KeyCode == Keys.Escape)
			{
				this.Close();
			}

		}
		private void lblHelpTitle_Click(object sender, System.EventArgs e)
		{
			closeForm();
		}
		private void lblHelp_Click(object sender, System.EventArgs e)
		{
			closeForm();
		}
		private void lblSno_Click(object sender, System.EventArgs e)
		{
			closeForm();
		}
		/// <summary>
		/// Capture changes when a mouse press on the group box frame starts or ends, so a click on
		/// the frame closes the tip just as clicks on the labels do.
		/// </summary>
		private void GBHelp_MouseCaptureChanged(object sender, System.EventArgs e)
		{
			closeForm();
		}
        /// <summary>
        /// Runs on every close, including Escape, so g_frmHelpform is null afterwards whichever
        /// path closed the form.
        /// </summary>
        private void frmHelp_FormClosed(object sender, FormClosedEventArgs e)
        {
            comn.config.g_frmHelpform = null;
        }

        private void GBHelp_Enter(object sender, EventArgs e)
        {

        }
	}
}
