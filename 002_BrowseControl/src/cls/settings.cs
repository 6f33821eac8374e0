/*
 * Runs each per-group settings operation as a Firebird stored procedure, opening a fresh
 * connection from the shared string in conn.bConnection for every call. The get methods return an
 * open FbDataReader whose connection closes only when the caller closes that reader. The update,
 * insert and copy methods run their procedure and close the connection before returning.
 * applyPorts and applyBypassExes first run a delete procedure for the group and then call
 * InsertPort or InsertApplication once per ListView row, all in one transaction on one connection.
 * Every failure
 * is written to the error log with its HRESULT and stack trace and then rethrown to the caller.
 */
using System;
using System.Data;
using System.Windows.Forms;

using System.Runtime.InteropServices;
using FirebirdSql.Data.FirebirdClient;

namespace BrowseControl.cls
{
    /// <summary>
    /// Keeps no state between calls. Every method builds its own connection, command and
    /// parameters, so one instance can serve any number of calls.
    /// </summary>
    public class settings
    {
        /// <summary>
        /// Returns the rows of GET_GROUP_SHT_DETAILS for the group given by intGroupTag. The reader
        /// is still open on return and owns the connection through CommandBehavior.CloseConnection,
        /// so the caller must close or dispose it to release the connection.
        /// </summary>
        public FbDataReader getShutDownDetails(int intGroupTag)
        {
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParam = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbDataReader dbDR = null;
            try
            {
                // A new connection is opened for each call from the shared
                // conn.bConnection.connectionString, and the class never keeps one.
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbCmd = new FbCommand("GET_GROUP_SHT_DETAILS", dbConn);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add(dbParam);
                // The value is set after the parameter is added. It is only read when the command
                // executes, so this order has no effect on the result.
                dbParam.Value = intGroupTag;
                // CloseConnection ties the connection's lifetime to the reader. The connection is
                // therefore not closed in the finally block, because closing it there would leave
                // the returned reader unusable.
                dbDR = dbCmd.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch (Exception ex)
            {
                // dbDR is assigned by the last step of the try block, so on most failures it is
                // still null and only the connection and command need releasing.
                if (dbDR != null)
                {
                    if (!dbDR.IsClosed)
                        dbDR.Close();
                    dbDR = null;
                }
                dbConn.Close();
                dbConn.Dispose();
                if (dbCmd != null)
                    dbCmd.Dispose();
                dbConn = null;
                dbParam = null;
                dbCmd = null;
                // Logs the exception's HRESULT, message and stack trace as an error entry, then
                // rethrows so the caller still sees the failure. No value is returned on this
                // path.
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                // Only the local references are cleared. Nothing is disposed on success, because
                // the returned reader still depends on the open connection.
                dbParam = null;
                dbCmd = null;
            }
            return dbDR;
        }
        /// <summary>
        /// Follows the same pattern as getShutDownDetails, reading the rows of GET_GROUP_MESSAGES
        /// for the group. The caller owns the returned reader and, through it, the connection.
        /// </summary>
        public FbDataReader getMessages(int intGroupTag)
        {
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParam = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbDataReader dbDR = null;
            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbCmd = new FbCommand("GET_GROUP_MESSAGES", dbConn);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add(dbParam);
                dbParam.Value = intGroupTag;
                dbDR = dbCmd.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch (Exception ex)
            {
                if (dbDR != null)
                {
                    if (!dbDR.IsClosed)
                        dbDR.Close();
                    dbDR = null;
                }
                // Releases the connection opened above, since no reader leaves the method to take
                // ownership of it.
                dbConn.Close();
                dbConn.Dispose();
                if (dbCmd != null) dbCmd.Dispose();
                dbConn = null;
                dbParam = null;
                dbCmd = null;
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                dbParam = null;
                dbCmd = null;
            }
            return dbDR;
        }
        /// <summary>
        /// Saves the shutdown message and time for a group through UPDATE_SHT_DETAILS. It calls the
        /// same procedure as UpdateShutdownOptions, but its arguments are ordered message, time,
        /// group, and the time parameter is declared as FbDbType.Integer.
        /// </summary>
        public void UpdateShtDetails(string strShtMessage, int intShtTime, int intGroupIDval)
        {
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParam = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter dbParamGroupMsg = new FbParameter("@GROUP_SHT_MESSAGE", FbDbType.VarChar, 255);
            FbParameter dbParamGroupTime = new FbParameter("@GROUP_SHT_TIME", FbDbType.Integer);

            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbCmd = new FbCommand("UPDATE_SHT_DETAILS", dbConn);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add(dbParam);
                dbCmd.Parameters.Add(dbParamGroupMsg);
                dbCmd.Parameters.Add(dbParamGroupTime);
                dbParam.Value = intGroupIDval;
                dbParamGroupMsg.Value = strShtMessage;
                dbParamGroupTime.Value = intShtTime;

                // The row count from ExecuteNonQuery is ignored, so the method returns normally
                // even when no row for the group was changed.
                dbCmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                // The caller receives the same exception after it is logged. Nothing is retried.
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                // Running in finally, this releases the connection and command on both the success
                // and the failure path.
                dbConn.Close();
                dbConn.Dispose();
                if (dbCmd != null)
                    dbCmd.Dispose();
                dbConn = null;
                dbParam = null;
                dbParamGroupMsg = null;
                dbParamGroupTime = null;
                dbCmd = null;
            }
        }
        /// <summary>
        /// Writes a group's application-block message, blocked-URL message, display URL and two
        /// disable flags through UPDATE_GROUP_MESSAGES in one call.
        /// </summary>
        public void UpdateGroupMessages(string strAppMessage, string strBlockMessage, string strURL, short intDisUrlMsg, short intDisAppMsg, int intGroupIDval)
        {
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParam = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter dbParamAppMsg = new FbParameter("@APPBLOCKER_MESSAGE", FbDbType.VarChar, 255);
            FbParameter dbParamBlockMsg = new FbParameter("@BLOCKED_URL_MESSAGE", FbDbType.VarChar, 255);
            FbParameter dbParamDisAppMsg = new FbParameter("@DISABLE_APP_MESSAGE", FbDbType.SmallInt);
            FbParameter dbParamDisURLMsg = new FbParameter("@DISABLE_URL_MESSAGE", FbDbType.SmallInt);
            // The display URL is declared with a size of 200, shorter than the 255 used for the
            // two message texts.
            FbParameter dbParamGroupURL = new FbParameter("@GROUP_DISPLAY_URL", FbDbType.VarChar,200);

            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbCmd = new FbCommand("UPDATE_GROUP_MESSAGES", dbConn);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add(dbParam);
                dbCmd.Parameters.Add(dbParamAppMsg);
                dbCmd.Parameters.Add(dbParamBlockMsg);
                dbCmd.Parameters.Add(dbParamDisAppMsg);
                dbCmd.Parameters.Add(dbParamDisURLMsg);
                dbCmd.Parameters.Add(dbParamGroupURL);
                dbParam.Value = intGroupIDval;
                dbParamAppMsg.Value = strAppMessage;
                dbParamBlockMsg.Value = strBlockMessage;
                // The signature lists intDisUrlMsg before intDisAppMsg. Here intDisAppMsg goes to
                // @DISABLE_APP_MESSAGE and intDisUrlMsg to @DISABLE_URL_MESSAGE, so callers must
                // pass them in signature order.
                dbParamDisAppMsg.Value = intDisAppMsg;
                dbParamDisURLMsg.Value = intDisUrlMsg;
                dbParamGroupURL.Value = strURL;

                dbCmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                dbConn.Close();
                dbConn.Dispose();
                if (dbCmd != null) dbCmd.Dispose();
                dbConn = null;
                dbParam = null;
                dbParamAppMsg = null;
                dbParamBlockMsg = null;
                dbParamDisAppMsg = null;
                dbParamDisURLMsg = null;
                dbParamGroupURL = null;
                dbCmd = null;
            }
        }
        /// <summary>
        /// Returns the group's exempt programs from GET_GROUP_BYPASS_EXES, the list that
        /// applyBypassExes writes back. The caller must close the reader to release the connection.
        /// </summary>
        public FbDataReader getBypassEXEs(int intGroupTag)
        {
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParam = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbDataReader dbDR = null;
            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbCmd = new FbCommand("GET_GROUP_BYPASS_EXES", dbConn);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add(dbParam);
                dbParam.Value = intGroupTag;
                dbDR = dbCmd.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch (Exception ex)
            {
                // dbDR is not set to null here, but the catch always rethrows, so the reader is
                // never returned from this path.
                if (dbDR != null && !dbDR.IsClosed)
                    dbDR.Close();
                dbConn.Close();
                dbConn.Dispose();
                if (dbCmd != null) dbCmd.Dispose();
                dbConn = null;
                dbParam = null;
                dbCmd = null;
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                dbParam = null;
                dbCmd = null;
            }
            return dbDR;
        }
        /// <summary>
        /// Returns the group's filtered ports from GET_GROUP_PORTS, the list that applyPorts
        /// replaces. As with the other readers, the caller owns the connection through the returned
        /// reader.
        /// </summary>
        public FbDataReader getPorts(int intGroupTag)
        {
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParam = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbDataReader dbDR = null;
            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbCmd = new FbCommand("GET_GROUP_PORTS", dbConn);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add(dbParam);
                dbParam.Value = intGroupTag;
                dbDR = dbCmd.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch (Exception ex)
            {
                if (dbDR != null && !dbDR.IsClosed)
                    dbDR.Close();
                dbConn.Close();
                dbConn.Dispose();
                if (dbCmd != null) dbCmd.Dispose();
                dbConn = null;
                dbParam = null;
                dbCmd = null;
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                dbParam = null;
                dbCmd = null;
            }
            return dbDR;
        }
        /// <summary>
        /// Adds one port row for a group through INSERT_GROUP_PORT on its own connection.
        /// applyPorts calls an overload of it once per list row after clearing the group's ports. Calling it
        /// directly does not clear the existing rows first.
        /// </summary>
        public void InsertPort(string strPortType, int intFilterType, int intPortNo, int intGroupIDval)
        {
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParam = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter dbParamPortNo = new FbParameter("@PORT_NUMBER", FbDbType.Integer);
            FbParameter dbParamFilterType = new FbParameter("@FILTER_TYPE", FbDbType.Integer);
            // The port type is declared with a size of 30.
            FbParameter dbParamPortType = new FbParameter("@PORT_TYPE", FbDbType.VarChar, 30);
            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbCmd = new FbCommand("INSERT_GROUP_PORT", dbConn);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add(dbParam);
                dbCmd.Parameters.Add(dbParamPortNo);
                dbCmd.Parameters.Add(dbParamFilterType);
                dbCmd.Parameters.Add(dbParamPortType);
                dbParam.Value = intGroupIDval;
                dbParamPortNo.Value = intPortNo;
                dbParamFilterType.Value = intFilterType;
                dbParamPortType.Value = strPortType;
                dbCmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                dbConn.Close();
                dbConn.Dispose();
                if (dbCmd != null)
                    dbCmd.Dispose();
                dbConn = null;
                dbParam = null;
                dbParamPortNo = null;
                dbParamFilterType = null;
                dbParamPortType = null;
                dbCmd = null;
            }
        }
        /// <summary>
        /// Adds one exempt program with its description for a group through INSERT_GROUP_BYPASS_EXE
        /// on its own connection. The parameters are added in the order name, description, group,
        /// unlike the group-first order used by the other methods.
        /// </summary>
        public void InsertApplication(string strEXE, string strDesc, int intGroupIDval)
        {
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParamExeName = new FbParameter("@EXE_NAME", FbDbType.VarChar, 100);
            FbParameter dbParamExeDesc = new FbParameter("@EXE_DESC", FbDbType.VarChar, 150);
            FbParameter dbParamGroup = new FbParameter("@GROUP_ID", FbDbType.Integer);
            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbCmd = new FbCommand("INSERT_GROUP_BYPASS_EXE", dbConn);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add(dbParamExeName);
                dbCmd.Parameters.Add(dbParamExeDesc);
                dbCmd.Parameters.Add(dbParamGroup);
                dbParamExeName.Value = strEXE;
                dbParamExeDesc.Value = strDesc;
                dbParamGroup.Value = intGroupIDval;
                dbCmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                dbConn.Close();
                dbConn.Dispose();
                if (dbCmd != null) dbCmd.Dispose();
                dbConn = null;
                dbParamGroup = null;
                dbParamExeName = null;
                dbParamExeDesc = null;
                dbCmd = null;
            }
        }
        private void InsertPort(string strPortType, int intFilterType, int intPortNo, int intGroupIDval, FbTransaction dbTrans)
        {
            using (FbCommand dbCmd = new FbCommand("INSERT_GROUP_PORT", dbTrans.Connection, dbTrans))
            {
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add("@GROUP_ID", FbDbType.Integer).Value = intGroupIDval;
                dbCmd.Parameters.Add("@PORT_NUMBER", FbDbType.Integer).Value = intPortNo;
                dbCmd.Parameters.Add("@FILTER_TYPE", FbDbType.Integer).Value = intFilterType;
                dbCmd.Parameters.Add("@PORT_TYPE", FbDbType.VarChar, 30).Value = strPortType;
                dbCmd.ExecuteNonQuery();
            }
        }
        private void InsertApplication(string strEXE, string strDesc, int intGroupIDval, FbTransaction dbTrans)
        {
            using (FbCommand dbCmd = new FbCommand("INSERT_GROUP_BYPASS_EXE", dbTrans.Connection, dbTrans))
            {
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add("@EXE_NAME", FbDbType.VarChar, 100).Value = strEXE;
                dbCmd.Parameters.Add("@EXE_DESC", FbDbType.VarChar, 150).Value = strDesc;
                dbCmd.Parameters.Add("@GROUP_ID", FbDbType.Integer).Value = intGroupIDval;
                dbCmd.ExecuteNonQuery();
            }
        }
        /// <summary>
        /// Replaces a group's port list with the rows of lvwPort. DELETE_GROUP_PORTS removes the
        /// existing rows, and then each ListView item is inserted through InsertPort. Column 0
        /// holds the port number, column 1 the port type and column 2 the filter name.
        /// </summary>
        public void applyPorts(ListView lvwPort, int intGroupIDval)
        {
            int iPortVal;
            int iFilterType;
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParam = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbTransaction dbTrans = null;
            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbTrans = dbConn.BeginTransaction();
                dbCmd = new FbCommand("DELETE_GROUP_PORTS", dbConn, dbTrans);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add(dbParam);
                dbParam.Value = intGroupIDval;
                dbCmd.ExecuteNonQuery();
                // The delete and every insert share one transaction, which is committed only
                // after the last row is written.
                foreach (ListViewItem lvwItem in lvwPort.Items)
                {
                    // The item text is trimmed and parsed, so " 8080 " becomes 8080. Non-numeric
                    // text throws a FormatException, which is logged and rethrown below, and the
                    // delete is not committed.
                    iPortVal = Convert.ToInt32(lvwItem.Text.Trim());
                    // Only the exact text "HTTP Filter" maps to filter type 1, and every other
                    // value, including an empty column, maps to 4. Rows need at least three
                    // columns, otherwise SubItems[2] throws.
                    if (lvwItem.SubItems[2].Text == "HTTP Filter")
                        iFilterType = 1;
                    else
                        iFilterType = 4;
                    // Each insert runs in the delete's transaction. If one insert fails, nothing
                    // is committed and the group keeps its previous ports.
                    InsertPort(lvwItem.SubItems[1].Text, iFilterType, iPortVal, intGroupIDval, dbTrans);
                }
                dbTrans.Commit();
                dbConn.Close();
            }
            catch (Exception ex)
            {
                // The connection and command are released here, which also rolls back an
                // uncommitted transaction. Clearing dbConn then makes the finally block skip them.
                if (dbConn != null)
                {
                    dbConn.Close();
                    dbConn.Dispose();
                }
                if (dbCmd != null)
                    dbCmd.Dispose();
                dbConn = null;
                dbParam = null;
                dbCmd = null;
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                // On success dbConn is still set, so the already closed connection and the delete
                // command are disposed here.
                if (dbConn != null)
                {
                    dbConn.Close();
                    dbConn.Dispose();
                    if (dbCmd != null) dbCmd.Dispose();
                }
                dbConn = null;
                dbParam = null;
                dbCmd = null;
            }
        }
        /// <summary>
        /// Replaces the group's exempt programs with the rows of lvwApplication, using the same
        /// delete-then-insert order as applyPorts. Column 0, trimmed, is the program name and
        /// column 1 is the description.
        /// </summary>
        public void applyBypassExes(ListView lvwApplication, int intGroupIDval)
        {
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParam = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbTransaction dbTrans = null;
            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbTrans = dbConn.BeginTransaction();
                dbCmd = new FbCommand("DELETE_GROUP_BYPASS_EXES", dbConn, dbTrans);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add(dbParam);
                dbParam.Value = intGroupIDval;
                dbCmd.ExecuteNonQuery();
                foreach (ListViewItem lvwItem in lvwApplication.Items)
                {
                    // Only the name is trimmed, and the description is passed exactly as shown.
                    // Rows need a second column, otherwise SubItems[1] throws and nothing is committed.
                    InsertApplication(lvwItem.Text.Trim(), lvwItem.SubItems[1].Text, intGroupIDval, dbTrans);
                }
                dbTrans.Commit();
                dbConn.Close();

            }
            catch (Exception ex)
            {
                // As in applyPorts, the connection and command are released here and the null
                // reference then stops the finally block from closing or disposing them again.
                if (dbConn != null)
                {
                    dbConn.Close();
                    dbConn.Dispose();
                }
                if (dbCmd != null)
                    dbCmd.Dispose();
                dbConn = null;
                dbParam = null;
                dbCmd = null;
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                if (dbConn != null)
                {
                    dbConn.Close();
                    dbConn.Dispose();
                    if (dbCmd != null) dbCmd.Dispose();
                }
                dbConn = null;
                dbParam = null;
                dbCmd = null;
            }
        }
        public bool CopySetting(int IntSetting, int intSourceGroup, int intDestinationGroup)
        {
            bool blnReturnVal = false;
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParamSetting = new FbParameter("@SETTING", FbDbType.Integer);
            FbParameter dbParamSource = new FbParameter("@SOURCE", FbDbType.Integer);
            FbParameter dbParamDestination = new FbParameter("@DESTINATION", FbDbType.Integer);
            FbParameter dbParamRetVal = new FbParameter("@RET_VAL", FbDbType.Integer);
            // Marked as Output so that the value written by the procedure can be read back after
            // ExecuteNonQuery.
            dbParamRetVal.Direction = ParameterDirection.Output;

            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                // When comn.config.g_INTBCMODE is 1, the copy runs through COPY_SETTING_USER, and
                // otherwise through COPY_SETTING. Both receive the same four parameters.
                if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                    dbCmd = new FbCommand("COPY_SETTING_USER", dbConn);
                else
                    dbCmd = new FbCommand("COPY_SETTING", dbConn);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add(dbParamSetting);
                dbCmd.Parameters.Add(dbParamSource);
                dbCmd.Parameters.Add(dbParamDestination);
                dbCmd.Parameters.Add(dbParamRetVal);

                dbParamSetting.Value = IntSetting;
                dbParamSource.Value = intSourceGroup;
                dbParamDestination.Value = intDestinationGroup;
                dbCmd.ExecuteNonQuery();
                // Any positive return value, such as 1 or 3, yields true. A return of 0 or a
                // negative value leaves the result false.
                if ((int)dbParamRetVal.Value > 0)
                {
                    blnReturnVal = true;
                }
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                dbConn.Close();
                dbConn.Dispose();
                if (dbCmd != null)
                    dbCmd.Dispose();
                dbConn = null;
                dbCmd = null;
                dbParamSetting = null;
                dbParamSource = null;
                dbParamDestination = null;
                dbParamRetVal = null;
            }
            return blnReturnVal;
        }
        /// <summary>
        /// Returns the stored client update details from GET_CLIENT_UPDATE_INFO, which takes no
        /// parameters. As with the group readers, the caller must close the reader to release the
        /// connection.
        /// </summary>
        public FbDataReader GetClientUpdateInfo()
        {
            FbDataReader dbDR = null;
            FbCommand dbCmd = null;
            FbConnection dbConn = null;
            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbCmd = new FbCommand("GET_CLIENT_UPDATE_INFO", dbConn);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbDR = dbCmd.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch (Exception ex)
            {
                if (dbDR != null)
                {
                    if (!dbDR.IsClosed)
                        dbDR.Close();
                    dbDR = null;
                }
                // On failure the connection is closed here, because no reader leaves the method to
                // close it later.
                dbConn.Close();
                dbConn.Dispose();
                if (dbCmd != null)
                    dbCmd.Dispose();
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                // dbConn is neither cleared nor disposed on success. It stays open until the
                // returned reader is closed.
                dbCmd = null;
            }
            return dbDR;
        }
        /// <summary>
        /// Saves the client update path, updater user name, updater password and enable flag
        /// through UPDATE_CLIENT_INFO. Returns true only when the single value the procedure
        /// returns is exactly 1.
        /// </summary>
        public bool updateTheUpdateClientInfo(string strUpdatePath, string strUserName, string strUserPassword, short intUpdateRequired)
        {
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParamUpdatePath = null;
            FbParameter dbParamUserName = null;
            FbParameter dbParamUserPassword = null;
            FbParameter dbParamEnableUpdateRequired = null;
            int iRowsAffected;
            bool blnUpdated = false;
            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbCmd = new FbCommand("UPDATE_CLIENT_INFO", dbConn);
                dbCmd.CommandType = CommandType.StoredProcedure;
                // Unlike in the other methods, the parameters are created inside the try block.
                // The declared sizes are 255 for the path and password and 100 for the user name.
                // The password size applies to the string returned by crypto.EncryptString, not to
                // the text passed in.
                dbParamUpdatePath = new FbParameter("@UPDATEPATH", FbDbType.VarChar, 255);
                dbParamUserName = new FbParameter("@UPDATERUSERNAME", FbDbType.VarChar, 100);
                dbParamUserPassword = new FbParameter("@UPDATERUSERPASSWORD", FbDbType.VarChar, 255);
                dbParamEnableUpdateRequired = new FbParameter("@ENABLE_UPDATE", FbDbType.SmallInt);
                dbCmd.Parameters.Add(dbParamUpdatePath);
                dbCmd.Parameters.Add(dbParamUserName);
                dbCmd.Parameters.Add(dbParamUserPassword);
                dbCmd.Parameters.Add(dbParamEnableUpdateRequired);
                dbParamUpdatePath.Value = strUpdatePath;
                dbParamUserName.Value = strUserName;
                // The password is passed through crypto.EncryptString before binding, so the
                // stored value is that method's output rather than strUserPassword itself.
                dbParamUserPassword.Value = crypto.EncryptString(strUserPassword);
                dbParamEnableUpdateRequired.Value = intUpdateRequired;
                // ExecuteScalar reads the first column of the first row returned, and
                // Convert.ToInt32 turns a null result into 0. For example, 1 gives true, while 0
                // or 2 leave blnUpdated false.
                iRowsAffected = Convert.ToInt32(dbCmd.ExecuteScalar());
                if (iRowsAffected == 1)
                    blnUpdated = true;
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                dbConn.Close();
                dbConn.Dispose();
                if (dbCmd != null) dbCmd.Dispose();
                dbConn = null;
                dbParamUpdatePath = null;
                dbParamUserName = null;
                dbParamUserPassword = null;
                dbParamEnableUpdateRequired = null;
                dbCmd = null;
            }
            return blnUpdated;
        }
        /// <summary>
        /// Returns the group's filter options from GET_GROUP_FILTER_SETTINGS, the values that
        /// UpdateGroupFilterSettings writes back. The caller owns the reader and its connection.
        /// </summary>
        public FbDataReader getFilterSettings(int intGroupTag)
        {
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParam = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbDataReader dbDR = null;
            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbCmd = new FbCommand("GET_GROUP_FILTER_SETTINGS", dbConn);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add(dbParam);
                dbParam.Value = intGroupTag;
                dbDR = dbCmd.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch (Exception ex)
            {
                if (dbDR != null)
                {
                    if (!dbDR.IsClosed)
                        dbDR.Close();
                    dbDR = null;
                }
                dbConn.Close();
                dbConn.Dispose();
                if (dbCmd != null) dbCmd.Dispose();
                dbConn = null;
                dbParam = null;
                dbCmd = null;
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                dbParam = null;
                dbCmd = null;
            }
            return dbDR;
        }
        /// <summary>
        /// Writes the image and style flags, the three download-blocking flags and the always-block
        /// port value for a group through UPDATE_GROUP_FILTER_SETTINGS in one call.
        /// </summary>
        public void UpdateGroupFilterSettings(short intFilterImage, short intFilterStyle, short intBlockDownload, short intBlockVideoDownload, short intBlockAudioDownload,
            short intBlockPort, int intGroupIDval)
        {
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParam = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter dbParamAvoidImage = new FbParameter("@AVOID_IMAGE_FILTER", FbDbType.SmallInt);
            FbParameter dbParamDisableStyle = new FbParameter("@DISABLE_STYLE_FILTER", FbDbType.SmallInt);
            FbParameter dbParamBlockDownloads = new FbParameter("@BLOCK_DOWNLOADS", FbDbType.SmallInt);
            FbParameter dbParamBlockVideoDownloads = new FbParameter("@BLOCK_VIDEO_DOWNLOADS", FbDbType.SmallInt);
            FbParameter dbParamBlockAudioDownloads = new FbParameter("@BLOCK_AUDIO_DOWNLOADS", FbDbType.SmallInt);
            FbParameter dbParamAlwaysBlockPort = new FbParameter("@ALWAYS_BLOCK_PORT", FbDbType.VarChar, 100);
            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbCmd = new FbCommand("UPDATE_GROUP_FILTER_SETTINGS", dbConn);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add(dbParam);
                dbCmd.Parameters.Add(dbParamAvoidImage);
                dbCmd.Parameters.Add(dbParamDisableStyle);
                dbCmd.Parameters.Add(dbParamBlockDownloads);
                dbCmd.Parameters.Add(dbParamBlockVideoDownloads);
                dbCmd.Parameters.Add(dbParamBlockAudioDownloads);
                dbCmd.Parameters.Add(dbParamAlwaysBlockPort);
                dbParam.Value = intGroupIDval;
                dbParamAvoidImage.Value = intFilterImage;
                dbParamDisableStyle.Value = intFilterStyle;
                dbParamBlockDownloads.Value = intBlockDownload;
                dbParamBlockVideoDownloads.Value = intBlockVideoDownload;
                dbParamBlockAudioDownloads.Value = intBlockAudioDownload;
                dbParamAlwaysBlockPort.Value = intBlockPort;
                // As with the other updates, the affected row count is not checked, so a group id
                // with no row still returns normally.
                dbCmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                dbConn.Close();
                dbConn.Dispose();
                if (dbCmd != null) dbCmd.Dispose();
                dbConn = null;
                dbParam = null;
                dbParamAvoidImage = null;
                dbParamDisableStyle = null;
                dbParamBlockDownloads = null;
                dbParamBlockVideoDownloads = null;
                dbParamBlockAudioDownloads = null;
                dbParamAlwaysBlockPort = null;
                dbCmd = null;
            }
        }
        /// <summary>
        /// Runs UPDATE_SHT_DETAILS in the same way as UpdateShtDetails, but takes the time first
        /// and the group last. Both declare the time parameter as an Integer.
        /// </summary>
        public void UpdateShutdownOptions(int intShtTime, string strShtMsg, int intGroup)
        {
            FbConnection dbConn = null;
            FbCommand dbCmd = null;
            FbParameter dbParam = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter dbParamShtMessage = new FbParameter("@GROUP_SHT_MESSAGE", FbDbType.VarChar, 255);
            FbParameter dbParamShtTime = new FbParameter("@GROUP_SHT_TIME", FbDbType.Integer);
            try
            {
                dbConn = new FbConnection(conn.bConnection.connectionString);
                dbConn.Open();
                dbCmd = new FbCommand("UPDATE_SHT_DETAILS", dbConn);
                dbCmd.CommandType = CommandType.StoredProcedure;
                dbCmd.Parameters.Add(dbParam);
                dbCmd.Parameters.Add(dbParamShtMessage);
                dbCmd.Parameters.Add(dbParamShtTime);
                dbParam.Value = intGroup;
                dbParamShtMessage.Value = strShtMsg;
                dbParamShtTime.Value = intShtTime;
                dbCmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw (ex);
            }
            finally
            {
                dbConn.Close();
                dbConn.Dispose();
                if (dbCmd != null) dbCmd.Dispose();
                dbConn = null;
                dbParam = null;
                dbParamShtMessage = null;
                dbParamShtTime = null;
                dbCmd = null;
            }
        }
    }
}
