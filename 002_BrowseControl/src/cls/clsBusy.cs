/*
 * Reads and writes device-lock bit masks through Firebird stored procedures. The global value
 * comn.config.g_INTBCMODE picks the procedure set: 1 selects the user procedures and any other
 * value selects the computer procedures. getLock and updateLock each open and close their own
 * connection per call. getSubLocks hands back an open reader that owns its connection. SubLock
 * ties them together: it walks a group's members with that reader, sets or clears bits in each
 * member's mask, and writes each new mask back through updateLock. Every failure is logged to file
 * and rethrown.
 */
using System;
using System.Windows.Forms;

namespace BrowseControl.cls
{   public class block
    {
        /// <summary>
        /// Returns the lock value for one group and member pair, taken as the first column of the
        /// first row of GET_LOCK_USER or GET_LOCK. If no value comes back (null), Convert.ToInt32
        /// turns it into 0.
        /// </summary>
        public int getLock(int intGroupIdVal, int intComputerIdVal)
        {   // Declare variables
            FirebirdSql.Data.FirebirdClient.FbConnection bcConFb = null;
            FirebirdSql.Data.FirebirdClient.FbCommand bcCmdFb = null;
            FirebirdSql.Data.FirebirdClient.FbParameter bpaGroupId = new FirebirdSql.Data.FirebirdClient.FbParameter("@GROUP_ID", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);
            FirebirdSql.Data.FirebirdClient.FbParameter bpaComputerId;
            try
            {   bcConFb = new FirebirdSql.Data.FirebirdClient.FbConnection(conn.bConnection.connectionString);
                bcConFb.Open();
                // In user mode the same intComputerIdVal argument is bound as @USER_ID rather than
                // @COMPUTER_ID, so callers pass a user id in that mode.
                if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                {
                    bcCmdFb = new FirebirdSql.Data.FirebirdClient.FbCommand("GET_LOCK_USER", bcConFb);
                    bcCmdFb.CommandType = System.Data.CommandType.StoredProcedure;
                    bpaComputerId = new FirebirdSql.Data.FirebirdClient.FbParameter("@USER_ID", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);
                }
                else
                {
                    bcCmdFb = new FirebirdSql.Data.FirebirdClient.FbCommand("GET_LOCK", bcConFb);
                    bcCmdFb.CommandType = System.Data.CommandType.StoredProcedure;
                    bpaComputerId = new FirebirdSql.Data.FirebirdClient.FbParameter("@COMPUTER_ID", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);
                }
                bcCmdFb.Parameters.Add(bpaGroupId);
                bcCmdFb.Parameters.Add(bpaComputerId);
                bpaGroupId.Value = intGroupIdVal;
                bpaComputerId.Value = intComputerIdVal;
                // The return happens inside try, so the finally block still closes and disposes
                // the connection and command before the value reaches the caller.
                return Convert.ToInt32(bcCmdFb.ExecuteScalar());
            }
            catch (Exception e)
            {
                // The error is written with its HRESULT prefix and then rethrown, so callers such
                // as SubLock also see the failure.
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {   if (bcConFb != null)
                {   bcConFb.Close();
                    bcConFb.Dispose();
                }
                // This cleanup runs on both the success and the exception path. It disposes the
                // connection before the command, and each is guarded because the failure may have
                // happened before it was created.
                if (bcCmdFb != null)
                    bcCmdFb.Dispose();
                bcConFb = null;
                bpaGroupId = null;
                bpaComputerId = null;
                bcCmdFb = null;
            }
        }
        /// <summary>
        /// Overwrites the whole DEVICE_LOCK value for a group and member pair with intblockType; it
        /// does not merge bits. To change single bits, read the current mask first, as SubLock does
        /// with its reader.
        /// </summary>
        public void updateLock(int intGroupIdVal, int intComputerIdVal, int intblockType)
        {   // Declare variables
            FirebirdSql.Data.FirebirdClient.FbConnection bcConFb = null;
            FirebirdSql.Data.FirebirdClient.FbCommand bcCmdFb = null;
            FirebirdSql.Data.FirebirdClient.FbParameter bpaGroupId = new FirebirdSql.Data.FirebirdClient.FbParameter("@GROUP_ID", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);
            FirebirdSql.Data.FirebirdClient.FbParameter bpaComputerId;
            // DEVICE_LOCK is sent as a SmallInt, so the mask must fit in a signed 16-bit value.
            FirebirdSql.Data.FirebirdClient.FbParameter bpaDeviceLock = new FirebirdSql.Data.FirebirdClient.FbParameter("@DEVICE_LOCK", FirebirdSql.Data.FirebirdClient.FbDbType.SmallInt);
            try
            {   bcConFb = new FirebirdSql.Data.FirebirdClient.FbConnection(conn.bConnection.connectionString);
                bcConFb.Open();
                if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                {
                    bcCmdFb = new FirebirdSql.Data.FirebirdClient.FbCommand("UPDATE_DEVICE_LOCK_USER", bcConFb);
                    bcCmdFb.CommandType = System.Data.CommandType.StoredProcedure;
                    bpaComputerId = new FirebirdSql.Data.FirebirdClient.FbParameter("@USER_ID", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);
                }
                else
                {
                    bcCmdFb = new FirebirdSql.Data.FirebirdClient.FbCommand("UPDATE_DEVICE_LOCK", bcConFb);
                    bcCmdFb.CommandType = System.Data.CommandType.StoredProcedure;
                    bpaComputerId = new FirebirdSql.Data.FirebirdClient.FbParameter("@COMPUTER_ID", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);
                }
                bcCmdFb.Parameters.Add(bpaGroupId);
                bcCmdFb.Parameters.Add(bpaComputerId);
                bcCmdFb.Parameters.Add(bpaDeviceLock);
                bpaGroupId.Value = intGroupIdVal;
                bpaComputerId.Value = intComputerIdVal;
                bpaDeviceLock.Value = intblockType;
                // No result is read. A failure in the procedure surfaces only as an exception,
                // which is logged and rethrown below.
                bcCmdFb.ExecuteNonQuery();
            }
            catch (Exception e)
            {
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {   if (bcConFb != null)
                {   bcConFb.Close();
                    bcConFb.Dispose();
                }
                if (bcCmdFb != null)
                    bcCmdFb.Dispose();
                bpaComputerId = null;
                bpaDeviceLock = null;
                bpaGroupId = null;
                bcCmdFb = null;
                bcConFb = null;
            }
        }
        /// <summary>
        /// Returns an open reader over a group's members and their DEVICE_LOCK values. The reader
        /// is opened with CloseConnection, so the caller must close it to release the connection
        /// this method opened.
        /// </summary>
        public FirebirdSql.Data.FirebirdClient.FbDataReader getSubLocks(string strGroupId)
        {   // Declare variables
            FirebirdSql.Data.FirebirdClient.FbConnection bcConFb = null;
            FirebirdSql.Data.FirebirdClient.FbCommand bcCmdFb = null;
            FirebirdSql.Data.FirebirdClient.FbParameter bpaGroupId = new FirebirdSql.Data.FirebirdClient.FbParameter("@GROUP_ID", FirebirdSql.Data.FirebirdClient.FbDbType.Integer);
            FirebirdSql.Data.FirebirdClient.FbDataReader bdrDataReader = null;
            try
            {   bcConFb = new FirebirdSql.Data.FirebirdClient.FbConnection(conn.bConnection.connectionString);
                bcConFb.Open();
                if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                {
                    bcCmdFb = new FirebirdSql.Data.FirebirdClient.FbCommand("GET_LOCK_GROUP_USERS", bcConFb);
                }
                else
                {
                    bcCmdFb = new FirebirdSql.Data.FirebirdClient.FbCommand("GET_LOCK_GROUP_COMPUTERS", bcConFb);
                }
                bcCmdFb.CommandType = System.Data.CommandType.StoredProcedure;
                bcCmdFb.Parameters.Add(bpaGroupId);
                // The group id arrives as text and is trimmed before it is bound to the integer
                // @GROUP_ID parameter.
                bpaGroupId.Value = strGroupId.Trim();
                bdrDataReader = bcCmdFb.ExecuteReader(System.Data.CommandBehavior.CloseConnection);
            }
            catch (Exception e)
            {   if (bdrDataReader != null)
                {   if (!bdrDataReader.IsClosed)
                        bdrDataReader.Close();
                    bdrDataReader = null;
                }
                // On failure the caller never receives the reader, so the reader and connection
                // are closed here instead.
                if (bcConFb != null)
                    bcConFb.Close();
                bcConFb = null;
                bpaGroupId = null;
                bcCmdFb = null;
                comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {   bpaGroupId = null;
                // The connection is deliberately left open here because the returned reader still
                // reads through it.
                bcCmdFb = null;
            }
            return bdrDataReader;
        }
        /// <summary>
        /// Propagates lock bits to every member of group intGroupVal. When blnBlk is true, the bits
        /// in intSubLock are ORed into each member's mask. When it is false, those bits are cleared
        /// and all other bits are kept.
        /// </summary>
        public void SubLock(int intGroupVal, int intSubLock, bool blnBlk)
        {   // Declare variables
            FirebirdSql.Data.FirebirdClient.FbDataReader bdrDataReader = null;
            try
            {   bdrDataReader = getSubLocks(intGroupVal.ToString());
                while (bdrDataReader.Read())
                {   int intIteratedVal, intBlockVal;
                    if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                    {   intIteratedVal = Convert.ToInt32(bdrDataReader["USER_ID"]);
                    }
                    else
                    {   intIteratedVal = Convert.ToInt32(bdrDataReader["COMPUTER_ID"]);
                    }
                    intBlockVal = Convert.ToInt32(bdrDataReader["DEVICE_LOCK"]);
                    // Example: a member with DEVICE_LOCK 5 (binary 101) and intSubLock 2 becomes 5
                    // | 2 = 7 when blocking. Unblocking with intSubLock 4 gives 5 & ~4 = 1.
                    if (blnBlk)
                    {   intBlockVal = intBlockVal | intSubLock;
                    }
                    else
                    {   intBlockVal = intBlockVal & (~intSubLock);
                    }
                    // Group 0 is passed with the member id, so the write targets the member's own
                    // lock row. Each call opens a second connection while the reader's connection
                    // is still open.
                    updateLock(0, intIteratedVal, intBlockVal);

                }
                // Closing the reader also closes the connection getSubLocks opened, because of
                // CloseConnection.
                bdrDataReader.Close();
                bdrDataReader = null;
            }
            catch (Exception e)
            {   comn.clsLogToFile.WriteFile(System.Runtime.InteropServices.Marshal.GetHRForException(e) + ": " + e.Message + Environment.NewLine + e.StackTrace, comn.clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }
            finally
            {   if (bdrDataReader != null)
                {   if (!bdrDataReader.IsClosed)
                        bdrDataReader.Close();
                    // Reached when the loop or an updateLock call threw, so the reader and its
                    // connection are still released.
                    bdrDataReader = null;
                }
            }
        }
    }
}
