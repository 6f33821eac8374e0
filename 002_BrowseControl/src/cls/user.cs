/*
 * Wraps each operator stored procedure of the Firebird database in one method, so callers never
 * write SQL. Every method builds its own connection from bConnection.connectionString, opens it,
 * runs one stored procedure with typed parameters, and turns the scalar or @RET_VAL output into a
 * bool or int. Failures are logged with their HRESULT, message and stack trace and then rethrown,
 * and a finally block closes and disposes the connection and command. Calls share no state except
 * the fixed operations string, so they can run in any order; only getUsers leaves a connection
 * open, handing it to the caller through the returned reader.
 */
namespace BrowseControl.cls
{
	using System;
	using System.Data;
	using System.Data.SqlClient;
	public class user
	{
        private string m_cSTROPRTN = "00111100001111111111111111100001";

        /// <summary>
        /// Checks to see whether security enabled or not.
        /// </summary>
        /// <returns>True if enabled or False if disabled.</returns>
		public bool getSecurity()
		{
			// Both references start as null so the finally block can refer to them whatever point
			// the try block reaches.
			FirebirdSql.Data.FirebirdClient.FbConnection cnSQLConnection = null;
			FirebirdSql.Data.FirebirdClient.FbCommand cmSQLCommand = null;
			
			bool ret = false;
            
			try
			{
				cnSQLConnection = new FirebirdSql.Data.FirebirdClient.FbConnection(BrowseControl.conn.bConnection.connectionString);
				cnSQLConnection.Open();
				// GET_SETTINGS_SECURITY takes no input parameters; its single result value is the
				// stored password-security setting.
				cmSQLCommand = new FirebirdSql.Data.FirebirdClient.FbCommand("GET_SETTINGS_SECURITY", cnSQLConnection);
				cmSQLCommand.CommandType = CommandType.StoredProcedure;

                // ExecuteScalar gives the first column of the first row as an object; the direct
                // unboxing cast succeeds only if that object is a short, so the procedure's output
                // must stay a SMALLINT for this line to work.
                short pwSecured = (short)cmSQLCommand.ExecuteScalar();

                // Any positive setting counts as enabled: 1 gives true, while 0 or a negative
                // value leaves ret at false.
                if (pwSecured > 0) { ret = true; }
			}
			catch (Exception excp)
			{
				// The log entry is the HRESULT from Marshal.GetHRForException, a colon, the
				// message, a newline and the stack trace; the exception is then rethrown, so
				// callers still see the failure and the boolean result is never returned for an
				// error.
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(excp) + ": " + excp.Message + System.Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw excp;
			}
			finally
			{
				// Runs after success and after failure alike, so each call returns its connection;
				// because the connection string turns pooling on, Close hands the physical
				// connection back to the pool rather than ending it.
				cnSQLConnection.Close();
				cnSQLConnection.Dispose();
				if (cmSQLCommand != null) cmSQLCommand.Dispose();

				cnSQLConnection = null;
				cmSQLCommand = null;
			}
			return ret;
		}

        /// <summary>
        /// Adds a new user with specified username, password and permission.
        /// Password will be encrypted in the database.
        /// Calls stored procedure INSERT_OPERATOR in the database.
        /// </summary>
        /// <param name="strUsername">The Username</param>
        /// <param name="strPassword">The plain text password</param>
        /// <param name="intPerm">The sum of the permissions.</param>
        /// <returns>True on success or False otherwise.</returns>
		public bool addUser(string strUsername, string strPassword, int intPerm)
		{
            // Delegates with an empty description, so both overloads run the same INSERT_OPERATOR
            // call and return the same result.
            return addUser(strUsername, strPassword, intPerm, "");
		}

        /// <summary>
        /// Adds a new user with specified username, password and permission.
        /// Password will be encrypted in the database.
        /// Calls stored procedure INSERT_OPERATOR in the database.
        /// </summary>
        /// <param name="strUsername">The Username</param>
        /// <param name="strPassword">The plain text password</param>
        /// <param name="intPerm">The sum of the permissions.</param>
        /// <param name="strDesc">The description of the user.</param>
        /// <returns>True on success or False otherwise.</returns>
        public bool addUser(string strUsername, string strPassword, int intPerm, string strDesc)
        {
            // Stays false unless the procedure reports a positive @RET_VAL.
            bool ret = false;
            FirebirdSql.Data.FirebirdClient.FbConnection cnSQLConnection = null;
            FirebirdSql.Data.FirebirdClient.FbCommand cmSQLCommand = null;
            // The size given to each VarChar parameter is the length declared to the provider: 30
            // for the name, 50 for the description, 256 for the encrypted password and the
            // operations string.
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam1 = new FirebirdSql.Data.FirebirdClient.FbParameter("@OPERATOR_NAME", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar, 30);
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam2 = new FirebirdSql.Data.FirebirdClient.FbParameter("@OPERATOR_DESCRIPTION", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar, 50);
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam3 = new FirebirdSql.Data.FirebirdClient.FbParameter("@OPERATOR_PASSWORD", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar, 256);
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam4 = new FirebirdSql.Data.FirebirdClient.FbParameter("@OPERATOR_OPERATIONS", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar, 256);
            // The seven width parameters are declared as VarChar of length 15 even though their
            // values come from the comn.config width fields.
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam9 = new FirebirdSql.Data.FirebirdClient.FbParameter("@TREEVIEW_WIDTH", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar, 15);
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam10 = new FirebirdSql.Data.FirebirdClient.FbParameter("@ALIAS_WIDTH", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar, 15);
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam11 = new FirebirdSql.Data.FirebirdClient.FbParameter("@COMPUTER_WIDTH", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar, 15);
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam14 = new FirebirdSql.Data.FirebirdClient.FbParameter("@GROUP_WIDTH", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar, 15);
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam15 = new FirebirdSql.Data.FirebirdClient.FbParameter("@IP_WIDTH", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar, 15);
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam16 = new FirebirdSql.Data.FirebirdClient.FbParameter("@CONNECTION_WIDTH", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar, 15);
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam17 = new FirebirdSql.Data.FirebirdClient.FbParameter("@STATUS_WIDTH", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar, 15);
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam5 = new FirebirdSql.Data.FirebirdClient.FbParameter("@OPERATOR_PERMISSIONS", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);
            // @RET_VAL is the procedure's result flag; it is marked as output after it is added
            // and read once the command has run.
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam6 = new FirebirdSql.Data.FirebirdClient.FbParameter("@RET_VAL", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);
            try
            {
                cnSQLConnection = new FirebirdSql.Data.FirebirdClient.FbConnection(BrowseControl.conn.bConnection.connectionString);
                cnSQLConnection.Open();
                cmSQLCommand = new FirebirdSql.Data.FirebirdClient.FbCommand("INSERT_OPERATOR", cnSQLConnection);
                cmSQLCommand.CommandType = CommandType.StoredProcedure;
                // Parameters are added in the order INSERT_OPERATOR expects, not in their
                // numbering: permissions comes before operations, then the widths, and @RET_VAL
                // last; the Firebird provider builds the procedure call from the collection order,
                // so any change here must follow the procedure's parameter list.
                cmSQLCommand.Parameters.Add(cmParam1);
                cmSQLCommand.Parameters.Add(cmParam2);
                cmSQLCommand.Parameters.Add(cmParam3);
                cmSQLCommand.Parameters.Add(cmParam5);
                cmSQLCommand.Parameters.Add(cmParam4);
                cmSQLCommand.Parameters.Add(cmParam9);
                cmSQLCommand.Parameters.Add(cmParam10);
                cmSQLCommand.Parameters.Add(cmParam11);
                cmSQLCommand.Parameters.Add(cmParam14);
                cmSQLCommand.Parameters.Add(cmParam15);
                cmSQLCommand.Parameters.Add(cmParam16);
                cmSQLCommand.Parameters.Add(cmParam17);
                cmSQLCommand.Parameters.Add(cmParam6);
                // Only @RET_VAL is output; every other parameter stays input, and the provider
                // fills cmParam6.Value when ExecuteNonQuery returns.
                cmSQLCommand.Parameters["@RET_VAL"].Direction = ParameterDirection.Output;
               
                cmParam1.Value = strUsername;
                cmParam2.Value = strDesc;
                // Only the result of crypto.EncryptString is placed in a parameter; the plain text
                // password never reaches the command.
                cmParam3.Value = crypto.EncryptString(strPassword);
                // intPerm is stored as given, as one integer that the caller has already summed
                // from the permission values.
                cmParam5.Value = intPerm;
                // Every new operator starts with the same operations string, whatever its
                // permissions.
                cmParam4.Value = m_cSTROPRTN;
                // Each new operator is given the current width values from comn.config, so all
                // operators start with the same widths.
                cmParam9.Value = comn.config.g_cINTTREEVIEWWIDTH;
                cmParam10.Value = comn.config.g_cINTALIASWIDTH;
                cmParam11.Value = comn.config.g_cINTCOMPUTERWIDTH;
                cmParam14.Value = comn.config.g_cINTGROUPWIDTH;
                cmParam15.Value = comn.config.g_cINTIPWIDTH;
                cmParam16.Value = comn.config.g_cINTCONNECTIONWIDTH;
                cmParam17.Value = comn.config.g_cINTSTATUSWIDTH;

                // ExecuteNonQuery is used because the procedure's result comes back through the
                // output parameter, not as a result set.
                cmSQLCommand.ExecuteNonQuery();

                // A positive @RET_VAL means the insert succeeded: 1 gives true, while 0 or a
                // negative value gives false. Database errors never reach this test, because they
                // go to the catch block.
                if ((int)cmParam6.Value > 0)
                {
                    ret = true;
                }
                else
                {
                    ret = false;
                }
            }
            catch (Exception excp)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(excp) + ": " + excp.Message + System.Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw excp;
            }
            finally
            {
                cnSQLConnection.Close();
                cnSQLConnection.Dispose();
                if (cmSQLCommand != null) cmSQLCommand.Dispose();
                cnSQLConnection = null;
                cmParam1 = null;
                cmParam2 = null;
                cmParam3 = null;
                cmSQLCommand = null;
                cmParam9 = null;
                cmParam10 = null;
                cmParam11 = null;
                cmParam14 = null;
                cmParam15 = null;
                cmParam16 = null;
                cmParam17 = null;
                cmParam5 = null;
                cmParam6 = null;
            }
            return ret;
        }

        /// <summary>
        /// Deletes a user from the database using the unique identifier.
        /// Calls stored procedure DELETE_OPERATOR in the database.
        /// </summary>
        /// <param name="intUserId">The unique user identifier.</param>
        /// <returns>True on success or False otherwise.</returns>
		public bool delUser(int intUserId)
		{
			// Stays false unless DELETE_OPERATOR reports a positive @RET_VAL.
			bool ret = false;
			FirebirdSql.Data.FirebirdClient.FbConnection cnSQLConnection = null;
			FirebirdSql.Data.FirebirdClient.FbCommand cmSQLCommand = null;
			FirebirdSql.Data.FirebirdClient.FbParameter cmParam = new FirebirdSql.Data.FirebirdClient.FbParameter("@OPERATOR_ID", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam1 = new FirebirdSql.Data.FirebirdClient.FbParameter("@RET_VAL", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);

			try
			{
				cnSQLConnection = new FirebirdSql.Data.FirebirdClient.FbConnection(BrowseControl.conn.bConnection.connectionString);
				cnSQLConnection.Open();
				// Nothing here checks whether the operator is the last administrator; lastAdmin
				// answers that question and must be called separately before this method.
				cmSQLCommand = new FirebirdSql.Data.FirebirdClient.FbCommand("DELETE_OPERATOR", cnSQLConnection);
				cmSQLCommand.CommandType = CommandType.StoredProcedure;
                cmSQLCommand.Parameters.Add(cmParam);
                cmSQLCommand.Parameters.Add(cmParam1);
                // @OPERATOR_ID is the only input; @RET_VAL is switched to output so the procedure
                // can report whether a row was removed.
                cmSQLCommand.Parameters["@RET_VAL"].Direction = ParameterDirection.Output;

                cmParam.Value = intUserId;

                cmSQLCommand.ExecuteNonQuery();

                // The same rule as in addUser applies: 1 gives true, and 0 or less gives false.
                if ((int)cmParam1.Value > 0)
                {
                    ret = true;
                }
                else
                {
                    ret = false;
                }
			}
			catch (Exception excp)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(excp) + ": " + excp.Message + System.Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw excp;
			}
			finally
			{
				cnSQLConnection.Close();
				cnSQLConnection.Dispose();
				if (cmSQLCommand != null) cmSQLCommand.Dispose();
				cnSQLConnection = null;
				cmParam = null;
				cmSQLCommand = null;
			}
			return ret;
		}

        /// <summary>
        /// Updates a user in the database using the specified parameters.
        /// </summary>
        /// <param name="intUserId">The unique user identifier.</param>
        /// <param name="strUsername">The username.</param>
        /// <param name="strPassword">The plain text password, encrypted in databse.</param>
        /// <param name="intPerm">The sum of the permissions.</param>
        /// <returns>True on success or False otherwise.</returns>
        public bool updateUser(int intUserId, string strUsername, string strPassword, int intPerm)
        {
            // Delegates with an empty description, so an update made through this overload sends
            // an empty @OPERATOR_DESCRIPTION rather than keeping the old one.
            return updateUser(intUserId, strUsername, strPassword, intPerm, "");
        }

        /// <summary>
        /// Updates a user in the database using the specified parameters.
        /// </summary>
        /// <param name="intUserId">The unique user identifier.</param>
        /// <param name="strDesc">Description of the user.</param>
        /// <param name="strUsername">The username.</param>
        /// <param name="strPassword">The plain text password, encrypted in databse.</param>
        /// <param name="intPerm">The sum of the permissions.</param>
        /// <returns>True on success or False otherwise.</returns>
        public bool updateUser(int intUserId, string strUsername, string strPassword, int intPerm, string strDesc)
		{
			bool ret = false;
			FirebirdSql.Data.FirebirdClient.FbConnection cnSQLConnection = null;
			FirebirdSql.Data.FirebirdClient.FbCommand cmSQLCommand = null;
			// Unlike addUser, this call sends no operations string and no widths, so
			// UPDATE_OPERATOR receives only the id, name, password, description and permissions.
			FirebirdSql.Data.FirebirdClient.FbParameter cmParam = new FirebirdSql.Data.FirebirdClient.FbParameter("@OPERATOR_ID", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);
			FirebirdSql.Data.FirebirdClient.FbParameter cmParam1 = new FirebirdSql.Data.FirebirdClient.FbParameter("@OPERATOR_NAME", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar,30);
			FirebirdSql.Data.FirebirdClient.FbParameter cmParam2 = new FirebirdSql.Data.FirebirdClient.FbParameter("@OPERATOR_PASSWORD", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar,256);
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam3 = new FirebirdSql.Data.FirebirdClient.FbParameter("@OPERATOR_DESCRIPTION", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar,50);
			FirebirdSql.Data.FirebirdClient.FbParameter cmParam4 = new FirebirdSql.Data.FirebirdClient.FbParameter("@OPERATOR_PERMISSIONS", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam5 = new FirebirdSql.Data.FirebirdClient.FbParameter("@RET_VAL", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);

			try
			{
				cnSQLConnection = new FirebirdSql.Data.FirebirdClient.FbConnection(BrowseControl.conn.bConnection.connectionString);
				cnSQLConnection.Open();
				cmSQLCommand = new FirebirdSql.Data.FirebirdClient.FbCommand("UPDATE_OPERATOR", cnSQLConnection);
				cmSQLCommand.CommandType = CommandType.StoredProcedure;
                // The parameters go in as id, name, password, description, then @RET_VAL before
                // @OPERATOR_PERMISSIONS; this order must keep matching the UPDATE_OPERATOR
                // parameter list, because the provider passes them by position.
                cmSQLCommand.Parameters.Add(cmParam);
                cmSQLCommand.Parameters.Add(cmParam1);
                cmSQLCommand.Parameters.Add(cmParam2);
                cmSQLCommand.Parameters.Add(cmParam3);
                cmSQLCommand.Parameters.Add(cmParam5);
                cmSQLCommand.Parameters.Add(cmParam4);
                cmSQLCommand.Parameters["@RET_VAL"].Direction = ParameterDirection.Output;

                // intUserId chooses the row; the name is passed as a value, so an operator can be
                // renamed through this call.
                cmParam.Value = intUserId;
                cmParam1.Value = strUsername;
                // The password is encrypted and sent on every update along with the other fields,
                // so callers pass the password even when they change only the name, description or
                // permissions.
                cmParam2.Value = crypto.EncryptString(strPassword);
                cmParam3.Value = strDesc;
                cmParam4.Value = intPerm;

                cmSQLCommand.ExecuteNonQuery();

                // A positive @RET_VAL means the update succeeded; 0 or less returns false.
                if ((int)cmParam5.Value > 0)
                {
                    ret = true;
                }
                else
                {
                    ret = false;
                }
			}
			catch (Exception excp)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(excp) + ": " + excp.Message + System.Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw excp;
			}
			finally
			{
				cnSQLConnection.Close();
				cnSQLConnection.Dispose();
				if (cmSQLCommand != null) cmSQLCommand.Dispose();
				cnSQLConnection = null;
				cmParam = null;
				cmParam1 = null;
				cmParam2 = null;
                cmParam3 = null;
				cmSQLCommand = null;
				cmParam4 = null;
			}
			return ret;
		}

		/// <summary>
		/// Updates security table to determine whether validation on login required.
		/// </summary>
		/// <param name="intPasswordSecure">1 to enable password security, 0 to disable.</param>
		/// <returns>True on success or False otherwise.</returns>
		public bool updateSecurity(short intPasswordSecure)
		{
            // Stays false unless the procedure reports a positive @RET_VAL.
            bool ret = false;
            FirebirdSql.Data.FirebirdClient.FbConnection cnSQLConnection = null;
			FirebirdSql.Data.FirebirdClient.FbCommand cmSQLCommand = null;
			// @ENABLE_PASSWORD is a SmallInt to match the short argument; getSecurity reads the
			// same setting back and treats any positive value as enabled.
			FirebirdSql.Data.FirebirdClient.FbParameter cmParam = new FirebirdSql.Data.FirebirdClient.FbParameter("@ENABLE_PASSWORD", FirebirdSql.Data.FirebirdClient.FbDbType.SmallInt);
            FirebirdSql.Data.FirebirdClient.FbParameter cmParam1 = new FirebirdSql.Data.FirebirdClient.FbParameter("@RET_VAL", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar, 30);
            
			try
			{
				cnSQLConnection = new FirebirdSql.Data.FirebirdClient.FbConnection(BrowseControl.conn.bConnection.connectionString);
				cnSQLConnection.Open();
				cmSQLCommand = new FirebirdSql.Data.FirebirdClient.FbCommand("UPDATE_SETTINGS_SECURITY", cnSQLConnection);
				cmSQLCommand.CommandType = CommandType.StoredProcedure;
                cmSQLCommand.Parameters.Add(cmParam);
                cmSQLCommand.Parameters.Add(cmParam1);
                cmSQLCommand.Parameters["@RET_VAL"].Direction = ParameterDirection.Output;

                // The short is passed through unchanged, so a value other than 1 or 0 is stored as
                // given.
                cmParam.Value = intPasswordSecure;

                cmSQLCommand.ExecuteNonQuery();

                // A positive @RET_VAL reports that the setting was written; otherwise the result
                // is false.
                if ((int)cmParam1.Value > 0)
                {
                    ret = true;
                }
                else
                {
                    ret = false;
                }
			}
			catch (Exception excp)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(excp) + ": " + excp.Message + System.Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw excp;
			}
			finally
			{
				cnSQLConnection.Close();
				cnSQLConnection.Dispose();
				cmParam = null;
				if (cmSQLCommand != null) cmSQLCommand.Dispose();
				cmSQLCommand = null;
				cnSQLConnection = null;
				cmParam1 = null;
			}
			return ret;
		}

        /// <summary>
        /// Gets the user id based on username.
        /// </summary>
        /// <param name="strUsername">The username of the user.</param>
        /// <returns>The unique user identifier.</returns>
		public int getUserId(string strUsername)
		{
			// 0 is the starting value and is returned only if the procedure's result converts to
			// 0.
			int ret = 0;
			FirebirdSql.Data.FirebirdClient.FbConnection cnSQLConnection = null;
			FirebirdSql.Data.FirebirdClient.FbCommand cmSQLCommand = null;
			FirebirdSql.Data.FirebirdClient.FbParameter cmParam1 = new FirebirdSql.Data.FirebirdClient.FbParameter("@OPERATOR_NAME", FirebirdSql.Data.FirebirdClient.FbDbType.VarChar,30);

			try
			{
				cnSQLConnection = new FirebirdSql.Data.FirebirdClient.FbConnection(BrowseControl.conn.bConnection.connectionString);
				cnSQLConnection.Open();
				// GET_OPERATOR_ID looks the operator up by name alone, using a VarChar of length
				// 30 to match the name column used by addUser and updateUser.
				cmSQLCommand = new FirebirdSql.Data.FirebirdClient.FbCommand("GET_OPERATOR_ID", cnSQLConnection);
				cmSQLCommand.CommandType = CommandType.StoredProcedure;
				cmSQLCommand.Parameters.Add(cmParam1);
				cmParam1.Value = strUsername;

				// Convert.ToInt32 accepts whatever integer type the procedure returns, and a null
				// result converts to 0, so callers can treat 0 as no matching operator.
				ret = Convert.ToInt32(cmSQLCommand.ExecuteScalar());
			}
			catch (Exception excp)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(excp) + ": " + excp.Message + System.Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw excp;
			}
			finally
			{
				cnSQLConnection.Close();
				cnSQLConnection.Dispose();
				if (cmSQLCommand != null) cmSQLCommand.Dispose();
				cmSQLCommand = null;
				cmParam1 = null;
				cnSQLConnection = null;
			}
			return ret;
		}

        /// <summary>
        /// Determines whether the user is last administrator.
        /// </summary>
        /// <param name="intOpID">The unique user identifier.</param>
        /// <returns>True if user is last administrator or False otherwise.</returns>
		public bool lastAdmin(int intOpID)
		{
			FirebirdSql.Data.FirebirdClient.FbConnection cnSQLConnection = null;
			FirebirdSql.Data.FirebirdClient.FbCommand cmSQLCommand = null;
			FirebirdSql.Data.FirebirdClient.FbParameter cmParam = new FirebirdSql.Data.FirebirdClient.FbParameter("@OPERATOR_ID", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);
			// Stays false unless the procedure returns a value above 0.
			bool ret = false;
			int intAdminCount = 0;

			try
			{
				cnSQLConnection = new FirebirdSql.Data.FirebirdClient.FbConnection(BrowseControl.conn.bConnection.connectionString);
				cnSQLConnection.Open();
				// CHK_LAST_ADMIN_OPERATOR takes the operator id and returns a single number that
				// is read as a scalar.
				cmSQLCommand = new FirebirdSql.Data.FirebirdClient.FbCommand("CHK_LAST_ADMIN_OPERATOR", cnSQLConnection);
				cmSQLCommand.CommandType = CommandType.StoredProcedure;
				cmSQLCommand.Parameters.Add(cmParam);
				cmParam.Value = intOpID;
				// Convert.ToInt32 widens whatever integer type comes back, and a null result
				// becomes 0, which is read as not the last administrator.
				intAdminCount = Convert.ToInt32(cmSQLCommand.ExecuteScalar());

				// Any value above 0 means the operator is the last administrator: 1 gives true and
				// 0 gives false. Callers can use this before delUser or before lowering
				// permissions.
				if (intAdminCount > 0) { ret = true; }
			}
			catch (Exception excp)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(excp) + ": " + excp.Message + System.Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw excp;
			}
			finally
			{
				cnSQLConnection.Close();
				cnSQLConnection.Dispose();
				if (cmSQLCommand != null) cmSQLCommand.Dispose();
				cnSQLConnection = null;
				cmSQLCommand = null;
			}
			return ret;
		}

        /// <summary>
        /// Gets all users in the database.
        /// </summary>
        /// <returns>An FbDataReader containing all the users.</returns>
		public FirebirdSql.Data.FirebirdClient.FbDataReader getUsers()
		{
			FirebirdSql.Data.FirebirdClient.FbConnection cnSQLConnection = null;
			FirebirdSql.Data.FirebirdClient.FbCommand cmSQLCommand = null;
			// The reader is the return value; it stays null only if the try block throws, and in
			// that case the exception is rethrown, so callers never receive null.
			FirebirdSql.Data.FirebirdClient.FbDataReader dr = null;

			try
			{
				cnSQLConnection = new FirebirdSql.Data.FirebirdClient.FbConnection(BrowseControl.conn.bConnection.connectionString);
				cnSQLConnection.Open();
				cmSQLCommand = new FirebirdSql.Data.FirebirdClient.FbCommand("GET_OPERATOR", cnSQLConnection);
				cmSQLCommand.CommandType = CommandType.StoredProcedure;
				// CommandBehavior.CloseConnection links the connection's lifetime to the reader:
				// the connection stays open after this method returns and closes when the caller
				// closes or disposes the reader, so the caller owns the reader and must close it.
				dr = cmSQLCommand.ExecuteReader(CommandBehavior.CloseConnection);
			}
			catch (Exception excp)
			{
				// On failure no reader exists to close the connection later, so it is closed and
				// disposed here before the error is logged and rethrown.
				cnSQLConnection.Close();
				cnSQLConnection.Dispose();
				cnSQLConnection = null;
				cmSQLCommand = null;

                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(excp) + ": " + excp.Message + System.Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw excp;
			}
			finally
			{
				// Only the local reference is cleared; the connection is not closed in this block,
				// because the returned reader still needs it open.
				cmSQLCommand = null;
			}

			return dr;
		}

        /// <summary>
        /// Gets the permission value of the specified user.
        /// </summary>
        /// <param name="intOpId">The unique user identifier.</param>
        /// <returns>The permission value of the user.</returns>
		public int userAdmin(int intOpId)
		{
			// ret is a short, so the permission value is narrowed on the way in and widened back
			// to int on return.
			short ret = 0;
			FirebirdSql.Data.FirebirdClient.FbConnection cnSQLConnection = null;
			FirebirdSql.Data.FirebirdClient.FbCommand cmSQLCommand = null;
			FirebirdSql.Data.FirebirdClient.FbParameter cmParam = new FirebirdSql.Data.FirebirdClient.FbParameter("@OPERATOR_ID", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);

			try
			{
				cnSQLConnection = new FirebirdSql.Data.FirebirdClient.FbConnection(BrowseControl.conn.bConnection.connectionString);
				cnSQLConnection.Open();
				// GET_OPERATOR_PERMISSION returns the stored permission sum for one operator id,
				// the same integer that addUser and updateUser write.
				cmSQLCommand = new FirebirdSql.Data.FirebirdClient.FbCommand("GET_OPERATOR_PERMISSION", cnSQLConnection);
				cmSQLCommand.CommandType = CommandType.StoredProcedure;
				cmSQLCommand.Parameters.Add(cmParam);
				cmParam.Value = intOpId;

				// Convert.ToInt16 throws OverflowException for a value outside -32768 to 32767,
				// and the catch block logs and rethrows it; a null result converts to 0, so an
				// unknown id reads as no permissions.
				ret = Convert.ToInt16(cmSQLCommand.ExecuteScalar());
			}
			catch (Exception excp)
			{
				comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(excp) + ": " + excp.Message + System.Environment.NewLine + excp.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
				throw excp;
			}
			finally
			{
				cnSQLConnection.Close();
				cnSQLConnection.Dispose();
				if (cmSQLCommand != null) cmSQLCommand.Dispose();
				cmParam = null;
				cmSQLCommand = null;
				cnSQLConnection = null;
			}
			return ret;
		}
	}
}
