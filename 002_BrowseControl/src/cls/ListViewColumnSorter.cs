/*
 * Sorts ListView rows by one chosen column and direction through Compare, which a sort calls for
 * each pair of items. Column 0 goes to an ImageTextComparer that orders by image index and then by
 * item text. Any other column compares the trimmed sub-item texts with a
 * NumberCaseInsensitiveComparer, so columns of plain digits sort by value. SortColumn and Order
 * are the only shared state and must be set before sorting; for Descending the result is negated.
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
	public class ListViewColumnSorter : IComparer
	{
	    /// <summary>
	    /// Specifies the column to be sorted
	    /// </summary>
        private int m_intColumnToSort;

	    /// <summary>
	    /// Specifies the order in which to sort (i.e. 'Ascending').
	    /// </summary>
        private SortOrder m_OrderOfSort;

	    /// <summary>
	    /// Image index and text comparer object
	    /// </summary>
        private ImageTextComparer m_FirstObjectCompare;

	    /// <summary>
	    /// Case-insensitive comparer object
	    /// </summary>
        private NumberCaseInsensitiveComparer m_ObjectCompare;

	    /// <summary>
	    /// Class constructor.  Initializes various elements
	    /// </summary>
	    public ListViewColumnSorter()
		{
			// Initialize the column to '0'
			m_intColumnToSort = 0;

			// Initialize the sort order to 'ascending'
			m_OrderOfSort = SortOrder.Ascending;
			
			// Initialize the CaseInsensitiveComparer object
		   m_ObjectCompare = new NumberCaseInsensitiveComparer();
           // Column 0 gets its own comparer because it orders by ImageIndex before it looks at any
           // text.
           m_FirstObjectCompare = new ImageTextComparer();
		}
		
		/// <summary>
		/// This method is inherited from the IComparer interface.  It compares the two objects passed using a case insensitive comparison.
		/// </summary>
		/// <param name="x">First object to be compared</param>
		/// <param name="y">Second object to be compared</param>
		/// <returns>The result of the comparison. "0" if equal, negative if 'x' is less than 'y' and positive if 'x' is greater than 'y'</returns>
		public int Compare(object x, object y)
		{
			// Normally still 0 if a cast throws, so a failed pair is reported as equal and the
			// sort carries on.
			int compareResult = 0;

            try
            {
                // Cast the objects to be compared to ListViewItem objects
                ListViewItem listviewX = (ListViewItem)x;
                ListViewItem listviewY = (ListViewItem)y;
                // Only this column compares whole items, so the image index plays no part when
                // sorting by any other column.
                if (m_intColumnToSort == 0)
                {
                    // Compare the two items
                    compareResult = m_FirstObjectCompare.Compare(x, y);
                }
                else
                {
                    // A row with fewer sub-items than the sort column counts as an empty cell.
                    // With SortColumn 3 and a row of two sub-items the text is "", which the
                    // number comparer reads as 0, so that row ties with a cell holding "0".
                    // Trimming matters because " 12" would fail the digit-only test and fall back
                    // to text order.
                    string pnQty1 = null;
                    if (listviewX.SubItems.Count > m_intColumnToSort)
                        pnQty1 = listviewX.SubItems[m_intColumnToSort].Text;
                    else
                        pnQty1 = "";


                    string pnQty2 = null;
                    if (listviewY.SubItems.Count > m_intColumnToSort)
                        pnQty2 = listviewY.SubItems[m_intColumnToSort].Text;
                    else
                        pnQty2 = "";

                    // Compare the two items
                    compareResult = m_ObjectCompare.Compare(pnQty1.Trim(), pnQty2.Trim());
                }

                // Calculate correct return value based on object comparison
                if (m_OrderOfSort == SortOrder.Ascending)
                {
                    // Ascending: "9" against "10" is compared as 9 against 10, so the result is
                    // negative and 9 sorts first.
                    return compareResult;
                }
                else if (m_OrderOfSort == SortOrder.Descending)
                {
                    // Negating keeps ties at 0 and reverses everything else, so 10 now sorts
                    // before 9.
                    return (-compareResult);
                }
                else
                {
                    // SortOrder.None reports every pair as equal.
                    return 0;
                }
            }
            catch (Exception ex)
            {
                // The error is logged and shown, and the comparison then returns instead of ending
                // the sort.
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                MessageBox.Show(ex.Message, config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            return compareResult;
		}

		/// <summary>
		/// Gets or sets the number of the column to which to apply the sorting operation (Defaults to '0').
		/// </summary>
		public int SortColumn
		{
			set
			{
				m_intColumnToSort = value;
			}
			get
			{
				return m_intColumnToSort;
			}
		}

		/// <summary>
		/// Gets or sets the order of sorting to apply (for example, 'Ascending' or 'Descending').
		/// </summary>
		public SortOrder Order
		{
			set
			{
				m_OrderOfSort = value;
			}
			get
			{
				return m_OrderOfSort;
			}
		}
	}
}
