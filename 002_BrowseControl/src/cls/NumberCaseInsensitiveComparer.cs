/*
 * Compares two values so that strings made only of digits are ordered as whole numbers, and
 * anything else falls back to case-insensitive comparison. ListViewColumnSorter uses it for every
 * column except the first, passing trimmed sub-item texts. Compare hides the base method, so
 * number sorting applies only when the caller holds a reference typed as this class.
 */
#region Using directives

using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using BrowseControl.comn;

#endregion

namespace BrowseControl.cls
{
    /// <summary>
    /// This class is an implementation of the 'IComparer' interface.
    /// This will compare only Number Key Value Pair [Not Decimal values]
    /// </summary>
    public class NumberCaseInsensitiveComparer : CaseInsensitiveComparer
    {
        /// <summary>
        /// This method hides CaseInsensitiveComparer.Compare to provide Number Sorting
        /// </summary>
        /// <param name="x">First object to be compared</param>
        /// <param name="y">Second object to be compared</param>
        /// <returns>0,1,-1</returns>
        public new int Compare(object x, object y)
        {
            string xNum;
            string yNum;
            int nCompRetVal = 0;
            try
            {
                // Null is not a string, so a null argument skips number parsing and goes to the
                // base comparer.
                if ((x is string) && IsWholeNumber((string)x))
                {
                    if ((y is string) && IsWholeNumber((string)y))
                    {
                        // Leading zeros are dropped, so empty text reads as 0.
                        // A missing cell then ties with "0" and sorts before "1".
                        xNum = ((string)x).TrimStart('0');
                        yNum = ((string)y).TrimStart('0');

                        // "9" against "10" compares by digit count first and gives a negative result,
                        // whereas text order would put "10" first.
                        if (xNum.Length != yNum.Length)
                            nCompRetVal = xNum.Length.CompareTo(yNum.Length);
                        else
                            nCompRetVal = Math.Sign(string.CompareOrdinal(xNum, yNum));
                    }
                    else
                    {
                        nCompRetVal = base.Compare(x,y);
                    }
                }
                else
                {
                    nCompRetVal = base.Compare(x,y);
                }
            }
            catch (Exception ex)
            {
                // An unexpected error is logged and shown here, and the pair returns 0.
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            return nCompRetVal;
        }

        /// <summary>
        /// Check whether given string is number
        /// </summary>
        /// <param name="strNumber">string number</param>
        /// <returns>True/False</returns>
        private bool IsWholeNumber(string strNumber)
        {
            bool bRetVal = false;
            System.Text.RegularExpressions.Regex objNotWholePattern = new System.Text.RegularExpressions.Regex("[^0-9]");

            try
            {
                // True only when no character outside 0 to 9 is found: "-3" and "4.0" are false,
                // while "" is true.
                bRetVal = !objNotWholePattern.IsMatch(strNumber);
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            return bRetVal;
        }
    }
}
