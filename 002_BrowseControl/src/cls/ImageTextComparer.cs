/*
 * Orders two ListView items by image index first and by item text second, for the first list
 * column. A lower ImageIndex always comes first. Only items that share an index are ordered by
 * text, through the nested NumberCaseInsensitiveComparer below, which compares digit-only strings
 * as whole numbers and anything else case-insensitively. The field binds to the nested class,
 * because a nested type takes precedence over a namespace type of the same name. Errors are logged
 * and shown, and the pair then comes out as equal.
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
	/// </summary>
    public class ImageTextComparer : IComparer
    {

	    /// <summary>
	    /// Case-insensitive comparer object
	    /// </summary>
        private NumberCaseInsensitiveComparer m_ObjectCompare;

        /// <summary>
	    /// Class constructor.  Initializes various elements
	    /// </summary>
        public ImageTextComparer()
		{
			
			// Initialize the CaseInsensitiveComparer object
		   m_ObjectCompare = new NumberCaseInsensitiveComparer();
		}
		
		/// <summary>
		/// This method is inherited from the IComparer interface.  It compares the two objects passed using a case insensitive comparison.
		/// </summary>
		/// <param name="x">First object to be compared</param>
		/// <param name="y">Second object to be compared</param>
		/// <returns>The result of the comparison. "0" if equal, negative if 'x' is less than 'y' and positive if 'x' is greater than 'y'</returns>
		public int Compare(object x, object y)
		{
			int Image_1;
            int Image_2;
			int compareResult=0;

            try
            {
                // Cast the objects to be compared to ListViewItem objects
                ListViewItem listviewX = (ListViewItem)x;
                // Only the raw index values are compared, so an item whose ImageIndex is -1 sorts
                // before any item with index 0 or more.
                Image_1 = listviewX.ImageIndex;
                ListViewItem listviewY = (ListViewItem)y;
                Image_2 = listviewY.ImageIndex;

                // Compare the Image indexs of the items
                if (Image_1 < Image_2)
                {
                    // With index 2 against 5 the result is -1; with 5 against 2 the else branch
                    // gives 1, so the order stays consistent both ways.
                    return -1;
                }
                else if (Image_1 == Image_2)
                {
                    // Two items that share icon 1 and are named "10" and "9" compare as 10 against
                    // 9, which gives a positive result.
                    compareResult = m_ObjectCompare.Compare(listviewX.Text, listviewY.Text);
                }
                else
                {
                    compareResult = 1;
                }

            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            return compareResult;
		}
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
                // Compare hides the base method instead of overriding it, so this number logic
                // runs only through a reference typed as this class. A call through IComparer or
                // CaseInsensitiveComparer reaches the base method.
                int nCompRetVal = 0;
                try
                {
                    // Both strings must pass IsWholeNumber, otherwise both are compared as text:
                    // "10" against "abc" uses case-insensitive string order.
                    if ((x is string) && IsWholeNumber((string)x))
                    {
                        if ((y is string) && IsWholeNumber((string)y))
                        {
                            // An empty string passes the digit test and counts as 0. As a result
                            // "" and "0" compare equal.
                            // "007" against "7" becomes 7 against 7 and returns 0.
                            nCompRetVal = CompareWholeNumbers((string)x, (string)y);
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
                    // Any error is logged and shown here, and the pair compares as 0.
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

                return nCompRetVal;
            }

            /// <summary>
            /// Compares two digit-only strings by numeric value, of any length
            /// </summary>
            private static int CompareWholeNumbers(string strX, string strY)
            {
                string strXDigits = strX.TrimStart('0');
                string strYDigits = strY.TrimStart('0');
                if (strXDigits.Length != strYDigits.Length)
                    return strXDigits.Length < strYDigits.Length ? -1 : 1;
                return Math.Sign(string.CompareOrdinal(strXDigits, strYDigits));
            }

            /// <summary>
            /// Check whether given string is number
            /// </summary>
            /// <param name="strNumber">string number</param>
            /// <returns>True/False</returns>
            private bool IsWholeNumber(string strNumber)
            {
                bool bRetVal = false;
                // The pattern matches any character outside 0 to 9, so "-5", "1.5" and " 12" are
                // not whole. The empty string has nothing to match and counts as whole.
                System.Text.RegularExpressions.Regex objNotWholePattern = new System.Text.RegularExpressions.Regex("[^0-9]");

                try
                {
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
}
