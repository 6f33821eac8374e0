/*
 * Reads and maintains licence state held, mostly encrypted, in a Firebird database, and each
 * method opens its own connection from conn.bConnection.connectionString. CheckRegistration reads
 * the registration row through getReg, decrypts it, fills in a missing stop date and passes the
 * bcLic.ChkEval result to EvaluateReg. EvaluateReg deducts the days since the last recorded
 * access, saves the new count through ReviewReg and shows frmAbout when the count runs out.
 * UpdateReg rejects an activation code whose text from the fifth character matches a previous or
 * current code, and otherwise writes it through RegUpdate. The outcome of the evaluation is shared
 * through config.g_blnRegFlag.
 */
using System;
using System.Threading;
using System.Data;
using System.Runtime.InteropServices;
using System.ServiceProcess;
using FirebirdSql.Data.FirebirdClient;
using System.Windows.Forms;
using BrowseControl.comn;
using System.Xml.Serialization;
using Microsoft.VisualBasic;

namespace BrowseControl.cls
{
    /// <summary>
    /// Has no fields, so instances carry nothing between calls; all shared state lives in the
    /// config globals and in the database.
    /// </summary>
    public class registration
    {
        public bool checkVersion()
        {
            Boolean blnRes = false;
            FbConnection cls_conn = null;
            FbCommand cls_cmd = null;
            try
            {
                cls_conn = new FbConnection(conn.bConnection.connectionString);
                cls_conn.Open();
                cls_cmd = new FbCommand("SELECT PRESENTVERSION FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1", cls_conn);
                // If no row matches, ExecuteScalar returns null, the cast gives a null string and
                // the result stays false; a NULL column comes back as DBNull, the cast throws, and
                // the error is logged and rethrown.
                string strVersion = (string)cls_cmd.ExecuteScalar();
                if(strVersion == getProdVersion())
                {
                    blnRes = true;
                }
            }
            catch (Exception e)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {
                cls_conn.Close();
                cls_conn.Dispose();
                cls_cmd.Dispose();
                cls_cmd = null;
                cls_conn = null;
            }
            return blnRes;
        }
        string getProdVersion()
        {
            string strVersion = "";
            try
            {
                strVersion = Application.ProductVersion;
                strVersion = strVersion.Substring(0, strVersion.LastIndexOf("."));
            }
            catch (Exception e)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            return strVersion;
        }

        /// <summary>
        /// Returns an open reader over the GET_REGISTRATION procedure.
        /// CommandBehavior.CloseConnection ties the connection to the reader, so the caller must
        /// close the reader to release the connection. On failure this method closes the reader and
        /// connection itself, logs the error and rethrows it.
        /// </summary>
        public FbDataReader getReg()
        {
            FbDataReader cls_read = null;
            FbConnection cls_conn = null;
            FbCommand cls_cmd = null;
            try
            {
                cls_conn = new FbConnection(conn.bConnection.connectionString);
                cls_conn.Open();
                cls_cmd = new FbCommand("GET_REGISTRATION", cls_conn);
                cls_cmd.CommandType = CommandType.StoredProcedure;
                cls_read = cls_cmd.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch (Exception e)
            {
                if (cls_read != null)
                {
                    if (!cls_read.IsClosed)
                        cls_read.Close();
                    cls_read = null;
                }
                cls_conn.Close();
                cls_conn.Dispose();
                cls_conn = null;
                clsLogToFile.WriteFile(Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {
                // Only the local reference is cleared here; the command is not disposed while the
                // returned reader is still in use.
                cls_cmd = null;
            }
            return cls_read;
        }

        /// <summary>
        /// Fetches the encrypted last-access text from GET_LAST_ACCESSED_DATE. Any failure is
        /// swallowed and replaced by the encrypted func.getCurDate() value, so EvaluateReg measures
        /// the gap from that date instead of seeing an error.
        /// </summary>
        string getLastDate()
        {
            FbConnection cls_conn = null;
            FbCommand cls_cmd = null;
            FbParameter sqlparam = new FbParameter("@LAST_ACCESSED", FbDbType.VarChar, 100);
            string strLast = null;
            try
            {
                cls_conn = new FbConnection(conn.bConnection.connectionString);
                cls_conn.Open();
                cls_cmd = new FbCommand("GET_LAST_ACCESSED_DATE", cls_conn);
                cls_cmd.CommandType = CommandType.StoredProcedure;
                sqlparam.Direction = ParameterDirection.Output;
                cls_cmd.Parameters.Add(sqlparam);
                // The value returned is the first column of the first result row, read through
                // ExecuteScalar rather than through the output parameter.
                strLast = (string)cls_cmd.ExecuteScalar();
            }
            catch (Exception)
            {
                strLast = crypto.EncryptString(func.getCurDate().ToString());
            }
            finally
            {
                cls_conn.Close();
                cls_conn.Close();
                cls_cmd.Dispose();
                cls_cmd = null;
                cls_conn = null;
                sqlparam = null;
            }
            return strLast;
        }

        /// <summary>
        /// Reads the registration data and returns what EvaluateReg decides. If several rows come
        /// back, the last one wins. Any exception, including a failed decrypt or integer
        /// conversion, is logged and turned into false instead of being rethrown.
        /// </summary>
        public bool CheckRegistration()
        {
            Boolean isReg = false;
            int iEval = 0;
            int iDevices = 0;
            string strOrganization = null;
            string strDevices = null;
            string strActivation_code = null;
            string strDaysLeft = null;
            FbDataReader cls_read = null;
            DateTime dtStop = DateTime.MinValue;
            DateTime dtCur = DateTime.MinValue;
            int intDayMore = 0;            
            string strStop = null;
            bcLic cls_vs = new bcLic();
            try
            {
                // The English culture is set before anything is read or converted, and the finally
                // block puts the local culture back whatever the outcome.
                Thread.CurrentThread.CurrentCulture = config.g_cENGLISHCULTURE;
                cls_read = getReg();
                while (cls_read.Read())
                {
                    strOrganization = cls_read["ORGANIZATION"].ToString();
                    strDevices = cls_read["NO_OF_LICENCES"].ToString();
                    strActivation_code = cls_read["ACTIVATION_CODE"].ToString();
                    // The type name of the STOP_DATE value is kept as text, so a null stop date
                    // can still be recognised after the reader is closed; "System.DBNull" is the
                    // full name of the DBNull type.
                    strStop = cls_read["STOP_DATE"].GetType().ToString();
                    if (strStop != "System.DBNull")
                    {
                        dtStop = (DateTime)cls_read["STOP_DATE"];
                    }
                    // CUR_DATE is cast without a null check, so a NULL value throws here and the
                    // method returns false.
                    dtCur = (DateTime)cls_read["CUR_DATE"];
                    strDaysLeft = cls_read["DAYS_MORE"].ToString();
                }
                cls_read.Close();
                cls_read = null;
                // Decryption and conversion happen after the loop, so only the values from the
                // last row read are used.
                strActivation_code = crypto.DecryptString(strActivation_code);
                strDevices = crypto.DecryptString(strDevices);
                iDevices = Convert.ToInt32(strDevices);
                strDaysLeft = crypto.DecryptString(strDaysLeft);
                intDayMore = Convert.ToInt32(strDaysLeft);
                // When this branch runs, the decrypted DAYS_MORE is discarded. For example, a
                // default of 30 on day D stores a stop date of D + 30 and a count of 30.
                if (strStop == "System.DBNull")//Need to update StopDate with the default days remaining from Currentdate
                {
                    intDayMore = config.g_cINTDEFAULTDAYSREMAINING;
                    dtStop = func.getCurDate().AddDays(intDayMore);
                    UpdateStopDate(intDayMore, dtStop);
                }
                // The decrypted organization, the licence count as a float, the activation code
                // and the config values are passed to ChkEval, and its result is converted to int
                // to choose the branch in EvaluateReg.
                iEval = Convert.ToInt32(cls_vs.ChkEval(config.g_cLNGVAL, (config.g_cSTRBCUSER), (strOrganization), (float)(iDevices), (strActivation_code), (config.g_strVer)));
                cls_vs = null;
                if (EvaluateReg(iEval, intDayMore, dtCur))
                {
                    isReg = true;
                }
            }
            catch (Exception e)
            {
                if (cls_read != null)
                {
                    if (!cls_read.IsClosed)
                        cls_read.Close();
                    cls_read = null;
                }
                isReg = false;
                clsLogToFile.WriteFile(Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = config.g_cLOCALCULTURE;
            }
            return isReg;
        }

        /// <summary>
        /// Writes the stop date and the encrypted day count through UPDATE_REG_DAYS. Errors are
        /// logged and rethrown, and the catch in CheckRegistration then turns them into false.
        /// </summary>
        void UpdateStopDate(int intDayMore, DateTime dtStop)
        {
            string strEncrptDaysMore;
            FbConnection cls_conn = null;
            FbCommand cls_cmd = null;
            FbParameter sqlparam_date = new FbParameter("@STOP_DATE", FbDbType.TimeStamp);
            FbParameter sqlparam_dmore = new FbParameter("@DAYS_MORE", FbDbType.VarChar, 100);
            try
            {
                cls_conn = new FbConnection(conn.bConnection.connectionString);
                cls_conn.Open();
                cls_cmd = new FbCommand("UPDATE_REG_DAYS", cls_conn);
                cls_cmd.CommandType = CommandType.StoredProcedure;
                cls_cmd.Parameters.Add(sqlparam_date);
                cls_cmd.Parameters.Add(sqlparam_dmore);
                strEncrptDaysMore = crypto.EncryptString(intDayMore.ToString());
                sqlparam_date.Value = dtStop;
                sqlparam_dmore.Value = strEncrptDaysMore;
                cls_cmd.ExecuteNonQuery();
            }
            catch (Exception e)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {
                cls_conn.Close();
                cls_conn.Dispose();
                cls_cmd.Dispose();
                cls_conn = null;
                cls_cmd = null;
                sqlparam_date = null;
                sqlparam_dmore = null;
            }
        }

        /// <summary>
        /// Has three outcomes. An intEvalday of 9999 skips all counting. Zero or less goes straight
        /// to frmAbout. A positive value deducts the elapsed days and saves the new count. The
        /// method never sets config.g_blnRegFlag to false, so on the frmAbout paths the result is
        /// whatever the flag holds after LoadThisForm.
        /// </summary>
        Boolean EvaluateReg(int intEvalday, int intDaymore, DateTime curdate)
        {
            DateTime dt = DateTime.MinValue;
            int interval = 0;
            string strLast = null;
            try
            {
                if (intEvalday != 9999)
                {
                    if (intEvalday <= 0)
                    {
                        // The connection process is ended before the form is loaded. It is
                        // restarted only if config.g_blnRegFlag is true once LoadThisForm has run.
                        func.endConnectionProcess();
                        config.g_frmAbt = new frmAbout();
                        config.g_frmAbt.LoadThisForm(true);
                        if (config.g_blnRegFlag)
                        {
                            func.startConnectionProcess();
                        }
                    }
                    else
                    {
                        strLast = getLastDate();
                        strLast = crypto.DecryptString(strLast);
                        // An empty decrypted value means no last access has been recorded, so the
                        // gap is measured from func.getCurDate(). Otherwise getFormattedDate fills
                        // dt from the text through its ref parameter.
                        if (strLast == "")
                        {
                            dt = func.getCurDate();
                        }
                        else
                        {
                            func.getFormattedDate(ref strLast, ref dt);
                        }
                        // DateDiff with DateInterval.Day counts day boundaries from the last
                        // access (dt) to curdate, the CUR_DATE from the database. For example, a
                        // last access on day 10 and a current day of 13 give 3. The ToString and
                        // Parse round trip uses the current thread culture.
                        interval = Convert.ToInt32(DateAndTime.DateDiff(DateInterval.Day, DateTime.Parse(dt.ToString()), DateTime.Parse(curdate.ToString()), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1));
                        // Worked example with intDaymore 20: an interval of 3 leaves 17, and an
                        // interval of 0 leaves 20. A negative interval, where the current date is
                        // earlier than the last access, still takes one day and leaves 19.
                        if (interval < 0)
                        {
                            intDaymore--;
                        }
                        else if (interval > 0)
                        {
                            intDaymore -= interval;
                        }
                        // The reduced count and a new last-access time are saved before the expiry
                        // test, so they persist even when frmAbout follows. If ReviewReg throws,
                        // the catch below takes the same path as expiry.
                        ReviewReg(intDaymore);
                        if (intDaymore <= 0)
                        {
                            func.endConnectionProcess();
                            config.g_frmAbt = new frmAbout();
                            config.g_frmAbt.LoadThisForm(true);
                            if (config.g_blnRegFlag)
                            {
                                func.startConnectionProcess();
                            }
                        }
                        else
                        {
                            // Only a count that is still positive sets the flag to true.
                            config.g_blnRegFlag = true;
                        }
                    }
                }
                else
                {
                    // Storing 9999 as the day count makes evalOrRegd report 9999 afterwards.
                    intDaymore = 9999;
                    ReviewReg(intDaymore);
                    config.g_blnRegFlag = true;
                }
            }
            catch (Exception)
            {
                // Any failure during evaluation ends in frmAbout, the same as the expiry paths.
                func.endConnectionProcess();
                config.g_frmAbt = new frmAbout();
                config.g_frmAbt.LoadThisForm(true);
                if (config.g_blnRegFlag)
                {
                    func.startConnectionProcess();
                }
            }
            return config.g_blnRegFlag;
        }

        /// <summary>
        /// Writes the encrypted day count and an encrypted current timestamp through
        /// REVIEW_REGISTRATION; getLastDate later returns that timestamp and EvaluateReg parses it.
        /// The finally block sets the local culture even when the caller had set the English
        /// culture itself, as CheckRegistration does.
        /// </summary>
        void ReviewReg(int intDayMore)
        {
            FbConnection cls_conn = null;
            FbCommand cls_cmd = null;
            string sintdaymore = null;
            FbParameter sqlparam = new FbParameter("@DAYS_MORE", FbDbType.VarChar, 100);
            FbParameter sqlparam_last = new FbParameter("@LAST_ACCESSED", FbDbType.VarChar, 100);
            string strCurDate = null;
            try
            {
                Thread.CurrentThread.CurrentCulture = config.g_cENGLISHCULTURE;
                cls_conn = new FbConnection(conn.bConnection.connectionString);
                cls_conn.Open();
                cls_cmd = new FbCommand("REVIEW_REGISTRATION", cls_conn);
                cls_cmd.CommandType = CommandType.StoredProcedure;
                cls_cmd.Parameters.Add(sqlparam);
                cls_cmd.Parameters.Add(sqlparam_last);
                sintdaymore = crypto.EncryptString(intDayMore.ToString());
                // The hh pattern with tt gives a 12-hour time with an AM/PM designator taken from
                // the English culture, so 15:05:09 is written as 03:05:09 PM.
                strCurDate = Strings.Format(func.getCurDate(), "MM/dd/yyyy hh:mm:ss tt");
                sqlparam_last.Value = crypto.EncryptString(strCurDate);
                sqlparam.Value = sintdaymore;
                cls_cmd.ExecuteNonQuery();
            }
            catch (Exception e)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {
                cls_conn.Close();
                cls_conn.Dispose();
                cls_cmd.Dispose();
                cls_conn = null;
                sqlparam = null;
                sqlparam_last = null;
                cls_cmd = null;
                Thread.CurrentThread.CurrentCulture = config.g_cLOCALCULTURE;
            }
        }

        /// <summary>
        /// Returns the decrypted DAYS_MORE from the last row read, or 0 when getReg yields no rows.
        /// Decrypt, conversion and database errors are logged and rethrown, and the finally block
        /// closes the reader if it is still open.
        /// </summary>
        public int evalOrRegd()
        {
            int intDaymore = 0;
            string strDay = null;
            FbDataReader cls_read = null;
            int intEvalDay = 0;
            try
            {
                cls_read = getReg();
                while (cls_read.Read())
                {
                    strDay = cls_read["DAYS_MORE"].ToString();
                    strDay = crypto.DecryptString(strDay);
                    intEvalDay = Convert.ToInt32(strDay);
                }
                cls_read.Close();
                cls_read = null;
                intDaymore = intEvalDay;
            }
            catch (Exception e)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {
                if (cls_read != null)
                {
                    if (!cls_read.IsClosed)
                        cls_read.Close();
                    cls_read = null;
                }
            }
            return intDaymore;
        }

        /// <summary>
        /// Returns an open reader over the distinct id, alias, name and connection status of every
        /// computer row. CommandBehavior.CloseConnection means the caller must close the reader to
        /// release the connection. On failure the method cleans up, logs the error and rethrows it.
        /// </summary>
        public FbDataReader AllComputerDetails()
        {
            FbDataReader cls_read = null;
            FbConnection cls_conn = null;
            FbCommand cls_cmd = null;
            try
            {
                cls_conn = new FbConnection(conn.bConnection.connectionString);
                cls_conn.Open();
                cls_cmd = new FbCommand("SELECT DISTINCT COMPUTER_ID, ALIAS, COMPUTER_NAME, CONNECTION_STATUS FROM COMPUTER_TABLE", cls_conn);
                cls_read = cls_cmd.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch (Exception e)
            {
                if (cls_read != null)
                {
                    if (!cls_read.IsClosed)
                        cls_read.Close();
                    cls_read = null;
                }
                cls_conn.Close();
                cls_conn.Dispose();
                cls_cmd.Dispose();
                cls_conn = null;
                cls_cmd = null;
                clsLogToFile.WriteFile(Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {
                cls_cmd = null;
            }
            return cls_read;
        }

        /// <summary>
        /// COUNT(COMPUTER_ID) counts only rows whose id is not NULL, and Convert.ToInt32 turns the
        /// driver's count value into an int. Errors are logged and rethrown.
        /// </summary>
        public int computerCount()
        {
            int intComputers = 0;
            FbConnection cls_conn = null;
            FbCommand cls_cmd = null;
            try
            {
                cls_conn = new FbConnection(conn.bConnection.connectionString);
                cls_conn.Open();
                cls_cmd = new FbCommand("SELECT COUNT(COMPUTER_ID) FROM COMPUTER_TABLE", cls_conn);
                intComputers = Convert.ToInt32(cls_cmd.ExecuteScalar());
            }
            catch (Exception e)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {
                cls_conn.Close();
                cls_conn.Dispose();
                cls_cmd.Dispose();
                cls_conn = null;
                cls_cmd = null;
            }
            return intComputers;
        }

        /// <summary>
        /// Compares codes from their fifth character on, so "ABCD1234" and "WXYZ1234" count as the
        /// same code. It returns false without writing when the new code matches any previous code
        /// or the current one, and otherwise returns what RegUpdate returns.
        /// </summary>
        public Boolean UpdateReg(string strOrganization, int intNoofLicsence, string strActivationCode, int intDaysmore)
        {
            FbConnection cls_conn = null;
            FbCommand cls_cmd = null;
            FbDataReader cls_read = null;
            bool blnRes = false, blnCanWrite = true;
            string strRegCode = null, strPreRegCode = null, strRightCode = null;
            try
            {
                string strAC = null;
                // strAC stays null when the activation code has four characters or fewer.
                if (strActivationCode.Length > 4)
                    strAC = strActivationCode.Substring(4);
                cls_conn = new FbConnection(conn.bConnection.connectionString);
                cls_conn.Open();
                cls_cmd = new FbCommand("GET_PREVIOUS_REG_CODES", cls_conn);
                cls_cmd.CommandType = CommandType.StoredProcedure;
                // CloseConnection ties this method's connection to the reader, and the finally
                // block also closes the connection explicitly.
                cls_read = cls_cmd.ExecuteReader(CommandBehavior.CloseConnection);
                while (cls_read.Read())
                {
                    strPreRegCode = cls_read["REG_CODE"].ToString();
                    strPreRegCode = crypto.DecryptString(strPreRegCode);
                    if (strPreRegCode.Length > 4)
                        strPreRegCode = strPreRegCode.Substring(4);
                    if (strPreRegCode == strAC)
                    {
                        clsLogToFile.WriteFile("Registration code is already applied...!", clsLogToFile.LOGTYPE.bcLogInfo, true);
                        blnCanWrite = false;
                        // Returning from inside the loop still runs the finally block, which
                        // closes the open reader and the connection, and the method returns false.
                        return blnRes;
                    }
                }
                cls_read.Close();
                // getCurRegCode opens its own reader and connection through getReg, separate from
                // the ones used above.
                strRegCode = getCurRegCode();
                strRegCode = crypto.DecryptString(strRegCode);
                if (strRegCode.Length > 4)
                    strRegCode = strRegCode.Substring(4);
                if (strRegCode == strAC)
                {
                    clsLogToFile.WriteFile("Registration code is already applied...!", clsLogToFile.LOGTYPE.bcLogInfo, true);
                    blnCanWrite = false;
                }
                // Because && short-circuits, RegUpdate runs only when no earlier or current code
                // matched.
                if (blnCanWrite && RegUpdate(strOrganization, intNoofLicsence, strActivationCode, intDaysmore))
                {
                    blnRes = true;
                }
            }
            catch (Exception e)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {
                if (cls_read != null)
                {
                    if (!cls_read.IsClosed)
                        cls_read.Close();
                    cls_read = null;
                }
                cls_conn.Close();
                cls_conn.Dispose();
                cls_cmd.Dispose();
                cls_cmd = null;
                cls_conn = null;
            }
            return blnRes;
        }

        /// <summary>
        /// Stores the organization as plain text and the licence count, activation code and day
        /// count encrypted. The stop date is func.getCurDate() plus intDaysmore, so 30 on day D
        /// gives D + 30. Unlike the other writers, it logs failures and returns false instead of
        /// rethrowing.
        /// </summary>
        public Boolean RegUpdate(string strOrganization, int intNoofLicsence, string strActivationCode, int intDaysmore)
        {
            string strEncrptActCode;
            Boolean blnRes = false;
            FbCommand cls_cmd = null;
            FbConnection cls_conn = null;
            FbParameter sqlparam1 = new FbParameter("@ORGANIZATION", FbDbType.VarChar, 100);
            FbParameter sqlparam2 = new FbParameter("@NO_OF_LICENCES", FbDbType.VarChar, 100);
            FbParameter sqlparam3 = new FbParameter("@ACTIVATION_CODE", FbDbType.VarChar, 256);
            FbParameter sqlparam4 = new FbParameter("@DAYS_MORE", FbDbType.VarChar, 100);
            FbParameter sqlparam5 = new FbParameter("@STOP_DATE", FbDbType.TimeStamp);
            FbParameter sqlparam6 = new FbParameter("@RET_VAL", FbDbType.Integer);
            sqlparam6.Direction = ParameterDirection.Output;
            try
            {
                Thread.CurrentThread.CurrentCulture = config.g_cENGLISHCULTURE;
                cls_conn = new FbConnection(conn.bConnection.connectionString);
                cls_conn.Open();
                cls_cmd = new FbCommand("UPDATE_REGISTRATION", cls_conn);
                cls_cmd.CommandType = CommandType.StoredProcedure;
                cls_cmd.Parameters.Add(sqlparam1);
                cls_cmd.Parameters.Add(sqlparam2);
                cls_cmd.Parameters.Add(sqlparam3);
                cls_cmd.Parameters.Add(sqlparam4);
                cls_cmd.Parameters.Add(sqlparam5);
                cls_cmd.Parameters.Add(sqlparam6);
                strEncrptActCode = crypto.EncryptString(strActivationCode);
                sqlparam1.Value = strOrganization;
                sqlparam2.Value = crypto.EncryptString(intNoofLicsence.ToString());
                sqlparam3.Value = strEncrptActCode;
                sqlparam5.Value = func.getCurDate().AddDays(intDaysmore);
                sqlparam4.Value = crypto.EncryptString(intDaysmore.ToString());
                cls_cmd.ExecuteNonQuery();
                // Only a positive RET_VAL from the procedure counts as success. If the output is
                // left as DBNull, this cast throws and the catch returns false.
                int i = (int)sqlparam6.Value;
                if (i > 0)
                {
                    blnRes = true;
                }
            }
            catch (Exception e)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                blnRes = false;
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = config.g_cLOCALCULTURE;
                cls_conn.Close();
                cls_conn.Dispose();
                cls_conn = null;
                cls_cmd.Dispose();
                sqlparam1 = null;
                sqlparam2 = null;
                sqlparam3 = null;
                sqlparam4 = null;
                cls_cmd = null;
                sqlparam6 = null;
            }
            return blnRes;
        }

        /// <summary>
        /// Returns the still-encrypted ACTIVATION_CODE from the last row read, or null when there
        /// are no rows; UpdateReg decrypts it. Errors are logged and rethrown.
        /// </summary>
        string getCurRegCode()
        {
            string strRetVal = null;
            FbDataReader cls_read = null;
            try
            {
                cls_read = getReg();
                while (cls_read.Read())
                {
                    strRetVal = cls_read["ACTIVATION_CODE"].ToString();
                }
                cls_read.Close();
            }
            catch (Exception e)
            {
                if (cls_read != null)
                {
                    if (!cls_read.IsClosed)
                        cls_read.Close();
                    cls_read = null;
                }
                clsLogToFile.WriteFile(Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {
                cls_read = null;
            }
            return strRetVal;
        }

        /// <summary>
        /// Unlike evalOrRegd, this converts DAYS_MORE to an integer without calling
        /// crypto.DecryptString, so it gives a number only when the column holds plain integer
        /// text. Any exception, including a failed conversion, is swallowed and gives 0. No rows
        /// also gives 0, and with several rows the last one wins.
        /// </summary>
        public int evaldbDay()
        {
            FbDataReader cls_read = null;
            int intEvalDay = 0;
            try
            {
                cls_read = getReg();
                while (cls_read.Read())
                {
                    intEvalDay = Convert.ToInt32(cls_read["DAYS_MORE"]);
                }
                cls_read.Close();
                cls_read = null;
            }
            catch (Exception)
            {
                intEvalDay = 0;
            }
            finally
            {
                if (cls_read != null)
                {
                    if (!cls_read.IsClosed)
                        cls_read.Close();
                    cls_read = null;
                }
            }
            return intEvalDay;
        }
    }
}
