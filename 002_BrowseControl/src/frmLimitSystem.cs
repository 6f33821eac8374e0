/*
 * Shown by the registration form when more computers are recorded than the licence being
 * registered covers (m_intNOL). It lists the computers from registration.AllComputerDetails, and
 * the user checks the ones to remove. Yes deletes the checked computers and answers
 * DialogResult.Yes only when no more than m_intNOL are left; registration goes on only then.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using BrowseControl.comn;
using FirebirdSql.Data.FirebirdClient;

namespace BrowseControl
{
    /// <summary>
    /// The dialog's answer comes from two places: btnNo carries DialogResult.No and is the
    /// CancelButton, so Cancel and Esc both close with No. btnYes has no DialogResult of its own,
    /// so Remove closes the form only when btnYes_Click sets Yes.
    /// </summary>
    public class frmLimitSystem : System.Windows.Forms.Form
    {
        /// <summary>
        /// Number of licences being registered; set by the caller before ShowDialog.
        /// </summary>
        public int m_intNOL = 0;
        private System.Windows.Forms.Label lblMessage;
        /// <summary>
        /// CheckBoxes is on because the checked items, not the selected ones, are what btnYes_Click
        /// deletes; each item's Tag holds the COMPUTER_ID string.
        /// </summary>
        private System.Windows.Forms.ListView lvwComputers;
        private System.Windows.Forms.ColumnHeader colAlias;
        private System.Windows.Forms.ColumnHeader colName;
        private System.Windows.Forms.ColumnHeader colStatus;
        private System.Windows.Forms.Button btnYes;
        private System.Windows.Forms.Button btnNo;
        private System.ComponentModel.IContainer components = null;

        public frmLimitSystem()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        private void InitializeComponent()
        {
            this.lblMessage = new System.Windows.Forms.Label();
            this.lvwComputers = new System.Windows.Forms.ListView();
            this.colAlias = new System.Windows.Forms.ColumnHeader();
            this.colName = new System.Windows.Forms.ColumnHeader();
            this.colStatus = new System.Windows.Forms.ColumnHeader();
            this.btnYes = new System.Windows.Forms.Button();
            this.btnNo = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblMessage
            // 
            this.lblMessage.Location = new System.Drawing.Point(8, 8);
            this.lblMessage.Name = "lblMessage";
            this.lblMessage.Size = new System.Drawing.Size(408, 44);
            this.lblMessage.TabIndex = 0;
            // 
            // lvwComputers
            // 
            this.lvwComputers.CheckBoxes = true;
            this.lvwComputers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] { this.colAlias, this.colName, this.colStatus });
            this.lvwComputers.FullRowSelect = true;
            this.lvwComputers.Location = new System.Drawing.Point(8, 56);
            this.lvwComputers.Name = "lvwComputers";
            this.lvwComputers.Size = new System.Drawing.Size(408, 232);
            this.lvwComputers.TabIndex = 1;
            this.lvwComputers.UseCompatibleStateImageBehavior = false;
            this.lvwComputers.View = System.Windows.Forms.View.Details;
            // 
            // colAlias
            // 
            this.colAlias.Text = "Alias";
            this.colAlias.Width = 130;
            // 
            // colName
            // 
            this.colName.Text = "Computer Name";
            this.colName.Width = 150;
            // 
            // colStatus
            // 
            this.colStatus.Text = "Status";
            this.colStatus.Width = 100;
            // 
            // btnYes
            // 
            this.btnYes.Location = new System.Drawing.Point(260, 296);
            this.btnYes.Name = "btnYes";
            this.btnYes.Size = new System.Drawing.Size(75, 23);
            this.btnYes.TabIndex = 2;
            this.btnYes.Text = "&Remove";
            this.btnYes.Click += new System.EventHandler(this.btnYes_Click);
            // 
            // btnNo
            // 
            this.btnNo.DialogResult = System.Windows.Forms.DialogResult.No;
            this.btnNo.Location = new System.Drawing.Point(341, 296);
            this.btnNo.Name = "btnNo";
            this.btnNo.Size = new System.Drawing.Size(75, 23);
            this.btnNo.TabIndex = 3;
            this.btnNo.Text = "&Cancel";
            // 
            // frmLimitSystem
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnNo;
            this.ClientSize = new System.Drawing.Size(424, 327);
            this.Controls.Add(this.lblMessage);
            this.Controls.Add(this.lvwComputers);
            this.Controls.Add(this.btnYes);
            this.Controls.Add(this.btnNo);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmLimitSystem";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Number of Licences";
            this.Load += new System.EventHandler(this.frmLimitSystem_Load);
            this.ResumeLayout(false);
        }
        #endregion

        /// <summary>
        /// The list is filled on Load rather than in the constructor, because the caller sets
        /// m_intNOL only after constructing the form, and the message text needs it.
        /// </summary>
        private void frmLimitSystem_Load(object sender, EventArgs e)
        {
            try
            {
                fillList();
            }
            catch (Exception ex)
            {
                // The log line is the HRESULT from Marshal.GetHRForException, the message, a
                // newline and the stack trace; the dialog stays open with whatever rows were added
                // before the failure.
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Lists every computer, with its COMPUTER_ID as the item's Tag. CONNECTION_STATUS 1 is a
        /// connected computer, as in the console tree.
        /// </summary>
        private void fillList()
        {
            // The reader is declared outside the try so that the finally block can still close it
            // when Read or a column lookup throws.
            FbDataReader objReader = null;
            try
            {
                // The list is cleared first, so a refill after a partial removal does not show
                // rows twice.
                lvwComputers.Items.Clear();
                objReader = config.g_objReg.AllComputerDetails();
                while (objReader.Read())
                {
                    ListViewItem objItem = new ListViewItem(objReader["ALIAS"].ToString());
                    objItem.SubItems.Add(objReader["COMPUTER_NAME"].ToString());
                    // Any status other than 1 shows "Not Connected"; a DBNull status makes
                    // Convert.ToInt32 throw, and the caller's catch handles it.
                    objItem.SubItems.Add(Convert.ToInt32(objReader["CONNECTION_STATUS"]) == 1 ? "Connected" : "Not Connected");
                    objItem.Tag = objReader["COMPUTER_ID"].ToString();
                    lvwComputers.Items.Add(objItem);
                }
                // The reader is closed and nulled on the normal path so that the finally block
                // skips it.
                objReader.Close();
                objReader = null;
                // For 7 listed computers and m_intNOL 5, the text asks for at least 2; once the
                // count is at or under the licences, the figure is zero or negative.
                lblMessage.Text = "There are " + lvwComputers.Items.Count + " computers, but the number of licences is " + m_intNOL + ". Select at least " + (lvwComputers.Items.Count - m_intNOL) + " computer(s) to remove, then click Remove.";
            }
            finally
            {
                if (objReader != null && !objReader.IsClosed)
                    objReader.Close();
            }
        }

        /// <summary>
        /// Deletes the checked computers and closes with Yes once no more than m_intNOL computers
        /// are recorded; otherwise the list is shown again.
        /// </summary>
        private void btnYes_Click(object sender, EventArgs e)
        {
            try
            {
                // This compares the unchecked rows with the licences. With 7 rows and 5 licences,
                // 1 checked leaves 6 > 5 and warns, while 2 checked leaves 5 and goes on; the
                // warning repeats the total shortfall, not what is still missing.
                if (lvwComputers.Items.Count - lvwComputers.CheckedItems.Count > m_intNOL)
                {
                    MessageBox.Show("Select at least " + (lvwComputers.Items.Count - m_intNOL) + " computer(s) to remove...!", config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }
                // Button2 makes No the default, so pressing Enter does not delete anything.
                if (MessageBox.Show("Are you sure you want to remove the selected computer(s)?", config.g_cSTRMSGTITLE, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes)
                    return;

                // The checked items are copied into an array before the first deletion, so the
                // loop runs over a fixed snapshot.
                ListViewItem[] arrItems = new ListViewItem[lvwComputers.CheckedItems.Count];
                lvwComputers.CheckedItems.CopyTo(arrItems, 0);
                foreach (ListViewItem objItem in arrItems)
                {
                    frmBrowseControl.objNode.ForcedDeleteSystem(objItem.Tag.ToString());
                }
                // The main console is refreshed only when it exists and is visible.
                if (config.g_frmBC != null && config.g_frmBC.Visible)
                {
                    frmBrowseControl.menuRefresh();
                }

                // The count is taken again from the database, not from the list, so the decision
                // follows what was actually deleted; if too many are still left, the list and
                // message are rebuilt and the dialog stays open.
                if (config.g_objReg.computerCount() <= m_intNOL)
                {
                    this.DialogResult = DialogResult.Yes;
                }
                else
                {
                    fillList();
                }
            }
            catch (Exception ex)
            {
                // A failure partway through leaves the earlier deletions in place and the dialog
                // open.
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
