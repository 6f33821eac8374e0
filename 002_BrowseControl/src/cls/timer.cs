/*
 * Reads and writes the timer rows of a group through Firebird stored procedures, keyed either by
 * computer or by user. Each call opens its own connection from the shared connection string in
 * bConnection. The two read methods return an open data reader, and that reader's connection
 * closes only when the caller closes it, so the caller owns it. The write method picks its
 * procedure and key parameter from the global mode in config and closes its connection itself.
 * Every failure is written to the error log with its HRESULT, message and stack trace, then
 * rethrown.
 */
using System;
using FirebirdSql.Data.FirebirdClient;
using System.Data;
using BrowseControl.comn;
using BrowseControl.conn;

namespace BrowseControl.cls
{
    /// <summary>
    /// Has no fields; every method builds its own connection, command and parameters on each call.
    /// </summary>
    public class timer
    {
        public FirebirdSql.Data.FirebirdClient.FbDataReader getTimer(int intGroupIdVal, int intSystemIdVal)
        {
            FbConnection cnn = null;
            FbCommand cmd = null;
            FbParameter param = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter param2 = new FbParameter("@COMPUTER_ID", FbDbType.Integer);
            FbDataReader dr = null;
            try
            {
                cnn = new FbConnection(conn.bConnection.connectionString);
                cnn.Open();
                cmd = new FbCommand("GET_TIMER", cnn);
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.Add(param);
                cmd.Parameters.Add(param2);
                param.Value = intGroupIdVal;
                param2.Value = intSystemIdVal;

                // CloseConnection ties the connection's lifetime to the returned reader: the
                // connection stays open after return and is closed only when the caller closes the
                // reader.
                dr = cmd.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch (Exception e)
            {
                if (dr != null && !dr.IsClosed)
                {
                    dr.Close();
                }
                dr = null;
                // On failure the connection may already be open, so it is closed and disposed here
                // before the error is logged and rethrown; the caller receives no reader.
                if (cnn != null)
                {
                    cnn.Close();
                    cnn.Dispose();
                }
                if (cmd != null)
                {
                    cmd.Dispose();
                }
                cnn = null;
                param = null;
                cmd = null;
                // Each log entry is the HRESULT, then ": ", then the message, a newline and the
                // stack trace, written with the bcLogError type.
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(e) + ": " + e.Message + System.Environment.NewLine + e.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {
                param = null;
                cmd = null;
            }
            return dr;
        }
        public FirebirdSql.Data.FirebirdClient.FbDataReader getUserTimer(int intGroupIdVal, int intSystemIdVal)
        {
            FbConnection cnn = null;
            FbCommand cmd = null;
            FbParameter param = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter param2 = new FbParameter("@USER_ID", FbDbType.Integer);
            FbDataReader dr = null;
            try
            {
                cnn = new FbConnection(conn.bConnection.connectionString);
                cnn.Open();
                cmd = new FbCommand("GET_TIMER_USER", cnn);
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.Add(param);
                cmd.Parameters.Add(param2);
                param.Value = intGroupIdVal;
                param2.Value = intSystemIdVal;

                // As in getTimer, closing the returned reader is what closes this connection.
                dr = cmd.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch (Exception e)
            {
                if (dr != null && !dr.IsClosed)
                {
                    dr.Close();
                }
                dr = null;
                if (cnn != null)
                {
                    cnn.Close();
                    cnn.Dispose();
                }
                if (cmd != null)
                {
                    cmd.Dispose();
                }
                cnn = null;
                param = null;
                cmd = null;
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(e) + ": " + e.Message + System.Environment.NewLine + e.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {
                param = null;
                cmd = null;
            }
            return dr;
        }


        /// <summary>
        /// Writes a group's timer type and period for one computer or one user, depending on the
        /// mode. intSystemIdVal fills whichever key parameter that mode selects.
        /// </summary>
        public void updateTimer(int intGroupIdVal, int intSystemIdVal, int TimerType, string TimerPeriod)
        {
            FbConnection cnn = null;
            FbCommand cmd = null;

            FbParameter param = new FbParameter("@GROUP_ID", FbDbType.Integer);
            FbParameter param2;
            FbParameter param3 = new FbParameter("@TIMER_TYPE", FbDbType.SmallInt);
            FbParameter param4 = new FbParameter("@TIMER_PERIOD", FbDbType.TimeStamp);

            try
            {
                cnn = new FbConnection(conn.bConnection.connectionString);
                cnn.Open();

                // Mode 1 targets users. For example, with g_INTBCMODE 1 and intSystemIdVal 7 the
                // call runs UPDATE_USER_TIMER with @USER_ID 7, while any other mode value runs
                // UPDATE_TIMER with @COMPUTER_ID 7.
                if (config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                {
                    cmd = new FbCommand("UPDATE_USER_TIMER", cnn);
                    param2 = new FbParameter("@USER_ID", FbDbType.Integer);
                }
                else
                {
                    cmd = new FbCommand("UPDATE_TIMER", cnn);
                    param2 = new FbParameter("@COMPUTER_ID", FbDbType.Integer);
                }
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.Add(param);
                cmd.Parameters.Add(param2);
                cmd.Parameters.Add(param3);
                cmd.Parameters.Add(param4);


                param.Value = intGroupIdVal;
                param2.Value = intSystemIdVal;
                // TimerType is sent as its decimal text, so 3 becomes "3". TimerPeriod is trimmed
                // of surrounding whitespace before binding, and a null TimerPeriod throws on the
                // next line, which sends it through the catch below.
                param3.Value = System.Convert.ToString(TimerType).Trim();
                param4.Value = TimerPeriod.Trim();

                cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(ex) + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            finally
            {
                // Unlike the read methods, this one closes and disposes its connection and command
                // on both success and failure, because nothing it returns still needs them.
                if (cnn != null)
                {
                    cnn.Close();
                    cnn.Dispose();
                }
                if (cmd != null)
                {
                    cmd.Dispose();
                }
                cnn = null;
                cmd = null;
                param = null;
                param2 = null;
                param3 = null;
                param4 = null;
            }
        }

        /// <summary>
        /// SCHEDULE_TYPE of a group or computer: 1 as new groups are stored, 2 as the internet
        /// scheduler writes it, 3 for a running timer.
        /// </summary>
        public enum timerType
        {
            tmrNormal = 1,
            tmrScheduler = 2,
            tmrXTender = 3
        }

        /// <summary>
        /// TIMER_TYPE as Apply stores it: 0 for an OFF timer.
        /// </summary>
        public enum timerMode
        {
            tmrOff = 0
        }
    }
}
