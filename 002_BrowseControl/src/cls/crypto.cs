/*
 * Reversibly scrambles short strings. EncryptString shifts each character code by a random factor
 * from 1 to 9, writes it as uppercase hex, and embeds the factor times ten after the second
 * character. DecryptString reads the factor back and reverses the shift, using UnHex to parse each
 * two-digit pair. Every method logs exceptions through clsLogToFile before rethrowing.
 */
using Microsoft.VisualBasic;
using System;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace BrowseControl.cls {
	public static class crypto {
		/// <summary>Encrypt string.</summary>
		/// <param name="strSource">The string to be encrypted.</param>
		public static string EncryptString(string strSource) {
			string strChar = null;
			int intChar = 0;
			var intRandom = default(int);
			string StringToSend = null;
			try {
				// Rnd returns a value in [0,1), so truncation yields 1 through 9.
				intRandom = (int) (9f * VBMath.Rnd() + 1);
				// Padding to four characters ensures the factor marker is inserted; DecryptString
				// trims the spaces off again.
				if (strSource.Length < 4) {
					intChar = 4 - strSource.Length;
					// blank space then also goes towards the encrypted string
					strSource += new string(' ', intChar);
				}
				int varlen = strSource.Length;
				//  loop through characters
				for (intChar = 1; intChar <= varlen; intChar++) {
					if (intChar == 3) {
						// insert the random factor times ten as a two-digit number
						strChar = strChar + Convert.ToString(intRandom * 10);
					}
					// Example with factor 2: "abcd" becomes 63, 64, marker 20, 65, 66, giving
					// "6364206566".
					strChar = strChar + Convert.ToString(Convert.ToInt32(strSource[intChar - 1]) + intRandom, 16).ToUpper();
				}
				StringToSend = strChar.Trim();
			} catch(Exception exc) {
				BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(exc) + ": " + exc.Message + Environment.NewLine + exc.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw exc;
			}
			return StringToSend;
		}
		/// <summary>Decrypt string.</summary>
		/// <param name="strSource">The string to be decrypted.</param>
		public static string DecryptString(string strSource) {
			string strChar = null;
			int intChar = 0;
			int intFactor = 0;
			string stringOut = null;
			try {
				// Position 4 holds the marker's first digit, which is the factor itself; for
				// "6364206566" that is 2.
				intFactor = (int) Conversion.Val(strSource.Substring(4, 1));
				int varlen = strSource.Length;
				//  loop through characters
				for (intChar = 1; intChar <= varlen; intChar += 2) {
					// The pair starting at position 4 is the marker, not a character, so it is
					// skipped.
					if (intChar != 5) {
						// put together the string, obtaining decimal value from hex
						strChar = strChar + Strings.ChrW(Convert.ToInt32(UnHex(strSource.Substring(intChar - 1, 2))) - intFactor);
					}
				}
				stringOut = strChar.Trim();
			} catch(Exception exc) {
				BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(exc) + ": " + exc.Message + Environment.NewLine + exc.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw exc;
			}
			return stringOut;
		}
		private static string UnHex(string strR) {
			//	Converts strings (Hex values) to decimal
			long IntR = 0;
			int intLoop = 0;
			string strTest = null;
			string strR_ret = null;
			try {
				strR = strR.ToUpper();
				int varlen = strR.Length;
				for (intLoop = 1; intLoop <= varlen; intLoop++) {
					strTest = strR.Substring(intLoop - 1, 1);
					if (strTest == "A" || strTest == "B" || strTest == "C" || strTest == "D" || strTest == "E" || strTest == "F") {
						// Subtracting the code of '7' maps 'A' to 'F' onto 10 to 15, e.g. 65 minus
						// 55.
						IntR = 16 * IntR + (Strings.AscW(strTest) - Strings.AscW("7"));
					} else {
						if (Convert.ToInt32(strTest) >= 0 && Convert.ToInt32(strTest) <= 9) {
							IntR = 16 * IntR + Convert.ToInt64(Conversion.Val(strTest));
						}
					}
				}

				// The value is returned as decimal text, e.g. "63" gives "99".
				strR_ret = Convert.ToString(IntR);
			} catch(Exception exc) {
				BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(exc) + ": " + exc.Message + Environment.NewLine + exc.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw exc;
			}
			return strR_ret;
		}
	}
}
