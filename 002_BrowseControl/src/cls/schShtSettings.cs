/*
 * Reads and writes shutdown and restart schedules for groups in a Firebird database, always
 * through stored procedures. Each method opens its own connection from the shared connection
 * string, and every failure is logged with its HRESULT, message and stack trace, then rethrown to
 * the caller. getShtSchedulerState and updateShtScheduler read and set a group's on/off flag.
 * ApplyScheduler calls a delete procedure for the group, then hands each list row to AddSchedule,
 * which opens a separate connection for its insert.
 */
using System;
using System.Runtime.InteropServices;
using FB = FirebirdSql.Data.FirebirdClient;
using System.Windows.Forms;

namespace BrowseControl.cls
{

    public class schShtSettings
    {
        public short m_cINTDAILYSCH = 1;
        public short m_cINTWEEKLYSCH = 2;

        /// <summary>
        /// Returns an open reader over the group's schedules; the caller must close it, since
        /// CloseConnection ties the connection's lifetime to the reader.
        /// </summary>
        public FB.FbDataReader getShtSchedules(int intGroup)
        {
            FB.FbCommand objDBCmd = null;
            FB.FbDataReader objDataReader = null;
            FB.FbConnection Conn = null;

            FB.FbParameter objDBParam1 = new FB.FbParameter("@GROUP_ID", FB.FbDbType.Integer);

            try
            {
                Conn = new FB.FbConnection(BrowseControl.conn.bConnection.connectionString);
                Conn.Open();

                    
                // A configured mode of 1 reads the schedules through the user-group procedure, and
                // any other mode uses the group procedure; both take the same @GROUP_ID.
                if(Convert.ToInt32(BrowseControl.comn.config.g_INTBCMODE) == 1)
                {
                    objDBCmd = new FB.FbCommand("GET_USERGROUP_SHT_SCHEDULER", Conn);
                }
                else
                {
                    objDBCmd = new FB.FbCommand("GET_GROUP_SHT_SCHEDULER", Conn);
                }

                objDBCmd.CommandType = System.Data.CommandType.StoredProcedure;
                objDBCmd.Parameters.Add(objDBParam1);
                objDBParam1.Value = intGroup;
               

                // The connection is left open on success because the returned reader still needs
                // it, which is why the finally block does not close it.
                objDataReader = objDBCmd.ExecuteReader(System.Data.CommandBehavior.CloseConnection);
                return objDataReader;
            }
            catch (Exception ex)
            {
                if (Conn != null)
                {
                    Conn.Close();
                    Conn.Dispose();
                }
                if (objDBCmd != null)
                    objDBCmd.Dispose();
                Conn = null;
                objDBParam1 = null;
                objDBCmd = null;
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + "\r\n" + ex.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                objDBParam1 = null;
                objDBCmd = null;
            }
        }
        /// <summary>
        /// Only a stored value of exactly 1 means enabled.
        /// </summary>
        public bool getShtSchedulerState(int intGroupValue)
        {
            FB.FbCommand objDBCmd = null;
            FB.FbConnection Conn = null;
            int intreturnType;
            FB.FbParameter objDBParam1 = new FB.FbParameter("@GROUP_ID", FB.FbDbType.Integer);
            try
            {
                Conn = new FB.FbConnection(BrowseControl.conn.bConnection.connectionString);
                Conn.Open();
                objDBCmd = new FB.FbCommand("GET_ENABLE_SHT_SCH", Conn);
                objDBCmd.CommandType = System.Data.CommandType.StoredProcedure;
                objDBCmd.Parameters.Add(objDBParam1);
                objDBParam1.Value = intGroupValue;
                // If no row comes back, ExecuteScalar returns null, and Convert.ToInt32 turns that
                // into 0, so the method returns false.
                intreturnType = Convert.ToInt32(objDBCmd.ExecuteScalar());
                if (intreturnType == 1)
                    return true;
                else
                    return false;
            }
            catch (Exception ex)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": "+ ex.Message +"\r\n" + ex.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                if (Conn != null)
                {
                    Conn.Close();
                    Conn.Dispose();
                }
                if (objDBCmd != null)
                    objDBCmd.Dispose();
                Conn = null;
                objDBParam1 = null;
                objDBCmd = null;
            }
        }
        public void updateShtScheduler(int intGroupTag, int intSchedulerType)
        {
            FB.FbConnection Conn = null;
            FB.FbCommand objDBCmd = null;
            FB.FbParameter objDBParam1 = new FB.FbParameter("@GROUP_ID", FB.FbDbType.Integer);
            FB.FbParameter objDBParam2 = new FB.FbParameter("@ENABLE_SHT_SCH", FB.FbDbType.SmallInt);
            try
            {
                Conn = new FB.FbConnection(BrowseControl.conn.bConnection.connectionString);
                Conn.Open();
                objDBCmd = new FB.FbCommand("UPDATE_SHT_SCH", Conn);
                objDBCmd.CommandType = System.Data.CommandType.StoredProcedure;
                objDBCmd.Parameters.Add(objDBParam1);
                objDBCmd.Parameters.Add(objDBParam2);
                objDBParam1.Value = intGroupTag;
                objDBParam2.Value = intSchedulerType;
                objDBCmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + "\r\n" + ex.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                if (Conn != null)
                {
                    Conn.Close();
                    Conn.Dispose();
                }
                if (objDBCmd != null)
                    objDBCmd.Dispose();
                Conn = null;
                objDBParam1 = null;
                objDBParam2 = null;
                objDBCmd = null;
            }
        }
        /// <summary>
        /// Calls the delete procedure for the group first, then inserts one schedule for every row
        /// in the list, so afterwards the stored entries match the list.
        /// </summary>
        public void ApplyScheduler(ListView lvwLst, int intGroupIdval)
        {
            FB.FbConnection Conn = null;
            FB.FbCommand objDBCmd = null;
            short intSchType = 0;
            short intWeeks = 0;
            short intType = 0;

            FB.FbParameter objDBParam1 = new FB.FbParameter("@GROUP_ID", FB.FbDbType.Integer);
            FB.FbParameter objDBParam2 = new FB.FbParameter("@RET_VAL", FB.FbDbType.Integer);
            try
            {
                Conn = new FB.FbConnection(BrowseControl.conn.bConnection.connectionString);
                Conn.Open();
                objDBCmd = new FB.FbCommand("DELETE_GROUP_SHT_SCHEDULER", Conn);
                objDBCmd.CommandType = System.Data.CommandType.StoredProcedure;
                
                // The delete procedure reports back through this output parameter, and its value
                // decides whether any rows are inserted.
                objDBParam2.Direction = System.Data.ParameterDirection.Output;  

                objDBCmd.Parameters.Add(objDBParam1);
                objDBCmd.Parameters.Add(objDBParam2);

                objDBParam1.Value = intGroupIdval;

                objDBCmd.ExecuteNonQuery();

                // The connection is closed before the loop because each AddSchedule call opens its
                // own; the second Close in finally has nothing left to do.
                Conn.Close();

                // No row is inserted unless the returned value is greater than zero.
                if ((int)objDBParam2.Value > 0)
                {
                    foreach (ListViewItem item in lvwLst.Items)
                    {

                        // An item whose text is neither Daily nor Weekly keeps the type and week
                        // value from the item before it, or 0 for the first item.
                        if (item.Text == "Daily")
                        {
                            intSchType = m_cINTDAILYSCH;
                            intWeeks = 0;
                        }
                        else if (item.Text == "Weekly")
                        {
                            intSchType = m_cINTWEEKLYSCH;
                            // The week value comes from the item's Tag. A null Tag gives 0, and
                            // text that is not a number throws a FormatException.
                            intWeeks =Convert.ToInt16(item.Tag);
                        }

                        // Any text other than Shutdown is sent as type 2. Each row must have at
                        // least three subitems, or the index throws.
                        if (item.SubItems[1].Text == "Shutdown")
                        {
                            intType = 1;
                        }
                        else
                        {
                            intType = 2;
                        }

                        // The time text is trimmed before parsing. If one row fails, the loop
                        // stops, and the rows before it have already been sent by their own calls.
                        AddSchedule(intGroupIdval, intSchType, intType, item.SubItems[2].Text.Trim(), intWeeks);
                    }
                }
            }
            catch (Exception ex)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + "\r\n" + ex.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                if (Conn != null)
                {
                    Conn.Close();
                    Conn.Dispose();
                }
                if (objDBCmd != null)
                    objDBCmd.Dispose();
                Conn = null;
                objDBCmd = null;
                objDBParam1 = null;
                objDBParam2 = null;
            }
        }

        /// <summary>
        /// Inserts a single schedule entry. intWeeks is 0 for daily entries and the Tag value for
        /// weekly ones when called from ApplyScheduler.
        /// </summary>
        public void AddSchedule(int intGroup, short intDailyWeekly, short intType, string strtime, short intWeeks)
        {
            FB.FbConnection Conn = null;
            FB.FbCommand objDBCmd = null;
            FB.FbParameter objDBParam1 = new FB.FbParameter("@GROUP_ID", FB.FbDbType.Integer);
            FB.FbParameter objDBParam2 = new FB.FbParameter("@DAILY_WEEKLY", FB.FbDbType.SmallInt);
            FB.FbParameter objDBParam3 = new FB.FbParameter("@WEEKDAYS", FB.FbDbType.SmallInt);
            FB.FbParameter objDBParam4 = new FB.FbParameter("@SCHEDULER_TYPE", FB.FbDbType.SmallInt);
            FB.FbParameter objDBParam5 = new FB.FbParameter("@SCH_TIME", FB.FbDbType.Time);


            try
            {
                Conn = new FB.FbConnection(BrowseControl.conn.bConnection.connectionString);
                Conn.Open();
                objDBCmd = new FB.FbCommand("INSERT_GROUP_SHT_SCHEDULER", Conn);
                objDBCmd.CommandType = System.Data.CommandType.StoredProcedure;
                objDBCmd.Parameters.Add(objDBParam1);
                objDBCmd.Parameters.Add(objDBParam2);
                objDBCmd.Parameters.Add(objDBParam3);
                objDBCmd.Parameters.Add(objDBParam4);
                objDBCmd.Parameters.Add(objDBParam5);

                objDBParam1.Value = intGroup;
                objDBParam2.Value = intDailyWeekly;
                objDBParam3.Value = intWeeks;
                objDBParam4.Value = intType;

                // Convert.ToDateTime parses the text with the current culture, so "22:30" becomes
                // today's date at 22:30 for the Time-typed parameter, and unparseable text throws.
                objDBParam5.Value = Convert.ToDateTime(strtime);

                objDBCmd.ExecuteNonQuery();

            }
            catch (Exception ex)
            {
                BrowseControl.comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + "\r\n" + ex.StackTrace, BrowseControl.comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                if (Conn != null)
                {
                    Conn.Close();
                    Conn.Dispose();
                }
                if (objDBCmd != null)
                    objDBCmd.Dispose();
                Conn = null;
                objDBParam1 = null;
                objDBParam2 = null;
                objDBParam3 = null;
                objDBParam4 = null;
                strtime = null;
            }
        }
    }
}
