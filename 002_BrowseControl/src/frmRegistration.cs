/*
 * Collects an organization name, a licence count and an activation code, and turns them into
 * either a full or an evaluation registration through the shared registration object in
 * comn.config. On load, the stored registration is read, decrypted and shown, and a stored full
 * registration is shown as a masked code. The Register button, the OK button and Enter in any text
 * box all run btnReg_Click. That method validates the input, checks the code with bcLic.ChkEval,
 * and asks frmLimitSystem for confirmation when more computers are counted than licensed. It then
 * stores the registration, updates the main window's status label and sends a REG message to a
 * connected console socket. The Register button's Enabled state doubles as the "nothing left to
 * save" flag that btnOk_Click reads.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

	namespace BrowseControl
	{

		public class frmRegistration : System.Windows.Forms.Form
		{

			#region " Variables "
			/// <summary>
			/// Decrypted DAYS_MORE value from the stored registration. It stays null when the
			/// reader returns no rows, so Load then clears the code box instead of masking it.
			/// </summary>
			string m_strNOD;
			/// <summary>
			/// Set by the caller before the form loads. When true, Load skips reading the stored
			/// registration and presets the licence count to "0", which btnReg_Click rejects until
			/// the user enters a real count.
			/// </summary>
			public bool m_blnRegAgain;
			#endregion
			#region " Windows Form Methods"

			public frmRegistration()
			{
				//This call is required by the Windows Form Designer.
				InitializeComponent();

				//Add any initialization after the InitializeComponent() call

			}
			#region Windows Form Designer generated code
			private void frmRegistration_Load(object sender, System.EventArgs e)
			{
				try
				{
					// The branches are chosen once per load. A stored DAYS_MORE of "9999" fills
					// the code box with asterisks. Any other value leaves the box empty for a new
					// code.
					if (!m_blnRegAgain)
					{
						GetRegDetails();
						if (m_strNOD == "9999")
						{
							this.txtCode1.Text = "****************************************";
						}
						else
						{
							this.txtCode1.Clear();
						}
					}
					else
					{
						this.txtNOL.Text = "0";
					}
					// textChange is attached only after the box has been filled, so the masked
					// text set above does not immediately clear itself.
					this.txtCode1.TextChanged += textChange;
				}
				catch (Exception ex)
				{
					comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
					System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
				}
			}

			private void btnReg_Click(System.Object sender, System.EventArgs e)
			{
				string sActKey = null;
				int iLimit = 0;
				int iEvalDay = 0;


				try
				{
					if (txtOrg.Text.Trim() == "")
					{
						System.Windows.Forms.MessageBox.Show("Enter organization name...!", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
						txtOrg.Focus();
						return;
					}
					// The message text lists characters, but the characters actually tested are
					// whatever g_anyOfOrg holds.
					if (txtOrg.Text.IndexOfAny(comn.config.g_anyOfOrg) != -1)
					{
						System.Windows.Forms.MessageBox.Show("Organization name contains characters which are not allowed...! Characters which are not allowed include `~!@#$%^*()=+[]{}\\|;:'<>?,\"", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
						txtOrg.Focus();
						return;
					}
					else if (txtNOL.Text.Trim() == "")
					{
						System.Windows.Forms.MessageBox.Show("Enter no: of Licences...!", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
						txtNOL.Focus();
						return;
					}
					// KeyPress allows only digits and MaxLength is 4, so typed values run from 0
					// to 9999. Pasted text with non-digits skips KeyPress, and Convert then throws
					// FormatException, which the catch below reports as a message box.
					iLimit = System.Convert.ToInt32(txtNOL.Text.Trim());
					if (iLimit == 0)
					{
						System.Windows.Forms.MessageBox.Show("No: of Licences should be greater than zero...!", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
						txtNOL.Focus();
						return;
					}
					else
					{
						if (txtCode1.Text == "")
						{
							System.Windows.Forms.MessageBox.Show("Invalid Activation Code...!", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
							return;
						}
						sActKey = txtCode1.Text.Trim();

						cls.bcLic bcLicense = new cls.bcLic();
						// The ChkEval result picks the branch. A value of 0 or less is rejected,
						// 9999 goes to the "Registered" branch, and any other positive value goes
						// to the evaluation branch as a day count. For example, 30 gives the
						// status "Evaluation Version (30 Days Left)".
						iEvalDay = System.Convert.ToInt32(bcLicense.ChkEval(comn.config.g_cLNGVAL, comn.config.g_cSTRBCUSER, txtOrg.Text.Trim(), iLimit, sActKey, comn.config.g_strVer));
						bcLicense = null;
						if (iEvalDay <= 0)
						{
							System.Windows.Forms.MessageBox.Show("Invalid Activation Code...! Please carefully enter the Organization, Number of Licenses and the Activation Code for registration.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
							txtOrg.Focus();
							return;
						}
						else if (iEvalDay == 9999)
						{
							// When more computers are recorded than licensed (for example 12
							// against 10), frmLimitSystem is shown with the limit. Only a
							// DialogResult of Yes lets registration go on; any other answer
							// returns with nothing stored.
							if (comn.config.g_objReg.computerCount() > iLimit)
							{
								comn.config.g_frmLmt = new frmLimitSystem();
								comn.config.g_frmLmt.m_intNOL = iLimit;
								if (comn.config.g_frmLmt.ShowDialog() != System.Windows.Forms.DialogResult.Yes)
								{
									comn.config.g_frmLmt = null;
									return;
								}
							}
							// A false result from UpdateReg is reported as a code that is already
							// applied, and the form stays open with Register still enabled.
							if (comn.config.g_objReg.UpdateReg(txtOrg.Text.Trim(), System.Convert.ToInt32(txtNOL.Text), sActKey, System.Convert.ToInt32(iEvalDay)))
							{
								updateStatusBar("Registered");
								System.Windows.Forms.MessageBox.Show("Congratulations...! You have successfully registered BrowseControl.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
								comn.config.g_blnRegFlag = true;
								if (comn.config.g_sktConsole != null && comn.config.g_sktConsole.Connected)
								{
									string sReply = null;
									// The REG keyword is framed by g_Chr on both sides, the same
									// framing used in the evaluation branch.
									sReply = comn.config.g_Chr + "REG" + comn.config.g_Chr;
									comn.func.Send(comn.config.g_sktConsole, sReply);
								}
							}
							else
							{
								System.Windows.Forms.MessageBox.Show("Activation Code is already applied...!", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
								txtOrg.Focus();
								return;
							}
						}
						else
						{
							if (comn.config.g_objReg.computerCount() > iLimit)
							{
								comn.config.g_frmLmt = new frmLimitSystem();
								comn.config.g_frmLmt.m_intNOL = iLimit;
								if (comn.config.g_frmLmt.ShowDialog() != System.Windows.Forms.DialogResult.Yes)
								{
									comn.config.g_frmLmt = null;
									return;
								}
							}
							// Refuses an evaluation code when the stored day count already equals
							// 9999, the value the "Registered" branch passes to UpdateReg.
							if (comn.config.g_objReg.evaldbDay() != 9999)
							{
								if (comn.config.g_objReg.UpdateReg(txtOrg.Text.Trim(), System.Convert.ToInt32(txtNOL.Text.Trim()), sActKey, iEvalDay))
								{
									updateStatusBar("Evaluation Version (" + iEvalDay + " Days Left)");
									System.Windows.Forms.MessageBox.Show("You have successfully registered an evaluation version of BrowseControl. Your evaluation will expire in " + System.Convert.ToString(iEvalDay) + " days from the date of installation.", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
									// Clearing the code fires txtCode1_TextChanged, which
									// re-enables Register. That is why Register is disabled only
									// after both branches finish.
									txtCode1.Text = "";
									comn.config.g_blnRegFlag = true;
									if (comn.config.g_sktConsole != null && comn.config.g_sktConsole.Connected)
									{
										string sReply = null;
										sReply = comn.config.g_Chr + "REG" + comn.config.g_Chr;
										comn.func.Send(comn.config.g_sktConsole, sReply);
									}
								}
								else
								{
									System.Windows.Forms.MessageBox.Show("Activation Code is already applied...!", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
									txtOrg.Focus();
									return;
								}
							}
							else
							{
								System.Windows.Forms.MessageBox.Show("Current version is already registered. It cannot be converted into an evaluation version...!", comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
								txtOrg.Focus();
								return;
							}
						}
						// Reached only after a successful store. The disabled button tells
						// btnOk_Click that the form may close, and any later edit to a field
						// re-enables it.
						btnReg.Enabled = false;
						btnOk.Focus();
					}
				}
				catch (Exception ex)
				{
					comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
					System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
				}
			}

			/// <summary>
			/// Writes the text to the main window's statusUnreg label and does nothing when that
			/// window is not open. Errors are logged and then rethrown so the calling handler's
			/// catch shows them.
			/// </summary>
			private void updateStatusBar(string strUpdate)
			{
				try
				{
					if (comn.config.g_frmBC != null)
					{
						comn.config.g_frmBC.statusUnreg.Text = strUpdate;
					}
				}
				catch (Exception ex)
				{
					comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
					throw ex;
				}
			}

			/// <summary>
			/// Runs registration first if it is still pending, then closes only when Register ended
			/// up disabled. A failed validation leaves the button enabled, so the dialog stays open
			/// for correction.
			/// </summary>
			private void btnOk_Click(System.Object sender, System.EventArgs e)
			{
				if (btnReg.Enabled == true)
				{
					btnReg_Click(sender, e);
				}
				if (btnReg.Enabled == false)
				{
					this.Close();
				}
			}

			/// <summary>
			/// Copies the stored registration into the form. With several rows, the last row read
			/// wins. NO_OF_LICENCES and DAYS_MORE are stored encrypted and are decrypted through
			/// cls.crypto before use.
			/// </summary>
			private void GetRegDetails()
			{
				FirebirdSql.Data.FirebirdClient.FbDataReader objRegDetails = null;
				string sNOL = null;
				string sNOD = null;

				try
				{
					objRegDetails = comn.config.g_objReg.getReg();
					while (objRegDetails.Read())
					{
						this.txtOrg.Text = objRegDetails["ORGANIZATION"].ToString();
						sNOL = objRegDetails["NO_OF_LICENCES"].ToString();
						sNOD = objRegDetails["DAYS_MORE"].ToString();
						this.txtNOL.Text = cls.crypto.DecryptString(sNOL);
						m_strNOD = cls.crypto.DecryptString(sNOD);
					}
                    objRegDetails.Close();
                    // Setting txtOrg and txtNOL above fires their TextChanged handlers, which
                    // enable Register. Disabling it here, after the loop, makes the loaded data
                    // count as already saved.
                    this.btnReg.Enabled = false;
				}
				catch (Exception ex)
				{
					// Closes the reader on failure before rethrowing, so the exception reaches
					// Load's catch without leaving the reader open.
					if (objRegDetails != null)
					{
						if (!objRegDetails.IsClosed)
						{
							objRegDetails.Close();
						}
						objRegDetails = null;
					}
					comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
					throw ex;
				}
				finally
				{
					objRegDetails = null;
				}
			}

			/// <summary>
			/// KeyPress rejects '*', so an asterisk can only come from the masked code. When the
			/// user types into the masked box, the whole text is cleared. That Clear fires this
			/// handler again with empty text, which then enables Register.
			/// </summary>
			private void textChange(System.Object sender, System.EventArgs e)
			{
				if (txtCode1.Text.IndexOf("*") != -1)
				{
					txtCode1.Clear();
				}
				else
				{
					this.btnReg.Enabled = true;
				}
			}

			private void frmRegistration_FormClosed(object sender, System.Windows.Forms.FormClosedEventArgs e)
			{
				// Releases the shared reference in comn.config so it does not point at a closed
				// form.
				comn.config.g_frmReg = null;
			}

			private void txtOrg_TextChanged(System.Object sender, System.EventArgs e)
			{
				this.btnReg.Enabled = true;
			}

			private void txtNOL_TextChanged(System.Object sender, System.EventArgs e)
			{
				this.btnReg.Enabled = true;
			}

			private void txtCode1_TextChanged(System.Object sender, System.EventArgs e)
			{
				this.btnReg.Enabled = true;
			}

			private void txtNOL_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
			{
				System.EventArgs ae = null;

				try
				{
					// Enter runs registration directly, passing null EventArgs, which btnReg_Click
					// never reads. Handled stops the key from reaching the box.
					if (e.KeyChar == '\r')
					{
						e.Handled = true;
						btnReg_Click(sender, ae);
					}
					else if (char.IsDigit(e.KeyChar) || char.IsControl(e.KeyChar))
					{
						e.Handled = false;
					}
					else
					{
						e.Handled = true;
					}
				}
				catch (Exception ex)
				{
					comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
					System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
				}
			}

			private void txtOrg_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
			{
				System.EventArgs ae = null;

				try
				{
					if (e.KeyChar == '\r')
					{
						e.Handled = true;
						btnReg_Click(sender, ae);
					}
					else if (e.KeyChar.ToString() == "'")
					{
						e.Handled = true;
					}
				}
				catch (Exception ex)
				{
					comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
					System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
				}
			}

			private void txtCode1_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
			{
				System.EventArgs ae = null;

				try
				{
					if (e.KeyChar == '\r')
					{
						e.Handled = true;
						btnReg_Click(sender, ae);
					}
					else if (char.IsControl(e.KeyChar))
					{
						e.Handled = false;
					}
					else if (char.IsLetterOrDigit(e.KeyChar))
					{
						e.Handled = false;
					}
					else
					{
						e.Handled = true;
					}
				}
				catch (Exception ex)
				{
					comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
					System.Windows.Forms.MessageBox.Show(ex.Message, comn.config.g_cSTRMSGTITLE, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
				}
			}

			private void frmRegistration_FormClosing(System.Object sender, System.Windows.Forms.FormClosingEventArgs e)
			{
			}

			private void frmRegistration_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
			{
				// Works from any control because the form sets KeyPreview to true.
				if (e.KeyCode == System.Windows.Forms.Keys.Escape)
				{
					this.Close();
				}
			}

			private void txtOrg_KeyDown(System.Object sender, System.Windows.Forms.KeyEventArgs e)
			{
				// Ctrl+A is handled here so it selects all the text in the box.
				if (e.Control == true & e.KeyCode == System.Windows.Forms.Keys.A)
				{
					e.Handled = true;
					txtOrg.SelectAll();
				}
			}

			private void txtNOL_KeyDown(System.Object sender, System.Windows.Forms.KeyEventArgs e)
			{
				if (e.Control == true & e.KeyCode == System.Windows.Forms.Keys.A)
				{
					e.Handled = true;
					txtNOL.SelectAll();
				}
			}

			private void txtCode1_KeyDown(System.Object sender, System.Windows.Forms.KeyEventArgs e)
			{
				if (e.Control == true & e.KeyCode == System.Windows.Forms.Keys.A)
				{
					e.Handled = true;
					txtCode1.SelectAll();
				}
			}

			private void btnCancel_Click(System.Object sender, System.EventArgs e)
			{
				this.Close();
			}

			private void txtCode1_MouseDown(System.Object sender, System.Windows.Forms.MouseEventArgs e)
			{
				// Clicking a masked code removes the asterisks so a new code can be typed. The
				// Clear also enables Register through the TextChanged handlers.
				if (txtCode1.Text.IndexOf("*") != -1)
				{
					txtCode1.Clear();
				}
			}
			private System.Windows.Forms.GroupBox GBregInfo;
			private System.Windows.Forms.TextBox txtCode1;
			private System.Windows.Forms.TextBox txtNOL;
			private System.Windows.Forms.TextBox txtOrg;
			private System.Windows.Forms.Label lblActivationCode;
			private System.Windows.Forms.Label lblNOL;
			private System.Windows.Forms.Label lblOrganization;
			private System.Windows.Forms.Button btnOk;
			private System.Windows.Forms.Button btnCancel;
			private System.Windows.Forms.Button btnReg;
			private System.Windows.Forms.PictureBox PBRegistration;
			private System.Windows.Forms.Label lblReg;
			#region "Dispose"
			/// <summary>
			/// Disposes the components container when one exists, then lets the base form release
			/// its controls.
			/// </summary>
			protected override void Dispose(bool disposing)
			{
				if (disposing)
				{
					if (components != null)
					{
						components.Dispose();
					}
				}
				base.Dispose(disposing);
			}
			#endregion

			/// <summary>
			/// Never assigned in InitializeComponent, so it stays null and Dispose skips it.
			/// </summary>
			private System.ComponentModel.IContainer components;
			//NOTE: The following procedure is required by the Windows Form Designer
			//It can be modified using the Windows Form Designer.  
			//Do not modify it using the code editor.
			private void InitializeComponent()
			{
				System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmRegistration));
				this.GBregInfo = new System.Windows.Forms.GroupBox();
				this.txtCode1 = new System.Windows.Forms.TextBox();
				this.txtNOL = new System.Windows.Forms.TextBox();
				this.txtOrg = new System.Windows.Forms.TextBox();
				this.lblActivationCode = new System.Windows.Forms.Label();
				this.lblNOL = new System.Windows.Forms.Label();
				this.lblOrganization = new System.Windows.Forms.Label();
				this.btnOk = new System.Windows.Forms.Button();
				this.btnCancel = new System.Windows.Forms.Button();
				this.btnReg = new System.Windows.Forms.Button();
				this.lblReg = new System.Windows.Forms.Label();
				this.PBRegistration = new System.Windows.Forms.PictureBox();
				this.GBregInfo.SuspendLayout();
				((System.ComponentModel.ISupportInitialize)this.PBRegistration).BeginInit();
				this.SuspendLayout();
				// 
				// GBregInfo
				// 
				this.GBregInfo.Controls.Add(this.txtCode1);
				this.GBregInfo.Controls.Add(this.txtNOL);
				this.GBregInfo.Controls.Add(this.txtOrg);
				this.GBregInfo.Controls.Add(this.lblActivationCode);
				this.GBregInfo.Controls.Add(this.lblNOL);
				this.GBregInfo.Controls.Add(this.lblOrganization);
				this.GBregInfo.FlatStyle = System.Windows.Forms.FlatStyle.System;
				this.GBregInfo.Location = new System.Drawing.Point(8, 47);
				this.GBregInfo.Name = "GBregInfo";
				this.GBregInfo.Size = new System.Drawing.Size(360, 120);
				this.GBregInfo.TabIndex = 0;
				this.GBregInfo.TabStop = false;
				this.GBregInfo.Text = "Registration";
				// 
				// txtCode1
				// 
				this.txtCode1.Location = new System.Drawing.Point(104, 88);
				this.txtCode1.MaxLength = 36;
				this.txtCode1.Name = "txtCode1";
				this.txtCode1.Size = new System.Drawing.Size(246, 20);
				this.txtCode1.TabIndex = 3;
				this.txtCode1.TextChanged += new System.EventHandler(this.txtCode1_TextChanged);
				this.txtCode1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtCode1_KeyDown);
				this.txtCode1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.txtCode1_MouseDown);
				this.txtCode1.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtCode1_KeyPress);
				// 
				// txtNOL
				// 
				this.txtNOL.Location = new System.Drawing.Point(104, 56);
				this.txtNOL.MaxLength = 4;
				this.txtNOL.Name = "txtNOL";
				this.txtNOL.Size = new System.Drawing.Size(80, 20);
				this.txtNOL.TabIndex = 2;
				this.txtNOL.TextChanged += new System.EventHandler(this.txtNOL_TextChanged);
				this.txtNOL.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtNOL_KeyDown);
				this.txtNOL.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtNOL_KeyPress);
				// 
				// txtOrg
				// 
				this.txtOrg.Location = new System.Drawing.Point(104, 24);
				this.txtOrg.MaxLength = 50;
				this.txtOrg.Name = "txtOrg";
				this.txtOrg.Size = new System.Drawing.Size(244, 20);
				this.txtOrg.TabIndex = 1;
				this.txtOrg.TextChanged += new System.EventHandler(this.txtOrg_TextChanged);
				this.txtOrg.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtOrg_KeyDown);
				this.txtOrg.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtOrg_KeyPress);
				// 
				// lblActivationCode
				// 
				this.lblActivationCode.FlatStyle = System.Windows.Forms.FlatStyle.System;
				this.lblActivationCode.Location = new System.Drawing.Point(8, 88);
				this.lblActivationCode.Name = "lblActivationCode";
				this.lblActivationCode.Size = new System.Drawing.Size(88, 23);
				this.lblActivationCode.TabIndex = 5;
				this.lblActivationCode.Text = "Activation Code";
				// 
				// lblNOL
				// 
				this.lblNOL.FlatStyle = System.Windows.Forms.FlatStyle.System;
				this.lblNOL.Location = new System.Drawing.Point(8, 56);
				this.lblNOL.Name = "lblNOL";
				this.lblNOL.Size = new System.Drawing.Size(88, 23);
				this.lblNOL.TabIndex = 3;
				this.lblNOL.Text = "No of Licences";
				// 
				// lblOrganization
				// 
				this.lblOrganization.FlatStyle = System.Windows.Forms.FlatStyle.System;
				this.lblOrganization.Location = new System.Drawing.Point(8, 24);
				this.lblOrganization.Name = "lblOrganization";
				this.lblOrganization.Size = new System.Drawing.Size(72, 16);
				this.lblOrganization.TabIndex = 1;
				this.lblOrganization.Text = "Organization";
				// 
				// btnOk
				// 
				this.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System;
				this.btnOk.Location = new System.Drawing.Point(134, 174);
				this.btnOk.Name = "btnOk";
				this.btnOk.Size = new System.Drawing.Size(75, 20);
				this.btnOk.TabIndex = 4;
				this.btnOk.Text = "&OK";
				this.btnOk.UseVisualStyleBackColor = true;
				this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
				// 
				// btnCancel
				// 
				this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
				this.btnCancel.Location = new System.Drawing.Point(214, 174);
				this.btnCancel.Name = "btnCancel";
				this.btnCancel.Size = new System.Drawing.Size(75, 20);
				this.btnCancel.TabIndex = 5;
				this.btnCancel.Text = "&Cancel";
				this.btnCancel.UseVisualStyleBackColor = true;
				this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
				// 
				// btnReg
				// 
				this.btnReg.Enabled = false;
				this.btnReg.FlatStyle = System.Windows.Forms.FlatStyle.System;
				this.btnReg.Location = new System.Drawing.Point(293, 174);
				this.btnReg.Name = "btnReg";
				this.btnReg.Size = new System.Drawing.Size(75, 20);
				this.btnReg.TabIndex = 6;
				this.btnReg.Text = "&Register";
				this.btnReg.UseVisualStyleBackColor = true;
				this.btnReg.Click += new System.EventHandler(this.btnReg_Click);
				// 
				// lblReg
				// 
				this.lblReg.FlatStyle = System.Windows.Forms.FlatStyle.System;
				this.lblReg.Location = new System.Drawing.Point(55, 16);
				this.lblReg.Name = "lblReg";
				this.lblReg.RightToLeft = System.Windows.Forms.RightToLeft.No;
				this.lblReg.Size = new System.Drawing.Size(192, 20);
				this.lblReg.TabIndex = 14;
				this.lblReg.Text = "Please enter registration information.";
				// 
				// PBRegistration
				// 
				this.PBRegistration.Image = global::BrowseControl.Properties.Resources.license32;
				this.PBRegistration.Location = new System.Drawing.Point(7, 0);
				this.PBRegistration.Name = "PBRegistration";
				this.PBRegistration.Size = new System.Drawing.Size(51, 49);
				this.PBRegistration.TabIndex = 6;
				this.PBRegistration.TabStop = false;
				// 
				// frmRegistration
				// 
				this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
				this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
				this.ClientSize = new System.Drawing.Size(372, 198);
				this.Controls.Add(this.GBregInfo);
				this.Controls.Add(this.lblReg);
				this.Controls.Add(this.PBRegistration);
				this.Controls.Add(this.btnOk);
				this.Controls.Add(this.btnCancel);
				this.Controls.Add(this.btnReg);
				this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
				this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
				this.KeyPreview = true;
				this.MaximizeBox = false;
				this.MinimizeBox = false;
				this.Name = "frmRegistration";
				this.ShowInTaskbar = false;
				this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
				this.Text = "Registration";
				this.Load += new System.EventHandler(this.frmRegistration_Load);
				this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.frmRegistration_FormClosed);
				this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmRegistration_FormClosing);
				this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.frmRegistration_KeyDown);
				this.GBregInfo.ResumeLayout(false);
				this.GBregInfo.PerformLayout();
				((System.ComponentModel.ISupportInitialize)this.PBRegistration).EndInit();
				this.ResumeLayout(false);
			}
			#endregion
			#endregion
		}

	}
