/*
 * Shows the system information that a client sent in reply to GSI: func.getGSI creates the form,
 * appends the computer's name to the caption, adds one property/value row per item to lvwGSI and
 * shows it modally.
 */
using System;
using System.Windows.Forms;

namespace BrowseControl
{
    public class frmGSI : System.Windows.Forms.Form
    {
        /// <summary>
        /// Public so that the code creating the form can add rows. In Details view each item's text
        /// fills the Property column and its first subitem fills the Value column.
        /// </summary>
        public System.Windows.Forms.ListView lvwGSI;
        private System.Windows.Forms.ColumnHeader colProperty;
        private System.Windows.Forms.ColumnHeader colValue;
        /// <summary>
        /// This button is both AcceptButton and CancelButton and carries DialogResult.Cancel, so
        /// Enter, Escape or a click all close a ShowDialog call with Cancel.
        /// </summary>
        private System.Windows.Forms.Button btnClose;
        private System.ComponentModel.IContainer components = null;

        public frmGSI()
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
        /// <summary>
        /// The anchors let the list stretch with the form while the button stays at the
        /// bottom-right corner.
        /// </summary>
        private void InitializeComponent()
        {
            this.lvwGSI = new System.Windows.Forms.ListView();
            this.colProperty = new System.Windows.Forms.ColumnHeader();
            this.colValue = new System.Windows.Forms.ColumnHeader();
            this.btnClose = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lvwGSI
            // 
            this.lvwGSI.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
            this.lvwGSI.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] { this.colProperty, this.colValue });
            this.lvwGSI.FullRowSelect = true;
            this.lvwGSI.GridLines = true;
            this.lvwGSI.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.lvwGSI.Location = new System.Drawing.Point(8, 8);
            this.lvwGSI.MultiSelect = false;
            this.lvwGSI.Name = "lvwGSI";
            this.lvwGSI.Size = new System.Drawing.Size(456, 392);
            this.lvwGSI.TabIndex = 0;
            this.lvwGSI.UseCompatibleStateImageBehavior = false;
            this.lvwGSI.View = System.Windows.Forms.View.Details;
            // 
            // colProperty
            // 
            this.colProperty.Text = "Property";
            this.colProperty.Width = 170;
            // 
            // colValue
            // 
            this.colValue.Text = "Value";
            this.colValue.Width = 260;
            // 
            // btnClose
            // 
            this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Location = new System.Drawing.Point(389, 408);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 1;
            this.btnClose.Text = "&Close";
            // 
            // frmGSI
            // 
            this.AcceptButton = this.btnClose;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(472, 439);
            this.Controls.Add(this.lvwGSI);
            this.Controls.Add(this.btnClose);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmGSI";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "System Information";
            this.ResumeLayout(false);
        }
        #endregion
    }
}
