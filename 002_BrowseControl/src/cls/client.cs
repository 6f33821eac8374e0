/*
 * Reads and writes a group's client settings and client password through Firebird stored
 * procedures. Each method opens its own connection from conn.bConnection.connectionString. The
 * read method returns an open data reader, and the caller owns it: closing the reader also closes
 * its connection. The two write methods close and dispose their connection and command in finally,
 * whether or not the call succeeds. Every method logs a failure to file with its HRESULT, message
 * and stack trace, then throws it on to the caller.
 */
using System;
using FirebirdSql.Data.FirebirdClient;

//*****************************************************
//*  OBJECT CLASS
//*  client
//*  
//*  COMMENTS: CLIENT OBJECT
//*****************************************************/
namespace BrowseControl.cls
{
    /// <summary>
    /// Holds no fields, so calls share no state; each call builds its own connection, command and
    /// parameters.
    /// </summary>
    public class client
    {
        /// <summary>
        /// Runs GET_CLIENTSETTINGS_GROUP for the given group id and returns the reader before any
        /// row is read, so the caller must read it and then close it.
        /// </summary>
        public FbDataReader getClientSettings(int intGroupIdVal)
        {
            FbConnection selectConnection = null;
            FbCommand selectCommand = null;
            FbParameter GROUP_ID = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbDataReader returnReader = null;

            try
            {
                selectConnection = new FbConnection(conn.bConnection.connectionString);
                selectConnection.Open();

                selectCommand = new FbCommand("GET_CLIENTSETTINGS_GROUP", selectConnection);
                selectCommand.CommandType = System.Data.CommandType.StoredProcedure;

                selectCommand.Parameters.Add(GROUP_ID);

                GROUP_ID.Value = intGroupIdVal;

                // CloseConnection ties the connection to the reader, which is why the connection
                // stays open here on success and closes only when the caller closes the reader.
                returnReader = selectCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection);

            }
            catch (Exception ex)
            {
                //Lets close and dereference our return reader if an exception occurs.
                if (returnReader != null)
                {
                    if (!returnReader.IsClosed) { returnReader.Close(); }
                    returnReader = null;
                }

                //Lets Make sure everything is closed and disposed off
                if (selectConnection != null)
                {
                    selectConnection.Close();
                    selectConnection.Dispose();
                }
                if (selectCommand != null) { selectCommand.Dispose(); }
                selectConnection = null;

                // The logged text is the HRESULT, then ": ", then the message, a line break and
                // the stack trace.
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                GROUP_ID = null;
                // On success only the local references are cleared; the connection must stay open
                // for the returned reader.
                selectCommand = null;
            }

            return returnReader;
        }

        /// <summary>
        /// Writes the five switches for one group through UPDATE_CLIENT_SETTINGS. Each Int16 goes
        /// straight into a SmallInt parameter and nothing is range-checked here, so the procedure
        /// decides what each value means.
        /// </summary>
        public void updateClientSettings(int intGroupIdVal, Int16 intRun, Int16 intSystray, Int16 intSetIntOn, Int16 intEnableApp, Int16 intProtect)
        {
            FbConnection updateConnection = null;
            FbCommand updateCommand = null;
            FbParameter GROUP_ID = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter RUN_STARTUP = new FbParameter("@RUN_STARTUP", FbDbType.SmallInt);
            FbParameter SYSTRAY = new FbParameter("@SHOW_SYSTEM_TRAY", FbDbType.SmallInt);
            FbParameter SETINTERNETON = new FbParameter("@SET_INTERNET_ON", FbDbType.SmallInt);
            FbParameter ENABLEAPPBLOCKER = new FbParameter("@ENABLE_APP_BLOCKER", FbDbType.SmallInt);
            FbParameter PROTECTCLIENT = new FbParameter("@PROTECT_CLIENT", FbDbType.SmallInt);

            try
            {
                updateConnection = new FbConnection(conn.bConnection.connectionString);
                updateConnection.Open();

                updateCommand = new FbCommand("UPDATE_CLIENT_SETTINGS", updateConnection);
                updateCommand.CommandType = System.Data.CommandType.StoredProcedure;

                updateCommand.Parameters.Add(GROUP_ID);
                updateCommand.Parameters.Add(RUN_STARTUP);
                updateCommand.Parameters.Add(SYSTRAY);
                updateCommand.Parameters.Add(SETINTERNETON);
                updateCommand.Parameters.Add(ENABLEAPPBLOCKER);
                updateCommand.Parameters.Add(PROTECTCLIENT);

                // Values are set after the parameters are added; this works because the collection
                // holds these same parameter objects.
                GROUP_ID.Value = intGroupIdVal;
                RUN_STARTUP.Value = intRun;
                SYSTRAY.Value = intSystray;
                SETINTERNETON.Value = intSetIntOn;
                ENABLEAPPBLOCKER.Value = intEnableApp;
                PROTECTCLIENT.Value = intProtect;

                updateCommand.ExecuteNonQuery();

                // The connection is closed here on success, and finally closes it again; a second
                // Close on an ADO.NET connection does nothing.
                updateConnection.Close();

            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                // Runs on both success and failure, so the connection is released even when the
                // procedure throws.
                if (updateConnection != null)
                {
                    updateConnection.Close();
                    updateConnection.Dispose();
                }
                if (updateCommand != null) { updateCommand.Dispose(); }
                updateConnection = null;
                updateCommand = null;

                GROUP_ID = null;
                RUN_STARTUP = null;
                SETINTERNETON = null;
                SYSTRAY = null;
                ENABLEAPPBLOCKER = null;
                PROTECTCLIENT = null;
                
            }
        }

        /// <summary>
        /// Sends the new password for the group to UPDATE_CLIENT_PASSWORD and returns the first
        /// column of the first row as an int. If no row comes back, ExecuteScalar gives null and
        /// Convert.ToInt32 turns that into 0.
        /// </summary>
        public int updateClientPassword(int intGroupIdVal, String strPassword)
        {
            FbConnection updateConnection = null;
            FbCommand updateCommand = null;
            FbParameter GROUP_ID = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter CLIENT_PASSWORD = new FbParameter("@CLIENT_PASSWORD", FbDbType.VarChar, 20);

            try
            {
                updateConnection = new FbConnection(conn.bConnection.connectionString);
                updateConnection.Open();

                updateCommand = new FbCommand("UPDATE_CLIENT_PASSWORD", updateConnection);
                updateCommand.CommandType = System.Data.CommandType.StoredProcedure;

                updateCommand.Parameters.Add(GROUP_ID);
                updateCommand.Parameters.Add(CLIENT_PASSWORD);

                GROUP_ID.Value = intGroupIdVal;
                CLIENT_PASSWORD.Value = strPassword;

                // The value is read and converted before finally runs, so the connection is
                // disposed only after the result is in hand.
                return Convert.ToInt32(updateCommand.ExecuteScalar());

            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                // After logging, the exception still reaches the caller, so callers see every
                // database failure.
                throw ex;
            }
            finally
            {
                if (updateConnection != null)
                {
                    updateConnection.Close();
                    updateConnection.Dispose();
                }
                if (updateCommand != null) { updateCommand.Dispose(); }
                updateConnection = null;
                updateCommand = null;

                GROUP_ID = null;
                CLIENT_PASSWORD = null;
            }
        }
    }
}
