/*
 * Appends lines to a log file beside the executable and rolls it over into a single backup file
 * once it grows past 5 MB. WriteFile checks for rollover, adds a type prefix and an optional
 * timestamp, then appends the line. logOpen and logClose write a fixed set of header and footer
 * lines through WriteFile, so each session's entries sit between matching markers.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace BrowseControl.comn
{
	public static class clsLogToFile
	{
		/// <summary>
		/// Both paths are fixed when the class is first used. StartupPath is the folder of the
		/// running executable.
		/// </summary>
		private static string m_strFilePath = Application.StartupPath + "\\BCCon.log";
		private static string m_strBackupfilePath = Application.StartupPath + "\\BCCon.bak";
		/// <summary>
		/// 5 * 1024 * 1024 bytes.
		/// </summary>
		private const long m_clngFiveMB = 5242880;
		public enum LOGTYPE
		{
			bcLogNoHeader = 0,
			bcLogInfo = 1,
			bcLogError = 2,
			bcLogWarning = 3
		}

		/// <summary>
		/// Write a string to log file.
		/// </summary>
		/// <param name="strData">string.</param>
		/// <param name="intLogType">type of string type</param> ///<param name="blnLogTime">to Log time or not </param>

		public static void WriteFile(string strData, LOGTYPE intLogType, bool blnLogTime = true)
		{
			System.IO.FileInfo objFInfo;
			System.IO.FileInfo objFInfoBak;

			try {
				objFInfo = new System.IO.FileInfo(m_strFilePath);
				objFInfoBak = new System.IO.FileInfo(m_strBackupfilePath);
				//If the log file exceeds 5 MB, its data is moved to the backup log file.
				if (objFInfo.Exists && objFInfo.Length > m_clngFiveMB) {
					if (!objFInfoBak.Exists) {
						System.IO.FileStream fs = new System.IO.FileStream(m_strBackupfilePath, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite);
						System.IO.StreamWriter sr = new System.IO.StreamWriter(fs);
						sr.Close();
						fs.Close();
						sr = null;
						fs = null;
					}
					objFInfo.CopyTo(m_strBackupfilePath, true);
					objFInfo.Delete();
				}

				if (intLogType == LOGTYPE.bcLogInfo) {
					strData = "INF::" + strData;
				} else if (intLogType == LOGTYPE.bcLogWarning) {
					strData = "WAR::" + strData;
				} else if (intLogType == LOGTYPE.bcLogError) {
					strData = "ERR::" + strData;
				}

				if (blnLogTime == true) {
					// The timestamp goes after the text, so an error line reads "ERR::text: "
					// followed by the current date and time in the current culture's format.
					strData = strData + ": " + System.DateTime.Now.ToString();
				}

				//Here open the file and add this line.
				System.IO.FileStream fp = new System.IO.FileStream(m_strFilePath, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite);
				try {
				System.IO.StreamWriter sw = new System.IO.StreamWriter(fp);

				// OpenOrCreate leaves the position at the start of the file. Seeking to the end
				// makes this an append instead of overwriting the first bytes.
				sw.BaseStream.Seek(0, System.IO.SeekOrigin.End);
				sw.Write(strData + System.Environment.NewLine);
				sw.Flush();

				sw.Close();
				sw = null;
				} finally {
					fp.Close();
				}
				fp = null;
			} catch  {
				strData = "";
			} finally {
				objFInfo = null;
				objFInfoBak = null;
			}
		}

		/// <summary>
		/// Open log file.
		/// </summary>

		public static void logOpen() {
			try {
				string strMessage;
				strMessage = "===========================================================================";
				WriteFile(strMessage, LOGTYPE.bcLogNoHeader, false);

				strMessage = "";
				strMessage = "StartingTime=" + System.DateTime.Now.ToString();
				WriteFile(strMessage, LOGTYPE.bcLogInfo, false);

				strMessage = "";
				strMessage = "AppPath=" + System.Windows.Forms.Application.ExecutablePath + ": " + System.DateTime.Now.ToString();
				WriteFile(strMessage, LOGTYPE.bcLogInfo, false);

				strMessage = "";
				strMessage = "AppVersion=" + System.Windows.Forms.Application.ProductVersion + ": " + "ProcessID=" + System.Diagnostics.Process.GetCurrentProcess().Id.ToString() + ": Locale=" + System.Windows.Forms.Application.CurrentCulture.LCID.ToString() + ": " + System.DateTime.Now.ToString();
				WriteFile(strMessage, LOGTYPE.bcLogInfo, false);
			} catch (Exception ex) {
				WriteFile(ex.Message, LOGTYPE.bcLogError, true);
				// WriteFile itself never throws, so this catch only sees failures while the
				// message strings are built. It logs the failure and passes it on to the caller.
				throw ex;
			}
		}

		/// <summary>
		/// Close log file.
		/// </summary>

		public static void logClose() {
			try {
				string strMessage;
				strMessage = "ProcessID=" + System.Diagnostics.Process.GetCurrentProcess().Id.ToString() + ": " + System.DateTime.Now.ToString();
				WriteFile(strMessage, LOGTYPE.bcLogInfo, false);

				strMessage = "StoppingTime=" + System.DateTime.Now.ToString();
				WriteFile(strMessage, LOGTYPE.bcLogInfo, false);

				strMessage = "";
				// This NewLine plus the one WriteFile adds leaves a blank line after each session.
				strMessage = "##########################################################################" + System.Environment.NewLine;
				WriteFile(strMessage, LOGTYPE.bcLogNoHeader, false);
			} catch (Exception ex) {
				WriteFile(ex.Message, LOGTYPE.bcLogError, true);
				throw ex;
			}
		}

	}
}
