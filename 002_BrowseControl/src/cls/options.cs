/*
 * Reads and writes console settings through Firebird stored procedures, and each method opens its
 * own connection from conn.bConnection.connectionString. The reader methods (getGroups,
 * getGroupsOfUser, getConn, getOpSettings) return a live FbDataReader opened with CloseConnection,
 * so the caller takes over the connection and must close the reader. The write and scalar methods
 * open, run and close their connection within one call. Every failure is written through
 * comn.clsLogToFile with its HRESULT, message and stack trace, then rethrown. updatePassword and
 * checkPassword both take the operator id from comn.config.g_INTOPERATOR, so a password saved by
 * one is the password the other checks.
 */
using System;
using FirebirdSql.Data.FirebirdClient;

namespace BrowseControl.cls
{
    /// <summary>
    /// Holds no state of its own: every method builds its connection, command and parameters
    /// locally, so calls do not depend on each other's order.
    /// </summary>
    public class options
    {

        /// <summary>
        /// Returns the rows of GET_ALL_GROUPNAMES as an open reader; nothing is read here, so the
        /// caller decides how to read the group list.
        /// </summary>
        public FbDataReader getGroups()
        {
            FbConnection myConnection = null;
            FbCommand myCommand = null;
            FbDataReader myReader = null;
            try
            {
                myConnection = new FbConnection(conn.bConnection.connectionString); myConnection.Open();
                myCommand = new FbCommand("GET_ALL_GROUPNAMES", myConnection);
                myCommand.CommandType = System.Data.CommandType.StoredProcedure;
                // CloseConnection ties the connection's life to the reader, so when the caller
                // closes the reader the connection closes too; the connection object is never
                // stored anywhere else.
                myReader = myCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection);
            }
            catch (Exception exx)
            {
                // The reader can only be non-null here if ExecuteReader returned and a later
                // statement failed, so this close releases the connection it holds.
                if (myReader != null)
                {
                    if (!myReader.IsClosed) { myReader.Close(); } myReader = null;
                }
                if (myConnection != null) myConnection.Close(); myConnection = null; myCommand = null; comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(exx) + ": " + exx.Message + Environment.NewLine + exx.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true); throw exx;
            }
            finally
            {
                // Dropping the local command reference closes nothing, so the returned reader
                // stays usable.
                myCommand = null;
            }
            return myReader;
        }

        /// <summary>
        /// Lists the groups visible to the operator intUser as an open reader, which the caller
        /// must close to free the connection.
        /// </summary>
        public FbDataReader getGroupsOfUser(int intParent, int intUser)
        {
            FbConnection myConnection = null;
            FbCommand myCommand = null;
            FbDataReader myReader = null;
            FbParameter parOpId = new FbParameter("@OPERATOR_ID", FbDbType.Integer);
            FbParameter parSorted = new FbParameter("@SORTED", FbDbType.Integer);
            try
            {
                myConnection = new FbConnection(conn.bConnection.connectionString); myConnection.Open();
                // g_INTBCMODE chooses the procedure: a value of 1 runs SP_GET_GROUPS_OPERATOR_USER
                // and any other value runs SP_GET_GROUPS_OPERATOR. Both are called with the same
                // two parameters.
                if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode) myCommand = new FbCommand("SP_GET_GROUPS_OPERATOR_USER", myConnection);
                else myCommand = new FbCommand("SP_GET_GROUPS_OPERATOR", myConnection);
                myCommand.CommandType = System.Data.CommandType.StoredProcedure;
                myCommand.Parameters.Add(parOpId);
                myCommand.Parameters.Add(parSorted);
                // SORTED is always sent as 0, so ordering is left to the procedure's default.
                parOpId.Value = intUser; parSorted.Value = 0;
                myReader = myCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection);
            }
            catch (Exception exx)
            {
                if (myReader != null)
                {
                    if (!myReader.IsClosed) { myReader.Close(); } myReader = null;
                }
                // Closes the connection before rethrowing, because no reader was returned to take
                // ownership of it.
                myConnection.Close(); myConnection = null; myCommand = null; comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(exx) + ": " + exx.Message + Environment.NewLine + exx.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true); throw exx;
            }
            finally
            {
                parOpId = null; parSorted = null; myCommand = null;
            }
            return myReader;
        }

        /// <summary>
        /// Returns the connection settings rows from GET_SETTINGS_CONN as an open reader; the
        /// caller reads the fields and closes the reader, which also closes the connection.
        /// </summary>
        public FbDataReader getConn()
        {
            FbConnection myConnection = null;
            FbCommand myCommand = null;
            FbDataReader myReader = null;
            try
            {
                myConnection = new FbConnection(conn.bConnection.connectionString); myConnection.Open();
                myCommand = new FbCommand("GET_SETTINGS_CONN", myConnection);
                myCommand.CommandType = System.Data.CommandType.StoredProcedure;
                myReader = myCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection);
            }
            catch (Exception exx)
            {
                if (myReader != null)
                {
                    if (!myReader.IsClosed) { myReader.Close(); } myReader = null;
                }
                myConnection.Close(); myConnection = null; myCommand = null; comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(exx) + ": " + exx.Message + Environment.NewLine + exx.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true); throw exx;
            }
            finally
            {
                myCommand = null;
            }
            return myReader;
        }

        /// <summary>
        /// Writes both connection settings, the console port and the default group id, in one
        /// UPDATE_SETTINGS_CONN call. Compare UpdateConsolePort, which changes the port alone.
        /// </summary>
        public void UpdateSettings(int intConsolePortNo, int intAddToGroupId)
        {
            FbConnection myConnection = null;
            FbCommand myCommand = null;
            FbParameter parConsolePort = new FbParameter("@CONSOLE_PORT", FbDbType.Integer);
            FbParameter parGroupId = new FbParameter("@ADDTOGROUP", FbDbType.Integer);

            try
            {
                myConnection = new FbConnection(conn.bConnection.connectionString); myConnection.Open();
                myCommand = new FbCommand("UPDATE_SETTINGS_CONN", myConnection);
                myCommand.CommandType = System.Data.CommandType.StoredProcedure;
                myCommand.Parameters.Add(parConsolePort);
                myCommand.Parameters.Add(parGroupId);
                parConsolePort.Value = intConsolePortNo;
                parGroupId.Value = intAddToGroupId;
                // ExecuteNonQuery discards any row count, so a call that changes no rows still
                // returns without error.
                myCommand.ExecuteNonQuery();
            }
            catch (Exception exx)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(exx) + ": " + exx.Message + Environment.NewLine + exx.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true); throw exx;
            }
            finally
            {
                // Runs on both success and failure, so every call closes and disposes its
                // connection and command before it returns or rethrows.
                myConnection.Close(); myConnection.Dispose(); if (myCommand != null) myCommand.Dispose();
                myConnection = null; parConsolePort = null; parGroupId = null; myCommand = null;
            }
        }

        /// <summary>
        /// Changes only the console port through UPDATE_CONSOLE_PORT and leaves the default group
        /// as stored.
        /// </summary>
        public void UpdateConsolePort(int intConsolePortNo)
        {
            FbConnection myConnection = null;
            FbCommand myCommand = null;
            FbParameter parConsolePort = new FbParameter("@CONSOLE_PORT", FbDbType.Integer);
            try
            {
                myConnection = new FbConnection(conn.bConnection.connectionString); myConnection.Open();
                myCommand = new FbCommand("UPDATE_CONSOLE_PORT", myConnection);
                myCommand.CommandType = System.Data.CommandType.StoredProcedure;
                myCommand.Parameters.Add(parConsolePort);
                parConsolePort.Value = intConsolePortNo;
                myCommand.ExecuteNonQuery();
            }
            catch (Exception exx)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(exx) + ": " + exx.Message + Environment.NewLine + exx.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true); throw exx;
            }
            finally
            {
                myConnection.Close(); myConnection.Dispose(); if (myCommand != null) myCommand.Dispose();
                myConnection = null; parConsolePort = null; myCommand = null;
            }
        }

        /// <summary>
        /// Looks up a group's numeric id by its name. The value returned is whatever ExecuteScalar
        /// yields for GET_GROUPID, cast to int.
        /// </summary>
        public int getGroupId(string strGroupName)
        {
            FbConnection myConnection = null;
            FbCommand myCommand = null;
            // The name is sent as a fixed-width CHAR of 30, matching the width the procedure
            // expects for GROUP_NAME.
            FbParameter parGroupName = new FbParameter("@GROUP_NAME", FbDbType.Char, 30);
            FbParameter parGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
            try
            {
                myConnection = new FbConnection(conn.bConnection.connectionString); myConnection.Open();
                myCommand = new FbCommand("GET_GROUPID", myConnection);
                myCommand.CommandType = System.Data.CommandType.StoredProcedure;
                myCommand.Parameters.Add(parGroupName);
                myCommand.Parameters.Add(parGroupId);
                parGroupId.Direction = System.Data.ParameterDirection.Output;
                // Trimming makes padded input match the stored name; for example "  Lab  " is sent
                // as "Lab".
                parGroupName.Value = strGroupName.Trim();
                // If the procedure yields null or a value that is not a boxed int, the cast
                // throws; the catch logs that error and rethrows it. The finally still runs after
                // the return value is computed, so the connection is closed either way.
                return (int)myCommand.ExecuteScalar();
            }
            catch (Exception exx)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(exx) + ": " + exx.Message + Environment.NewLine + exx.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true); throw exx;
            }
            finally
            {
                myConnection.Close(); myConnection.Dispose(); if (myCommand != null) myCommand.Dispose();
                myConnection = null; myCommand = null; parGroupName = null; parGroupId = null;
            }
        }

        /// <summary>
        /// Replaces the stored password of the operator in comn.config.g_INTOPERATOR. The plain
        /// text is passed through crypto.EncryptString first, so only the encrypted form reaches
        /// the database.
        /// </summary>
        public void updatePassword(string strNewPass)
        {
            FbConnection myConnection = null;
            FbCommand myCommand = null;
            FbParameter parOpId = new FbParameter("@OPERATOR_ID", FbDbType.Integer);
            // The parameter is CHAR of 256, which is room for the encrypted string rather than the
            // plain one.
            FbParameter parPassword = new FbParameter("@OPERATOR_PASSWORD", FbDbType.Char, 256);
            try
            {
                myConnection = new FbConnection(conn.bConnection.connectionString); myConnection.Open();
                myCommand = new FbCommand("UPDATE_SETTINGS_PASS", myConnection);
                myCommand.CommandType = System.Data.CommandType.StoredProcedure;
                myCommand.Parameters.Add(parOpId);
                myCommand.Parameters.Add(parPassword);
                parOpId.Value = comn.config.g_INTOPERATOR;
                parPassword.Value = crypto.EncryptString(strNewPass);
                myCommand.ExecuteNonQuery();
            }
            catch (Exception exx)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(exx) + ": " + exx.Message + Environment.NewLine + exx.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true); throw exx;
            }
            finally
            {
                myConnection.Close(); myConnection.Dispose(); if (myCommand != null) myCommand.Dispose();
                myConnection = null; myCommand = null; parPassword = null; parOpId = null;
            }
        }

        /// <summary>
        /// Returns true only when the decrypted stored password of the current operator equals
        /// strPassword exactly; the comparison is ordinal and case-sensitive.
        /// </summary>
        public Boolean checkPassword(String strPassword)
        {
            Boolean blnReturn = false;
            try
            {
                // getPassword opens and closes its own connection and already logs its errors, so
                // a failure there is logged once by getPassword and once more here before it is
                // rethrown.
                string stDBPass = getPassword(comn.config.g_INTOPERATOR);
                // An empty stored password never matches, not even an empty input. So an operator
                // with no password stored always fails this check, and an input of "" is always
                // rejected.
                if (stDBPass != "")
                    if (stDBPass == strPassword) blnReturn = true;
            }
            catch (Exception exx)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(exx) + ": " + exx.Message + Environment.NewLine + exx.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true); throw exx;
            }
            return blnReturn;
        }

        /// <summary>
        /// Fetches an operator's password from GET_OPERATOR_PASSWORD and returns it decrypted. An
        /// empty stored value comes back as "" without decryption.
        /// </summary>
        public string getPassword(int intOpId)
        {
            FbConnection myConnection = null;
            FbCommand myCommand = null;
            FbParameter parOpId = new FbParameter("@OPERATOR_ID", FbDbType.Integer);
            string stPass;
            try
            {
                myConnection = new FbConnection(conn.bConnection.connectionString); myConnection.Open();
                myCommand = new FbCommand("GET_OPERATOR_PASSWORD", myConnection);
                myCommand.CommandType = System.Data.CommandType.StoredProcedure;
                myCommand.Parameters.Add(parOpId);
                parOpId.Value = intOpId;
                // ExecuteScalar yields the first column of the first row, and the cast to string
                // expects a text value in that column.
                stPass = (string)myCommand.ExecuteScalar();
                // Decryption is skipped for "" because the empty string stands for "no password",
                // which checkPassword relies on to refuse every input.
                if (stPass != "")
                {
                    stPass = crypto.DecryptString(stPass);
                }
            }
            catch (Exception exx)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(exx) + ": " + exx.Message + Environment.NewLine + exx.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true); throw exx;
            }
            finally
            {
                myConnection.Close(); myConnection.Dispose(); if (myCommand != null) myCommand.Dispose();
                myConnection = null; parOpId = null; myCommand = null;
            }
            return stPass;
        }

        /// <summary>
        /// Returns the stored layout and view settings of operator intOpId as an open reader.
        /// Closing it also closes the connection, because of CloseConnection.
        /// </summary>
        public FbDataReader getOpSettings(int intOpId)
        {
            FbConnection myConnection = null;
            FbCommand myCommand = null;
            FbParameter parOpId = new FbParameter("@OPERATOR_ID", FbDbType.Integer);
            FbDataReader myReader = null;
            try
            {
                myConnection = new FbConnection(conn.bConnection.connectionString); myConnection.Open();
                myCommand = new FbCommand("GET_OPERATOR_TABLE", myConnection);
                myCommand.CommandType = System.Data.CommandType.StoredProcedure;
                myCommand.Parameters.Add(parOpId);
                parOpId.Value = intOpId;
                myReader = myCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection);
            }
            catch (Exception exx)
            {
                // Like getGroupsOfUser, this catch also closes the connection when
                // ExecuteReader itself fails, since no reader takes ownership of it.
                if (myReader != null)
                {
                    if (!myReader.IsClosed) { myReader.Close(); } myReader = null;
                }
                if (myConnection != null) myConnection.Close();
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(exx) + ": " + exx.Message + Environment.NewLine + exx.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true); throw exx;
            }
            finally
            {
                parOpId = null;
            }
            return myReader;
        }

        /// <summary>
        /// Saves one operator's whole window layout, column widths, tree selection, list view and
        /// sort settings in one UPDATE_OPERATOR_TABLE call. Every value is overwritten on each
        /// call, so callers must pass current values for all of them, not only the ones that
        /// changed.
        /// </summary>
        public void updateOpSettings(int intOpId, int intLstWndState, int intWndLeft, int intWndTop, int intWndWidth, int intWndHeight, int intTreewidth, int intAlsWidth, int intCmpWidth, int intGrpWidth, int g_cINTIPWIDTH, int intConWidth, int intStatWidth, int intSelNode, short intSelItem, int intLstView, short intTreeSort, short intListSortColumn, short intListSortOrder)
        {
            FbConnection myConnection = null;
            FbCommand myCommand = null;
            FbParameter parOpId = new FbParameter("@OPERATOR_ID", FbDbType.Integer);
            FbParameter parLstWndState = new FbParameter("@LAST_WINDOW_STATE", FbDbType.Integer);
            FbParameter parWndLeft = new FbParameter("@WINDOW_LEFT", FbDbType.Integer);
            FbParameter parWndTop = new FbParameter("@WINDOW_TOP", FbDbType.Integer);
            FbParameter parWndWidth = new FbParameter("@WINDOW_WIDTH", FbDbType.Integer);
            FbParameter parWndHeight = new FbParameter("@WINDOW_HEIGHT", FbDbType.Integer);
            FbParameter parAlsWidth = new FbParameter("@ALIAS_WIDTH", FbDbType.Integer);
            FbParameter parTreewidth = new FbParameter("@TREEVIEW_WIDTH", FbDbType.Integer);
            FbParameter parCmpWidth = new FbParameter("@COMPUTER_WIDTH", FbDbType.Integer);
            FbParameter parGrpWidth = new FbParameter("@GROUP_WIDTH", FbDbType.Integer);
            FbParameter parIpWidth = new FbParameter("@IP_WIDTH", FbDbType.Integer);
            FbParameter parConWidth = new FbParameter("@CONNECTION_WIDTH", FbDbType.Integer);
            FbParameter parStatWidth = new FbParameter("@STATUS_WIDTH", FbDbType.Integer);
            FbParameter parSelNode = new FbParameter("@SELECTED_TREE_NODE", FbDbType.Integer);
            // SELECTED_TREE_ITEM and the three sort fields are SMALLINT, which is why those
            // arguments are short.
            FbParameter parSelItem = new FbParameter("@SELECTED_TREE_ITEM", FbDbType.SmallInt);
            FbParameter parViewType = new FbParameter("@LISTVIEW_VIEW_TYPE", FbDbType.Integer);
            FbParameter parTreeSort = new FbParameter("@TREE_SORT", FbDbType.SmallInt);
            FbParameter parLstSort = new FbParameter("@LIST_SORT", FbDbType.SmallInt);
            FbParameter parLstSrtOrd = new FbParameter("@LIST_SORT_ORDER", FbDbType.SmallInt);

            try
            {
                myConnection = new FbConnection(conn.bConnection.connectionString); myConnection.Open();
                myCommand = new FbCommand("UPDATE_OPERATOR_TABLE", myConnection);
                myCommand.CommandType = System.Data.CommandType.StoredProcedure;
                // Values are bound in the order they are added here, not the order the parameters
                // are declared above, so tree width goes before alias width. Any reordering must
                // match the procedure's parameter list.
                myCommand.Parameters.Add(parOpId);
                myCommand.Parameters.Add(parLstWndState);
                myCommand.Parameters.Add(parWndLeft);
                myCommand.Parameters.Add(parWndTop);
                myCommand.Parameters.Add(parWndWidth);
                myCommand.Parameters.Add(parWndHeight);
                myCommand.Parameters.Add(parTreewidth);
                myCommand.Parameters.Add(parAlsWidth);
                myCommand.Parameters.Add(parCmpWidth);
                myCommand.Parameters.Add(parGrpWidth);
                myCommand.Parameters.Add(parIpWidth);
                myCommand.Parameters.Add(parConWidth);
                myCommand.Parameters.Add(parStatWidth);
                myCommand.Parameters.Add(parSelNode);
                myCommand.Parameters.Add(parSelItem);
                myCommand.Parameters.Add(parViewType);
                myCommand.Parameters.Add(parTreeSort);
                myCommand.Parameters.Add(parLstSort);
                myCommand.Parameters.Add(parLstSrtOrd);

                parOpId.Value = intOpId;
                parLstWndState.Value = intLstWndState;
                parWndLeft.Value = intWndLeft;
                parWndTop.Value = intWndTop;
                parWndWidth.Value = intWndWidth;
                parWndHeight.Value = intWndHeight;
                parTreewidth.Value = intTreewidth;
                parAlsWidth.Value = intAlsWidth;
                parCmpWidth.Value = intCmpWidth;
                parGrpWidth.Value = intGrpWidth;
                parIpWidth.Value = g_cINTIPWIDTH;
                parConWidth.Value = intConWidth;
                parStatWidth.Value = intStatWidth;
                parSelNode.Value = intSelNode;
                // Only a 0 or 1 flag is stored, not the item itself. intSelItem 3 or 4 is saved as
                // 1, and any other value, for example 2 or 0, is saved as 0.
                switch (intSelItem)
                {
                    case 3:
                    case 4: parSelItem.Value = 1; break;
                    default: parSelItem.Value = 0; break;
                }
                parViewType.Value = intLstView;
                parTreeSort.Value = intTreeSort;
                parLstSort.Value = intListSortColumn;
                parLstSrtOrd.Value = intListSortOrder;

                // All nineteen values are written in one statement, so the operator's row either
                // takes all of them or, on error, the call logs and rethrows.
                myCommand.ExecuteNonQuery();
            }
            catch (Exception exx)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(exx) + ": " + exx.Message + Environment.NewLine + exx.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true); throw exx;
            }
            finally
            {
                // Closes and disposes the connection and command on every exit path; the nulling
                // afterwards only clears local references.
                myConnection.Close(); myConnection.Dispose(); if (myCommand != null) myCommand.Dispose();
                myCommand = null; parOpId = null; parLstWndState = null; parWndLeft = null; parWndTop = null; parWndWidth = null; parWndHeight = null; parTreewidth = null; parAlsWidth = null; parCmpWidth = null; parGrpWidth = null; parIpWidth = null; parConWidth = null; parStatWidth = null; parSelNode = null; parViewType = null; parTreeSort = null; parLstSort = null; parLstSrtOrd = null; myConnection = null;
            }
        }
    }
}
