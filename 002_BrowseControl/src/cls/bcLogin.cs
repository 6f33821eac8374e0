/*
 * Checks a user name and password against the Firebird database. The stored procedure SP_LOGIN is
 * called with the name, and its result row gives an operator id and a stored encrypted password,
 * which is decrypted and compared with the given password. The method returns the operator id on a
 * match and 0 otherwise, so callers can treat 0 as a failed login. Errors are written to the error
 * log and rethrown, and the finally block releases the reader, command and connection on every
 * path.
 */
using System;
using System.Data;
using System.Runtime.InteropServices;
using FirebirdSql.Data.FirebirdClient;
namespace BrowseControl.cls
{
    public class bcLogin
    {
        public int UserLogin(string strUserName, string strPassWord)
        {
            FbConnection nvCon = null;
            FbCommand nvCmd = null;
            int iReturnCode = 0;
            int iOperatorCode = 0;
            string strPasswordEncrypt = null;
            FbDataReader nvReader = null;
            FbParameter param1 = new FbParameter("@OPERATOR_NAME", FbDbType.VarChar, 30);
            FbParameter param2 = new FbParameter("@OPERATOR_PASSWORD", FbDbType.VarChar, 256);
            try
            {
                nvCon = new FbConnection(conn.bConnection.connectionString);
                nvCon.Open();
                nvCmd = new FbCommand("SP_LOGIN", nvCon);
                nvCmd.CommandType = CommandType.StoredProcedure;
                //Add the parameter to Command object.
                nvCmd.Parameters.Add(param1);
                nvCmd.Parameters.Add(param2);
                // Only the name gets a value; the stored password comes back in the result row,
                // not through this parameter.
                param2.Direction = ParameterDirection.Output;
                //Assign the values passed into the Function for the input values.
                param1.Value = strUserName;
                // CloseConnection ties the connection to the reader, so closing the reader also
                // closes the connection.
                nvReader = nvCmd.ExecuteReader(CommandBehavior.CloseConnection);

                // If the procedure returns several rows, the values from the last row are kept.
                while (nvReader.Read())
                {
                    iOperatorCode = Convert.ToInt32(nvReader["OPERATOR_ID"]);
                    strPasswordEncrypt = nvReader["OPERATOR_PASSWORD"].ToString();
                }

                nvReader.Close();
                nvReader = null;
                // Only an id of 0 together with an empty stored password skips decryption and
                // yields 0.
                if (iOperatorCode == 0 && strPasswordEncrypt == "")
                {
                    iReturnCode = 0;
                }
                else
                {
                    strPasswordEncrypt = crypto.DecryptString(strPasswordEncrypt);
                    // The comparison is exact and case-sensitive: if the stored value decrypts to
                    // exactly the given text, the operator id (for example 5) is returned.
                    if (strPasswordEncrypt != strPassWord)
                    {
                        iReturnCode = 0;
                    }
                    else
                    {
                        iReturnCode = iOperatorCode;
                    }
                }

            }
            catch (Exception ex)
            {
                // The exception's HRESULT is put before the message and stack trace in the log
                // entry.
                comn.clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                if (nvReader != null)
                {
                    if (!nvReader.IsClosed)
                    {
                        nvReader.Close();
                    }
                    nvReader = null;
                }
                if (nvCon != null)
                {
                    nvCon.Close();
                    nvCon.Dispose();
                }
                if (nvCmd != null)
                {
                    nvCmd.Dispose();
                }
                nvCon = null;
                nvCmd = null;
                param1 = null;
                param2 = null;
            }
            return iReturnCode;
        }
    }
}
