/*
 * Wraps each Firebird stored procedure the admin screens call in its own method. Each method opens
 * a fresh connection from conn.bConnection.connectionString, binds typed parameters, runs the
 * procedure and releases the connection and command in a finally block, so no connection is shared
 * between calls. The read methods stream URL rows into a caller's ListView, add to a ref counter,
 * refresh a status label every hundredth row and pump Windows messages through checkInput so a
 * cancel can stop the load early. The write methods turn a scalar or a RET_VAL output parameter
 * into a bool, int or short. Every failure is logged through clsLogToFile.WriteFile and rethrown,
 * so callers still see the exception.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using FirebirdSql.Data.FirebirdClient;
using BrowseControl.cls;
using BrowseControl.comn;
namespace BrowseControl
{
    namespace cls
    {
        /// <summary>
        /// Keeps no per-call state: the three fields are only read, so one instance can serve any
        /// number of sequential calls. The list loaders touch ListView and Label directly and pump
        /// the current thread's messages, so they must run on the UI thread that created those
        /// controls.
        /// </summary>
        public class urlFiltering
        {
            /// <summary>
            /// Number of rows between status-label refreshes, used as intURLcount % 100 == 0. With
            /// a starting count of 0, the label shows 100, 200 and so on, and a final count of 250
            /// leaves it at 200 until the caller updates it. It must not be 0, because a modulo by
            /// zero throws DivideByZeroException inside every loader.
            /// </summary>
            private int m_cINTURLLIMIT = 100;
            /// <summary>
            /// First-column width in pixels that a loader sets when the list ends with 15 items or
            /// fewer.
            /// </summary>
            private int m_cINTNORMALCOLUMNWIDTH = 283;
            /// <summary>
            /// First-column width in pixels, 17 less than the normal width, that a loader sets once
            /// the list holds more than 15 items.
            /// </summary>
            private int m_cINTADJUSTEDCOLUMNWIDTH = 266;
            /// <summary>
            /// Win32 GetInputState returns nonzero when mouse-button or keyboard messages wait in
            /// the calling thread's queue and zero otherwise. It only sees the queue of the thread
            /// that calls it, so checkInput has to run on the UI thread to notice clicks.
            /// </summary>
            [DllImport("user32", EntryPoint = "GetInputState", ExactSpelling = true, CharSet = System.Runtime.InteropServices.CharSet.Ansi, SetLastError = true)]
            private static extern int GetInputState();

            /// <summary>
            /// Returns true only when input is pending. In that case it first runs
            /// Application.DoEvents, so queued clicks and keystrokes, such as a cancel button
            /// press, are handled before the caller looks at its flags. When nothing is pending it
            /// returns false without pumping, which keeps the per-row cost low in the list loaders.
            /// </summary>
            public bool checkInput()
            {
                bool output = false;
                try
                {
                    int j = GetInputState();
                    if (j == 0)
                    {
                        output = false;
                    }
                    else
                    {
                        // DoEvents can run any queued handler before control returns here,
                        // including handlers that change the caller's state or call into this
                        // class again.
                        Application.DoEvents();
                        output = true;
                    }
                    return output;
                }
                catch (Exception ex)
                {
                    // This logging pattern is repeated in every method: the HRESULT from
                    // Marshal.GetHRForException, the message and the stack trace go into one entry
                    // at bcLogError. The exception is then rethrown, so the caller still sees the
                    // failure.
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
            }
            /// <summary>
            /// Reads the URL-filter setting of one group through GET_ENABLE_URL_FILTER and returns
            /// the first value of the first result row as an int.
            /// </summary>
            public int getURLfilterState(int intGroupValue)
            {
                FbParameter parm = new FbParameter("@GROUP_ID", FbDbType.Integer);
                int retVal = 0;
                FbConnection objConn = null;
                FbCommand objCommand = null;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objCommand = new FbCommand("GET_ENABLE_URL_FILTER", objConn);
                    objCommand.CommandType = CommandType.StoredProcedure;
                    // The parameter is added before its value is set. The command holds the same
                    // object, so the value assigned on the next line is what ExecuteScalar sends.
                    objCommand.Parameters.Add(parm);
                    parm.Value = intGroupValue;
                    // ExecuteScalar gives null when the procedure returns no row, and
                    // Convert.ToInt32(null) yields 0, so a group without a row reads as 0. A
                    // DBNull value would instead throw InvalidCastException, which goes to the
                    // catch.
                    retVal = Convert.ToInt32(objCommand.ExecuteScalar());
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    // Runs after a normal finish and after the rethrow alike, so the connection
                    // and command are released on both paths before the method exits.
                    objConn.Close();
                    objConn.Dispose();
                    if (objCommand != null) objCommand.Dispose();
                    parm = null;
                    objCommand = null;
                }
                return retVal;
            }
            public object UpdateURLfilterState(int intGroupTag, int intSchedulerType)
            {
                FbConnection objConn = null;
                FbCommand objCommand = null;
                FbParameter parm = new FbParameter("@GROUP_ID", FbDbType.Integer);
                FbParameter parm1 = new FbParameter("@ENABLE_URL_FILTER", FbDbType.SmallInt);
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objCommand = new FbCommand("UPDATE_URL_FILTER", objConn);
                    objCommand.CommandType = CommandType.StoredProcedure;
                    objCommand.Parameters.Add(parm);
                    objCommand.Parameters.Add(parm1);
                    parm.Value = intGroupTag;
                    parm1.Value = intSchedulerType;
                    objCommand.ExecuteNonQuery();
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    objConn.Close();
                    objConn.Dispose();
                    if (objCommand != null) objCommand.Dispose();
                    objConn = null;
                    parm = null;
                    parm1 = null;
                    objCommand = null;
                }
                // Always null: the object return type carries no data, and success is signalled
                // only by the absence of an exception.
                return null;

            }
            /// <summary>
            /// Fills lvwURLbox with the custom URLs of one group schedule from
            /// SP_GET_URL_TABLE_CUSTOM, each shown with image index 2. Returns true when every row
            /// was read and false when the load stopped early on a cancel.
            /// </summary>
            public bool getCustomURLlist(ref Button btnCancel, ref bool blnContinueFlag, ref Label lblURLStatus, ref int intURLcount, ref ListView lvwURLbox, int intSchid)
            {
                // Starts true and turns false only at the early break, so true means the reader
                // ran to its end.
                bool blnCancel = true;
                FbParameter parm = new FbParameter("@GROUP_SCHEDULER_ID", FbDbType.Integer);
                FbDataReader dr = null;
                FbCommand objCommand = null;
                FbConnection objConn = null;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objCommand = new FbCommand("SP_GET_URL_TABLE_CUSTOM", objConn);
                    objCommand.CommandType = CommandType.StoredProcedure;
                    objCommand.Parameters.Add(parm);
                    // The list is cleared before the query runs, so a failure in ExecuteReader
                    // leaves it empty rather than showing the previous rows.
                    lvwURLbox.Items.Clear();
                    parm.Value = intSchid;
                    // CloseConnection ties the connection to the reader: closing dr also closes
                    // objConn, so the later objConn.Close may run on a connection that is already
                    // closed.
                    dr = objCommand.ExecuteReader(CommandBehavior.CloseConnection);

                    // Each row is added and counted before the cancel check, so when the load
                    // stops, the row just read is already in the list. intURLcount is not reset
                    // here and keeps adding to the caller's total. For example, a start of 40 plus
                    // 60 rows ends at 100 and triggers a label refresh on this call's 60th row.
                    while (dr.Read())
                    {
                        lvwURLbox.Items.Add(dr["URL"].ToString(), 2);
                        intURLcount = intURLcount + 1;
                        // Refreshes happen only on exact multiples of 100, so a count that stops
                        // between multiples is left for the caller to display.
                        if ((intURLcount % m_cINTURLLIMIT) == 0)
                        {
                            lblURLStatus.Text = intURLcount.ToString();
                            // Update repaints the label at once. Without it, the new text would
                            // wait for a paint message, and this loop pumps messages only when
                            // input is pending.
                            lblURLStatus.Update();
                        }
                        // checkInput runs first on every row, and blnContinueFlag is consulted
                        // only when input was pending, so a flag that is already false stops the
                        // loop only after some input arrives. The change is seen only if the ref
                        // points at storage that a handler run by DoEvents can set, such as a form
                        // field; a copied local would never change.
                        if (checkInput() && !blnContinueFlag)
                        {
                            blnCancel = false;
                            break;
                        }
                    }
                    // Closing here, before the width change, releases the reader and its
                    // connection early. The finally block checks IsClosed, so it does not close
                    // the reader twice.
                    dr.Close();
                    // 16 or more rows get the narrower width and 15 or fewer the normal one; for
                    // example, 15 rows give 283 and 16 give 266. The count covers only this call's
                    // rows, because the list was cleared first, and on a cancel it counts the rows
                    // loaded so far.
                    if (lvwURLbox.Items.Count > 15)
                    {
                        lvwURLbox.Columns[0].Width = m_cINTADJUSTEDCOLUMNWIDTH;
                    }
                    else
                    {
                        lvwURLbox.Columns[0].Width = m_cINTNORMALCOLUMNWIDTH;
                    }
                    return blnCancel;
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    // Reader cleanup runs before the connection is closed. On a normal finish dr
                    // is already closed, so only a failure after ExecuteReader reaches the inner
                    // Close.
                    if ((dr != null))
                    {
                        if (!(dr.IsClosed))
                        {
                            dr.Close();
                        }
                        dr = null;
                    }
                    objConn.Close();
                    objConn.Dispose();
                    if (objCommand != null) objCommand.Dispose();
                    parm = null;
                    objCommand = null;
                    objConn = null;
                }
            }
            /// <summary>
            /// Follows the same loading loop as getCustomURLlist, but reads SP_GET_CUSTOM_WHITELIST
            /// for one group schedule and shows each URL with image index 0. The result is again
            /// true when all rows were read and false when pending input plus a cleared
            /// blnContinueFlag stopped the load.
            /// </summary>
            public bool getCustomAllowedList(ref Button btnCancel, ref bool blnContinueFlag,ref Label lblURLStatus,ref int intURLcount,ref ListView lvwURLbox,int intSCHId)
            {
                bool cancelFlag = true;
                FbCommand objcommand = null;
                FbConnection objconn = null;
                FbParameter parm = new FbParameter("@GROUP_SCHEDULER_ID", FbDbType.Integer);
                FbDataReader dr = null;
                try
                {
                    objconn = new FbConnection(conn.bConnection.connectionString);
                    objconn.Open();
                    objcommand = new FbCommand("SP_GET_CUSTOM_WHITELIST", objconn);
                    objcommand.CommandType = CommandType.StoredProcedure;
                    objcommand.Parameters.Add(parm);
                    lvwURLbox.Items.Clear();
                    parm.Value = intSCHId;
                    dr = objcommand.ExecuteReader(CommandBehavior.CloseConnection);
                    while (dr.Read())
                    {
                        // Image index 0 is shared with getWhiteList, getBlacklist uses 1, and the
                        // other loaders use 2, so the kinds of list differ only by this index and
                        // by the procedure called.
                        lvwURLbox.Items.Add(dr["URL"].ToString(), 0);
                        intURLcount = intURLcount + 1;
                        if ((intURLcount % m_cINTURLLIMIT) == 0)
                        {
                            lblURLStatus.Text = intURLcount.ToString();
                            lblURLStatus.Update();
                        }
                        if (checkInput() && !blnContinueFlag)
                        {
                            cancelFlag = false;
                            break;
                        }
                    }
                    dr.Close();
                    if (lvwURLbox.Items.Count > 15)
                    {
                        lvwURLbox.Columns[0].Width = m_cINTADJUSTEDCOLUMNWIDTH;
                    }
                    else
                    {
                        lvwURLbox.Columns[0].Width = m_cINTNORMALCOLUMNWIDTH;
                    }
                    return cancelFlag;
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    if ((dr != null))
                    {
                        if (!(dr.IsClosed))
                        {
                            dr.Close();
                        }
                        dr = null;
                    }
                    objconn.Close();
                    objconn.Dispose();
                    if (objcommand != null) objcommand.Dispose();
                    parm = null;
                    objcommand = null;
                    objconn = null;
                }
            }
            /// <summary>
            /// Loads the URLs for a group and category pair from SP_GET_URL_TABLE with image index
            /// 2. It uses the same counter, label refresh, cancel check and column-width rule as
            /// the other loaders.
            /// </summary>
            public bool getURLs(ref Button btnCancel, ref bool blnContinueFlag, ref Label lblURLStatus, ref int intURLcount, ref ListView lvwURLbox,int intGroupTag,int intCategory)
            {
                bool cancelFlag = true;
                FbParameter parmGID = new FbParameter("@GROUP_ID", FbDbType.Integer);
                FbParameter parmCATID = new FbParameter("@CATEGORY_ID", FbDbType.Integer);
                FbDataReader dr = null;
                FbCommand objCommand = null;
                FbConnection objConn = null;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objCommand = new FbCommand("SP_GET_URL_TABLE", objConn);
                    objCommand.CommandType = CommandType.StoredProcedure;
                    objCommand.Parameters.Add(parmGID);
                    objCommand.Parameters.Add(parmCATID);
                    lvwURLbox.Items.Clear();
                    // Both IDs are bound after the list was cleared, so a procedure failure for
                    // these IDs leaves an empty list and a logged, rethrown exception.
                    parmGID.Value = intGroupTag;
                    parmCATID.Value = intCategory;
                    dr = objCommand.ExecuteReader(CommandBehavior.CloseConnection);

                    while (dr.Read())
                    {
                        lvwURLbox.Items.Add(dr["URL"].ToString(), 2);
                        intURLcount = intURLcount + 1;
                        if ((intURLcount % m_cINTURLLIMIT) == 0)
                        {
                            lblURLStatus.Text = intURLcount.ToString();
                            lblURLStatus.Update();
                        }
                        if (checkInput() && !blnContinueFlag)
                        {
                            cancelFlag = false;
                            break;
                        }
                    }
                    dr.Close();
                    if (lvwURLbox.Items.Count > 15)
                    {
                        lvwURLbox.Columns[0].Width = m_cINTADJUSTEDCOLUMNWIDTH;
                    }
                    else
                    {
                        lvwURLbox.Columns[0].Width = m_cINTNORMALCOLUMNWIDTH;
                    }
                    return cancelFlag;
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    if ((dr != null))
                    {
                        if (!(dr.IsClosed))
                        {
                            dr.Close();
                        }
                        dr = null;
                    }
                    objConn.Close();
                    objConn.Dispose();
                    if (objCommand != null) objCommand.Dispose();
                    parmGID = null;
                    parmCATID = null;
                    objCommand = null;
                    objConn = null;
                }            
            }
            /// <summary>
            /// Reads SP_GET_GROUP_WHITELIST for a group and category and shows each URL with image
            /// index 0. Otherwise it follows the loader pattern, including the rule of more than 15
            /// items for the column width and the true-on-completion result.
            /// </summary>
            public bool getWhiteList(ref Button btnCancel, ref bool blnContinueFlag, ref Label lblURLStatus, ref int intURLcount, ref ListView lvwURLbox,int intGroupTag,int intCategory)
            {
                FbCommand objcommand = null;
                FbConnection objconn = null;
                bool cancelFlag = true;
                FbParameter parmGID = new FbParameter("@GROUP_ID", FbDbType.Integer);
                FbParameter parmCATID = new FbParameter("@CATEGORY_ID", FbDbType.Integer);
                FbDataReader dr = null;
                try
                {
                    objconn = new FbConnection(conn.bConnection.connectionString);
                    objconn.Open();
                    objcommand = new FbCommand("SP_GET_GROUP_WHITELIST", objconn);
                    objcommand.CommandType = CommandType.StoredProcedure;
                    objcommand.Parameters.Add(parmGID);
                    objcommand.Parameters.Add(parmCATID);
                    lvwURLbox.Items.Clear();
                    parmGID.Value = intGroupTag;
                    parmCATID.Value = intCategory;
                    dr = objcommand.ExecuteReader(CommandBehavior.CloseConnection);

                    while (dr.Read())
                    {
                        lvwURLbox.Items.Add(dr["URL"].ToString(), 0);
                        intURLcount = intURLcount + 1;
                        if ((intURLcount % m_cINTURLLIMIT) == 0)
                        {
                            lblURLStatus.Text = intURLcount.ToString();
                            lblURLStatus.Update();
                        }
                        if (checkInput() && !blnContinueFlag)
                        {
                            cancelFlag = false;
                            break;
                        }
                    }
                    dr.Close();
                    if (lvwURLbox.Items.Count > 15)
                    {
                        lvwURLbox.Columns[0].Width = m_cINTADJUSTEDCOLUMNWIDTH;
                    }
                    else
                    {
                        lvwURLbox.Columns[0].Width = m_cINTNORMALCOLUMNWIDTH;
                    }
                    return cancelFlag;
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    if ((dr != null))
                    {
                        if (!(dr.IsClosed))
                        {
                            dr.Close();
                        }
                        dr = null;
                    }
                    objconn.Close();
                    objconn.Dispose();
                    if (objcommand != null) objcommand.Dispose();
                    objconn = null;
                    objcommand = null; ;
                    parmGID = null;
                    parmCATID = null;
                }            
            }
            /// <summary>
            /// Reads SP_GET_GROUP_BLACKLIST for a group and category and shows each URL with image
            /// index 1, the only loader that uses that index. The count, the label refresh every
            /// 100 rows and the early stop behave as in the other loaders.
            /// </summary>
            public bool getBlacklist(ref Button btnCancel, ref bool blnContinueFlag, ref Label lblURLStatus, ref int intURLcount, ref ListView lvwURLbox,int intGroupTag,int intCategory)
            {
                bool cancelFlag = true;
                FbCommand objcommand = null;
                FbConnection objconn = null;
                FbParameter parmGID = new FbParameter("@GROUP_ID", FbDbType.Integer);
                FbParameter parmCATID = new FbParameter("@CATEGORY_ID", FbDbType.Integer);
                FbDataReader dr = null;
                try
                {
                    objconn = new FbConnection(conn.bConnection.connectionString);
                    objconn.Open();
                    objcommand = new FbCommand("SP_GET_GROUP_BLACKLIST", objconn);
                    objcommand.CommandType = CommandType.StoredProcedure;
                    objcommand.Parameters.Add(parmGID);
                    objcommand.Parameters.Add(parmCATID);
                    lvwURLbox.Items.Clear();
                    parmGID.Value = intGroupTag;
                    parmCATID.Value = intCategory;
                    dr = objcommand.ExecuteReader(CommandBehavior.CloseConnection);

                    while (dr.Read())
                    {
                        lvwURLbox.Items.Add(dr["URL"].ToString(), 1);
                        intURLcount = intURLcount + 1;
                        if ((intURLcount % m_cINTURLLIMIT) == 0)
                        {
                            lblURLStatus.Text = intURLcount.ToString();
                            lblURLStatus.Update();
                        }
                        if (checkInput() && !blnContinueFlag)
                        {
                            cancelFlag = false;
                            break;
                        }
                    }
                    dr.Close();
                    if (lvwURLbox.Items.Count > 15)
                    {
                        lvwURLbox.Columns[0].Width = m_cINTADJUSTEDCOLUMNWIDTH;
                    }
                    else
                    {
                        lvwURLbox.Columns[0].Width = m_cINTNORMALCOLUMNWIDTH;
                    }
                    return cancelFlag;
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    if ((dr != null))
                    {
                        if (!(dr.IsClosed))
                        {
                            dr.Close();
                        }
                        dr = null;
                    }
                    objconn.Close();
                    objconn.Dispose();
                    if (objcommand != null) objcommand.Dispose();
                    objconn = null;
                    objcommand = null;
                    parmGID = null;
                    parmCATID = null;
                }          
            }
            /// <summary>
            /// Adds a URL under a category ID through SP_INSERT_URL_TABLE and returns, as a string,
            /// whatever the procedure yields as its first value.
            /// </summary>
            public string insertURL(string strURLval,int intCategory)
            {
                FbCommand objCommand = null;
                FbConnection objConn = null;
                string strRETSEQ = null;
                // @URL is declared with size 101 here, in removeURL and in ChangeUrlCategory, but
                // with size 100 in the list inserts and removals. Keep these sizes in mind when
                // changing URL length limits.
                FbParameter parmURL = new FbParameter("@URL", FbDbType.VarChar, 101);
                FbParameter parmCATID = new FbParameter("@CATEGORY_ID", FbDbType.Integer);
                FbParameter parm = new FbParameter("@RET_VAL", FbDbType.VarChar, 100);
                parm.Direction = ParameterDirection.Output;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objCommand = new FbCommand("SP_INSERT_URL_TABLE", objConn);
                    objCommand.CommandType = CommandType.StoredProcedure;
                    objCommand.Parameters.Add(parmURL);
                    objCommand.Parameters.Add(parmCATID);
                    objCommand.Parameters.Add(parm);
                    parmURL.Value = strURLval;
                    parmCATID.Value = intCategory;
                    // The returned string comes from ExecuteScalar's first value, converted with
                    // ToString, not from reading @RET_VAL after the call.
                    strRETSEQ = objCommand.ExecuteScalar().ToString();
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    objConn.Close();
                    objConn.Dispose();
                    if (objCommand != null) objCommand.Dispose();
                    parm = null;
                    objCommand = null;
                    objConn = null;
                    parmCATID = null;
                    parmURL = null;
                }
                return strRETSEQ;
            }
            public bool insertWhiteList(string strURLval,string strGroupIdval)
            {
                bool status = false;
                FbCommand objCommand = null;
                FbConnection objConn = null;
                FbParameter parmGID = new FbParameter("@GROUP_ID", FbDbType.Integer);
                FbParameter parmURL = new FbParameter("@URL", FbDbType.VarChar, 100);
                FbParameter parmResultRow = new FbParameter("@RET_VAL", FbDbType.Integer);
                parmResultRow.Direction = ParameterDirection.Output;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    // config.g_INTBCMODE selects the procedure: mode 1 uses
                    // INSERT_USERGROUP_WHITELIST and any other value uses INSERT_GROUP_WHITELIST.
                    // Both get the same three parameters in the same order.
                    if ((config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode))
                    {
                        objCommand = new FbCommand("INSERT_USERGROUP_WHITELIST", objConn);
                    }
                    else
                    {
                        objCommand = new FbCommand("INSERT_GROUP_WHITELIST", objConn);
                    }
                    objCommand.CommandType = CommandType.StoredProcedure;
                    objCommand.Parameters.Add(parmGID);
                    objCommand.Parameters.Add(parmURL);
                    objCommand.Parameters.Add(parmResultRow);
                    parmGID.Value = strGroupIdval;
                    parmURL.Value = strURLval;
                    objCommand.ExecuteNonQuery();
                    // The output value is read after this Close. ExecuteNonQuery has already
                    // filled the parameter, and the finally block closes the connection again.
                    objConn.Close();
                    // The unboxing cast needs RET_VAL to come back as an int. A DBNull would throw
                    // InvalidCastException, which is logged and rethrown like any other failure;
                    // the other RET_VAL checks share this rule.
                    if ((int)parmResultRow.Value > 0)
                    {
                        status = true;
                    }
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    objConn.Close();
                    objConn.Dispose();
                    if (objCommand != null) objCommand.Dispose();
                    objConn = null;
                    objCommand = null;
                    parmURL = null;
                    parmGID = null;
                    parmResultRow = null;
                }
                return status;
            }
            public bool insertCustomAllowedList(string strURLval, string strGroupSCHIdval)
            {
                bool status = false;
                FbCommand objCommand = null;
                FbConnection objConn = null;
                FbParameter parmGID = new FbParameter("@GROUP_SCHEDULER_ID", FbDbType.Integer);
                FbParameter parmURL = new FbParameter("@URL", FbDbType.VarChar, 100);
                FbParameter parmResultRow = new FbParameter("@RET_VAL", FbDbType.Integer);
                parmResultRow.Direction = ParameterDirection.Output;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objCommand = new FbCommand("INSERT_CUSTOM_ALLOWEDLIST", objConn);
                    objCommand.CommandType = CommandType.StoredProcedure;
                    objCommand.Parameters.Add(parmGID);
                    objCommand.Parameters.Add(parmURL);
                    objCommand.Parameters.Add(parmResultRow);
                    parmGID.Value = strGroupSCHIdval;
                    parmURL.Value = strURLval;
                    objCommand.ExecuteNonQuery();
                    objConn.Close();
                    if ((int)parmResultRow.Value > 0)
                    {
                        status = true;
                    }
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    objConn.Close();
                    objConn.Dispose();
                    if (objCommand != null) objCommand.Dispose();
                    objConn = null;
                    objCommand = null;
                    parmURL = null;
                    parmGID = null;
                    parmResultRow = null;
                }
                return status;
            }
            public bool insertBlackList(string strURLval,int intGroupIdval)
            {
                bool status = false;
                FbCommand objCommand = null;
                FbConnection objConn = null;
                FbParameter parmGID = new FbParameter("@GROUP_ID", FbDbType.Integer);
                FbParameter parmURL = new FbParameter("@URL", FbDbType.VarChar, 100);
                FbParameter parmResultRow = new FbParameter("@RET_VAL", FbDbType.Integer);
                parmResultRow.Direction = ParameterDirection.Output;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    if ((config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode))
                    {
                        objCommand = new FbCommand("INSERT_USERGROUP_BLACKLIST", objConn);
                    }
                    else
                    {
                        objCommand = new FbCommand("INSERT_GROUP_BLACKLIST", objConn);
                    }
                    objCommand.CommandType = CommandType.StoredProcedure;
                    objCommand.Parameters.Add(parmGID);
                    objCommand.Parameters.Add(parmURL);
                    objCommand.Parameters.Add(parmResultRow);
                    parmGID.Value = intGroupIdval;
                    parmURL.Value = strURLval;
                    objCommand.ExecuteNonQuery();
                    // Read while the connection is still open. The only Close for this method
                    // happens in the finally block.
                    if ((int)parmResultRow.Value > 0)
                    {
                        status = true;
                    }
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    objConn.Close();
                    objConn.Dispose();
                    if (objCommand != null) objCommand.Dispose();
                    parmURL = null;
                    parmGID = null;
                    parmResultRow = null;
                }
                return status;
            }
            public bool removeURL(string strURLval)
            {
                bool status = false;
                FbConnection objConn = null;
                FbCommand objCommand = null;
                FbParameter parmURL = new FbParameter("@URL", FbDbType.VarChar, 101);
                FbParameter parm = new FbParameter("@RET_VAL", FbDbType.Integer);
                parm.Direction = ParameterDirection.Output;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objCommand = new FbCommand("DELETE_URL_TABLE", objConn);
                    objCommand.CommandType = CommandType.StoredProcedure;
                    objCommand.Parameters.Add(parmURL);
                    objCommand.Parameters.Add(parm);
                    parmURL.Value = strURLval;
                    objCommand.ExecuteNonQuery();
                    if ((int)parm.Value >= 1)
                    {
                        status = true;
                    }
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    objConn.Close();
                    objConn.Dispose();
                    objConn = null;
                    if (objCommand != null) objCommand.Dispose();
                    objCommand = null;
                    parmURL = null;
                    parm = null;
                }
                return status;
            }
            /// <summary>
            /// Moves a URL to the category named by strCategory through CHANGE_URL_CATEGORY. The
            /// category is passed by name, not by ID. The result is true when the procedure's
            /// scalar converts to an int above zero.
            /// </summary>
            public bool ChangeUrlCategory(string strURLval, string strCategory)
            {
                bool status = false;
                FbConnection objConn = null;
                FbCommand objCommand = null;
                FbParameter parmURL = new FbParameter("@URL", FbDbType.VarChar, 101);
                FbParameter parmCategory = new FbParameter("@CATEGORY", FbDbType.VarChar, 100);
                int intResult = 0;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objCommand = new FbCommand("CHANGE_URL_CATEGORY", objConn);
                    objCommand.CommandType = CommandType.StoredProcedure;
                    objCommand.Parameters.Add(parmURL);
                    objCommand.Parameters.Add(parmCategory);
                    parmURL.Value = strURLval;
                    parmCategory.Value = strCategory;
                    // No result row gives null, which Convert.ToInt32 turns into 0 and so false. A
                    // DBNull scalar would throw InvalidCastException instead.
                    intResult = Convert.ToInt32(objCommand.ExecuteScalar());
                    if (intResult > 0)
                    {
                        status = true;
                    }
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    objConn.Close();
                    objConn.Dispose();
                    if (objCommand != null) objCommand.Dispose();
                    objConn = null;
                    objCommand = null;
                    parmCategory = null;
                    parmURL = null;
                }
                return status;
            }
            /// <summary>
            /// Returns the count GET_URLCATEGORY_COUNT reports for a category name; no result row
            /// becomes 0. CategoryUrlCount takes a category ID instead and calls
            /// CHECK_CATEGORY_COUNT.
            /// </summary>
            public int getCategoryUrlCount(string strCategory)
            {
                int intResult = 0;
                FbConnection objConn = null;
                FbCommand objCommand = null;
                FbParameter parmCategory = new FbParameter("@CATEGORY", FbDbType.VarChar, 100);
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objCommand = new FbCommand("GET_URLCATEGORY_COUNT", objConn);
                    objCommand.CommandType = CommandType.StoredProcedure;
                    objCommand.Parameters.Add(parmCategory);
                    parmCategory.Value = strCategory;
                    intResult = Convert.ToInt32(objCommand.ExecuteScalar());
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    objConn.Close();
                    objConn.Dispose();
                    if (objCommand != null) objCommand.Dispose();
                    objConn = null;
                    objCommand = null;
                    parmCategory = null;
                }
                return intResult;
            }
            public bool RemoveFromList(bool blnWhiteBlack,string strURLval,string strGroupVal)
            {
                FbConnection objConn = null;
                FbCommand objCommand = null;
                bool status = false;
                string strSPname = null;
                // Only these two procedure names are possible. Unlike the insert methods, neither
                // depends on config.g_INTBCMODE.
                if (blnWhiteBlack)
                {
                    strSPname = "REMOVE_WHITELIST";
                }
                else
                {
                    strSPname = "REMOVE_BLACKLIST";
                }
                FbParameter parmGID = new FbParameter("@GROUP_ID", FbDbType.Integer);
                FbParameter parmURL = new FbParameter("@URL", FbDbType.VarChar, 100);
                FbParameter parmResultRow = new FbParameter("@RET_VAL", FbDbType.Integer);
                parmResultRow.Direction = ParameterDirection.Output;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objCommand = new FbCommand(strSPname, objConn);
                    objCommand.CommandType = CommandType.StoredProcedure;
                    objCommand.Parameters.Add(parmGID);
                    objCommand.Parameters.Add(parmURL);
                    objCommand.Parameters.Add(parmResultRow);
                    parmGID.Value = strGroupVal;
                    parmURL.Value = strURLval;
                    objCommand.ExecuteNonQuery();
                    objConn.Close();
                    if ((int)parmResultRow.Value > 0)
                    {
                        status = true;
                    }
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    objConn.Close();
                    objConn.Dispose();
                    if (objCommand != null) objCommand.Dispose();
                    objCommand = null;
                    parmURL = null;
                    parmGID = null;
                    parmResultRow = null;
                    strSPname = null;
                    objConn = null;
                }
                return status;
            }
            public bool RemoveFromCustomList(string strURLval, string strGroupSCHVal)
            {
                FbConnection objConn = null;
                FbCommand objCommand = null;
                bool status = false;
                FbParameter parmGSCHID = new FbParameter("@GROUP_SCHEDULER_ID", FbDbType.Integer);
                FbParameter parmURL = new FbParameter("@URL", FbDbType.VarChar, 100);
                FbParameter parmResultRow = new FbParameter("@RET_VAL", FbDbType.Integer);
                parmResultRow.Direction = ParameterDirection.Output;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objCommand = new FbCommand("REMOVE_CUSTOM_ALLOWEDLIST", objConn);
                    objCommand.CommandType = CommandType.StoredProcedure;
                    objCommand.Parameters.Add(parmGSCHID);
                    objCommand.Parameters.Add(parmURL);
                    objCommand.Parameters.Add(parmResultRow);
                    parmGSCHID.Value = strGroupSCHVal;
                    parmURL.Value = strURLval;
                    objCommand.ExecuteNonQuery();
                    objConn.Close();
                    if ((int)parmResultRow.Value > 0)
                    {
                        status = true;
                    }
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    objConn.Close();
                    objConn.Dispose();
                    if (objCommand != null) objCommand.Dispose();
                    objCommand = null;
                    parmURL = null;
                    parmGSCHID = null;
                    parmResultRow = null;
                    objConn = null;
                }
                return status;
            }
            /// <summary>
            /// Returns an open reader over GET_URL_CATEGORY that the caller owns. With
            /// CloseConnection, the caller's Close on the reader also closes the connection opened
            /// here, and until then that connection stays open.
            /// </summary>
            public FbDataReader getCategory()
            {
                FbConnection objConn = null;
                FbCommand objComm = null;
                FbDataReader retDr = null;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objComm = new FbCommand("GET_URL_CATEGORY", objConn);
                    objComm.CommandType = CommandType.StoredProcedure;
                    retDr = objComm.ExecuteReader(CommandBehavior.CloseConnection);
                }
                catch (Exception ex)
                {
                    // No reader reaches the caller on failure, so this block releases whatever was
                    // opened before logging and rethrowing.
                    if ((retDr != null))
                    {
                        if (!(retDr.IsClosed))
                        {
                            retDr.Close();
                        }
                        retDr = null;
                    }
                    objConn.Close();
                    objConn.Dispose();
                    objConn = null;
                    if (objComm != null) objComm.Dispose();
                    objComm = null;
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    // On success, only the local command reference is cleared. The connection and
                    // the returned reader stay open for the caller.
                    objComm = null;
                }
                return retDr;
            }
            public short addCategory(string strCategory)
            {
                FbConnection objConn = null;
                FbCommand objComm = null;
                short retVal = 0;
                FbParameter parmCategory = new FbParameter("@CATEGORY", FbDbType.VarChar, 100);
                FbParameter parmRetVal = new FbParameter("@RET_VAL", FbDbType.Integer);
                parmRetVal.Direction = ParameterDirection.Output;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objComm = new FbCommand("ADD_URL_CATEGORY", objConn);
                    objComm.CommandType = CommandType.StoredProcedure;
                    objComm.Parameters.Add(parmCategory);
                    objComm.Parameters.Add(parmRetVal);
                    parmCategory.Value = strCategory;

                    objComm.ExecuteNonQuery();
                    retVal = (short)parmRetVal.Value;
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    objConn.Close();
                    objConn.Dispose();
                    if (objComm != null) objComm.Dispose();
                    objComm = null;
                    parmCategory = null;
                    parmRetVal = null;
                    objConn = null;
                }
                return retVal;
            }
            public short updateCategory(int intCat,string strCategory)
            {
                short retVal = 0;
                FbConnection objConn = null;
                FbCommand objComm = null;
                FbParameter parmcatID = new FbParameter("@CATEGORY_ID", FbDbType.Integer);
                FbParameter parmCategory = new FbParameter("@CATEGORY", FbDbType.VarChar, 100);
                FbParameter parmRetVal = new FbParameter("@RET_VAL", FbDbType.Integer);
                parmRetVal.Direction = ParameterDirection.Output;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objComm = new FbCommand("UPDATE_URL_CATEGORY_TABLE", objConn);
                    objComm.CommandType = CommandType.StoredProcedure;
                    objComm.Parameters.Add(parmcatID);
                    objComm.Parameters.Add(parmCategory);
                    objComm.Parameters.Add(parmRetVal);
                    parmcatID.Value = intCat;
                    parmCategory.Value = strCategory;

                    objComm.ExecuteNonQuery();
                    objConn.Close();
                    retVal = (short)parmRetVal.Value;
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    objConn.Close();
                    objConn.Dispose();
                    if (objComm != null) objComm.Dispose();
                    objComm = null;
                    parmcatID = null;
                    parmCategory = null;
                    parmRetVal = null;
                    objConn = null;
                }
                return retVal;
            }
            public bool deleteCategory(int intCategory)
            {
                bool retVal = false;
                FbConnection objConn = null;
                FbCommand objComm = null;
                FbParameter parmcatID = new FbParameter("@CATEGORY_ID", FbDbType.Integer);
                FbParameter parmRetVal = new FbParameter("@RET_VAL", FbDbType.Integer);
                parmRetVal.Direction = ParameterDirection.Output;
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objComm = new FbCommand("DELETE_URL_CATEGORY", objConn);
                    objComm.CommandType = CommandType.StoredProcedure;
                    objComm.Parameters.Add(parmcatID);
                    objComm.Parameters.Add(parmRetVal);
                    parmcatID.Value = intCategory;

                    objComm.ExecuteNonQuery();
                    int intVal = (int)parmRetVal.Value;
                    if (intVal > 0)
                    {
                        retVal = true;
                    }
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    objConn.Close();
                    objConn.Dispose();
                    if (objComm != null) objComm.Dispose();
                    objComm = null;
                    parmcatID = null;
                    parmRetVal = null;
                    objConn = null;
                }
                return retVal;
            }
            /// <summary>
            /// Counts by category ID through CHECK_CATEGORY_COUNT and returns the scalar as an int.
            /// As in getURLfilterState, no result row gives 0 and a DBNull throws.
            /// </summary>
            public int CategoryUrlCount(int intCategory)
            {
                int intResult = 0;
                FbConnection objConn = null;
                FbCommand objCommand = null;
                FbParameter parmCatId = new FbParameter("@CATEGORY_ID", FbDbType.Integer);
                try
                {
                    objConn = new FbConnection(conn.bConnection.connectionString);
                    objConn.Open();
                    objCommand = new FbCommand("CHECK_CATEGORY_COUNT", objConn);
                    objCommand.CommandType = CommandType.StoredProcedure;
                    objCommand.Parameters.Add(parmCatId);
                    parmCatId.Value = intCategory;
                    intResult = Convert.ToInt32(objCommand.ExecuteScalar());
                }
                catch (Exception ex)
                {
                    clsLogToFile.WriteFile(Marshal.GetHRForException(ex).ToString() + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                    throw ex;
                }
                finally
                {
                    objConn.Close();
                    objConn.Dispose();
                    if (objCommand != null) objCommand.Dispose();
                    objConn = null;
                    objCommand = null;
                    parmCatId = null;
                }
                return intResult;
            }
        }    
    }     
}
