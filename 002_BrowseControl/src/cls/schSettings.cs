/*
 * Wraps Firebird stored procedures that read and change internet-access schedules and settings for
 * groups, computers and users. Each public method opens its own connection from
 * bConnection.connectionString, binds typed parameters and runs one procedure. Most methods close
 * and dispose the connection in finally. ActiveSchedule, ActiveScheduleUser and getSchedules
 * instead hand the open connection to the returned reader through CommandBehavior.CloseConnection,
 * so their callers must close the reader. The shared flag comn.config.g_INTBCMODE selects
 * user-based procedures when it equals 1 and computer-based ones otherwise, so it must be set
 * before these calls. checkCurScheduleStatus combines getSchedules with the bit helpers getWeekNo
 * and getMonthNo to decide whether any schedule covers the current minute, and every failure in
 * the class is written to the error log and rethrown.
 */
#region Imports
using System.Windows.Forms;
using System;
using Microsoft.VisualBasic;
using System.Diagnostics;
using System.Runtime.InteropServices;
using BrowseControl.comn;
using BrowseControl.conn;
using FirebirdSql.Data.FirebirdClient;
using System.Data;
#endregion

namespace BrowseControl.cls 
{
	/// <summary>
	/// Holds no connection state between calls; its only fields are the three schedule-type codes
	/// at the end, so one instance can serve any number of calls in any order.
	/// </summary>
	public class schSettings 
	{
		/// <summary>
		/// Runs GET_ACTIVE_SCH_TYPE for a group and a computer and returns the open reader. The
		/// connection stays open until the caller closes that reader, because
		/// CommandBehavior.CloseConnection ties the two together.
		/// </summary>
		public FbDataReader ActiveSchedule(int intGroupIDval, int intSystemIdval)
		{
			FbConnection connSchedulerSel = null;
			FbCommand cmdSchedulerSel = null;
			FbDataReader objdrSchedulerSel = null;

			FbParameter prmIntGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
			FbParameter prmIntCompId = new FbParameter("@COMPUTER_ID", FbDbType.Integer);

			try
			{
				connSchedulerSel = new FbConnection(bConnection.connectionString); 
				connSchedulerSel.Open();

				cmdSchedulerSel = new FbCommand("GET_ACTIVE_SCH_TYPE", connSchedulerSel);
				cmdSchedulerSel.CommandType = CommandType.StoredProcedure;

				cmdSchedulerSel.Parameters.Add(prmIntGroupId);
				cmdSchedulerSel.Parameters.Add(prmIntCompId);

				prmIntGroupId.Value = intGroupIDval;
				prmIntCompId.Value = intSystemIdval;

				objdrSchedulerSel = cmdSchedulerSel.ExecuteReader(CommandBehavior.CloseConnection);
			}
			catch (Exception excep)
			{
				// On failure the reader, if one was created, is closed before the connection and
				// command are released, and only then is the exception logged.
				if (objdrSchedulerSel != null) { if (!objdrSchedulerSel.IsClosed) { objdrSchedulerSel.Close(); } objdrSchedulerSel = null; }
				connSchedulerSel.Close();
				connSchedulerSel.Dispose();
				if (cmdSchedulerSel != null) cmdSchedulerSel.Dispose();

				connSchedulerSel = null;
				prmIntGroupId = null;
				prmIntCompId = null;
				cmdSchedulerSel = null;

				// Logs the HRESULT, message and stack trace as an error entry, then rethrows so
				// the caller still sees the failure; every method in the class ends its catch this
				// way.
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				// Only local references are cleared here; the connection is left open because the
				// returned reader now owns it.
				prmIntGroupId = null;
				prmIntCompId = null;
				cmdSchedulerSel = null;
			}

			return objdrSchedulerSel;
		}

		public FbDataReader ActiveScheduleUser(int intGroupIDval, int intSystemIdval)
		{
			FbConnection connSchedulerSel = null;
			FbCommand cmdSchedulerSel = null;
			FbDataReader objdrSchedulerSel = null;

			FbParameter prmIntGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
			FbParameter prmIntCompId = new FbParameter("@USER_ID", FbDbType.Integer);

			try
			{
				connSchedulerSel = new FbConnection(bConnection.connectionString); 
				connSchedulerSel.Open();

				cmdSchedulerSel = new FbCommand("GET_ACTIVE_SCH_TYPE_USER", connSchedulerSel);
				cmdSchedulerSel.CommandType = CommandType.StoredProcedure;

				cmdSchedulerSel.Parameters.Add(prmIntGroupId);
				cmdSchedulerSel.Parameters.Add(prmIntCompId);

				prmIntGroupId.Value = intGroupIDval;
				prmIntCompId.Value = intSystemIdval;

				// As in ActiveSchedule, the caller must close the returned reader to release the
				// connection.
				objdrSchedulerSel = cmdSchedulerSel.ExecuteReader(CommandBehavior.CloseConnection);
			}
			catch (Exception excep)
			{
				if (objdrSchedulerSel != null) { if (!objdrSchedulerSel.IsClosed) { objdrSchedulerSel.Close(); } objdrSchedulerSel = null; }
				connSchedulerSel.Close();
				connSchedulerSel.Dispose();
				if (cmdSchedulerSel != null) cmdSchedulerSel.Dispose();

				connSchedulerSel = null;
				prmIntGroupId = null;
				prmIntCompId = null;
				cmdSchedulerSel = null;

				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				prmIntGroupId = null;
				prmIntCompId = null;
				cmdSchedulerSel = null;
			}

			return objdrSchedulerSel;
		}

		/// <summary>
		/// Returns the single value of GET_INTERNETSETTING for a group and a computer. The scalar
		/// must come back as a non-null 32-bit integer, because the direct (int) unboxing throws
		/// otherwise. That exception is logged and rethrown, so a missing row never yields the
		/// initial 0.
		/// </summary>
		public int internetSetting(int intGroupIDval, int intSystemIdval)
		{
			int intRetVal = 0;

			FbConnection connSchedulerSel = null;
			FbCommand cmdSchedulerSel = null;
			FbParameter prmIntGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
			FbParameter prmIntCompId = new FbParameter("@COMPUTER_ID", FbDbType.Integer);

			try
			{
				connSchedulerSel = new FbConnection(bConnection.connectionString); 
				connSchedulerSel.Open();

				cmdSchedulerSel = new FbCommand("GET_INTERNETSETTING", connSchedulerSel);
				cmdSchedulerSel.CommandType = CommandType.StoredProcedure;

				cmdSchedulerSel.Parameters.Add(prmIntGroupId);
				cmdSchedulerSel.Parameters.Add(prmIntCompId);

				prmIntGroupId.Value = intGroupIDval;
				prmIntCompId.Value = intSystemIdval;

				intRetVal = (int)cmdSchedulerSel.ExecuteScalar();
			}
			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				// Unlike the reader methods, this one closes the connection on every path, since
				// the scalar has already been read.
				connSchedulerSel.Close();
				connSchedulerSel.Dispose();
				if (cmdSchedulerSel != null) cmdSchedulerSel.Dispose();

				connSchedulerSel = null;
				prmIntGroupId = null;
				prmIntCompId = null;
				cmdSchedulerSel = null;
			}

			return intRetVal;
		}
		public int internetSettingUser(int intGroupIDval, int intUserIdval)
		{
			int intRetVal = 0;

			FbConnection connSchedulerSel = null;
			FbCommand cmdSchedulerSel = null;
			FbParameter prmIntGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
			FbParameter prmIntCompId = new FbParameter("@USER_ID", FbDbType.Integer);

			try
			{
				connSchedulerSel = new FbConnection(bConnection.connectionString); 
				connSchedulerSel.Open();

				cmdSchedulerSel = new FbCommand("GET_INTERNETSETTING_USER", connSchedulerSel);
				cmdSchedulerSel.CommandType = CommandType.StoredProcedure;

				cmdSchedulerSel.Parameters.Add(prmIntGroupId);
				cmdSchedulerSel.Parameters.Add(prmIntCompId);

				prmIntGroupId.Value = intGroupIDval;
				prmIntCompId.Value = intUserIdval;

				intRetVal = (int)cmdSchedulerSel.ExecuteScalar();
			}
			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				connSchedulerSel.Close();
				connSchedulerSel.Dispose();
				if (cmdSchedulerSel != null) cmdSchedulerSel.Dispose();

				connSchedulerSel = null;
				prmIntGroupId = null;
				prmIntCompId = null;
				cmdSchedulerSel = null;
			}

			return intRetVal;
		}

		// when ever you change group SCH_INTERNETSTATE
		// All computer in the group and child groups should be updated
		public void setInternetSettingsToChilds(int intGroupIDval)
		{
			FbConnection connSchedulerSel = null;
			FbCommand cmdSchedulerSel = null;
			FbParameter prmIntGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);

			try
			{
				connSchedulerSel = new FbConnection(bConnection.connectionString); 
				connSchedulerSel.Open();

				// Only the group id is sent, so whatever reaches member computers and child groups
				// is worked out inside the procedure, not in this method.
				cmdSchedulerSel = new FbCommand("SET_INTERNETSETTINGS_TO_CHILDS", connSchedulerSel);
				cmdSchedulerSel.CommandType = CommandType.StoredProcedure;

				cmdSchedulerSel.Parameters.Add(prmIntGroupId);

				prmIntGroupId.Value = intGroupIDval;

				// The affected-row count is ignored; success is signalled only by the absence of
				// an exception.
				cmdSchedulerSel.ExecuteNonQuery();
			}
			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				connSchedulerSel.Close();
				connSchedulerSel.Dispose();
				if (cmdSchedulerSel != null) cmdSchedulerSel.Dispose();

				connSchedulerSel = null;
				prmIntGroupId = null;
				cmdSchedulerSel = null;
			}
		}

		/// <summary>
		/// Clears the internet setting for one member of a group by calling
		/// CLEAR_INTERNETSETTINGS_USER or CLEAR_INTERNETSETTINGS, chosen by g_INTBCMODE.
		/// </summary>
		public void clearInternetSettings(int intGroupIDval, int intComputerIdVal)
		{
			FbConnection connSchedulerSel = null;
			FbCommand cmdSchedulerSel = null;
			FbParameter prmIntGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
			FbParameter prmIntCompId; 

			try
			{
				connSchedulerSel = new FbConnection(bConnection.connectionString); 
				connSchedulerSel.Open();

				// Mode 1 treats intComputerIdVal as a user id, and any other mode value, including
				// 0, treats it as a computer id. The second parameter is created in each branch so
				// its name matches the chosen procedure.
				if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode) 
				{
					cmdSchedulerSel = new FbCommand("CLEAR_INTERNETSETTINGS_USER", connSchedulerSel);
					prmIntCompId = new FbParameter("@USER_ID", FbDbType.Integer);
				}
				else  
				{
					cmdSchedulerSel = new FbCommand("CLEAR_INTERNETSETTINGS", connSchedulerSel);
					prmIntCompId = new FbParameter("@COMPUTER_ID", FbDbType.Integer);
				}
			
				cmdSchedulerSel.CommandType = CommandType.StoredProcedure;

				cmdSchedulerSel.Parameters.Add(prmIntGroupId);
				cmdSchedulerSel.Parameters.Add(prmIntCompId);

				prmIntGroupId.Value = intGroupIDval;
				prmIntCompId.Value = intComputerIdVal;

				cmdSchedulerSel.ExecuteNonQuery();
			}
			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				connSchedulerSel.Close();
				connSchedulerSel.Dispose();
				if (cmdSchedulerSel != null) cmdSchedulerSel.Dispose();

				connSchedulerSel = null;
				prmIntGroupId = null;
				prmIntCompId = null;
				cmdSchedulerSel = null;
			}
		}

		public void inheritInternetSettings(int intComputerIdVal)
		{
			FbConnection connSchedulerSel = null;
			FbCommand cmdSchedulerSel = null;
			FbParameter prmIntCompId = new FbParameter("@COMPUTER_ID", FbDbType.Integer);

			try
			{
				connSchedulerSel = new FbConnection(bConnection.connectionString); 
				connSchedulerSel.Open();

				cmdSchedulerSel = new FbCommand("INHERIT_PARENT_INTERNETSETTINGS", connSchedulerSel);

				cmdSchedulerSel.CommandType = CommandType.StoredProcedure;

				cmdSchedulerSel.Parameters.Add(prmIntCompId);

				prmIntCompId.Value = intComputerIdVal;

				cmdSchedulerSel.ExecuteNonQuery();
			}
			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				connSchedulerSel.Close();
				connSchedulerSel.Dispose();
				if (cmdSchedulerSel != null) cmdSchedulerSel.Dispose();

				connSchedulerSel = null;
				prmIntCompId = null;
				cmdSchedulerSel = null;
			}
		}
		public bool InternetOnOff(int intGroupIDval, int intSystemIdval, int intInternetOn)
		{
			bool retVal = false;
			FbConnection connSchedulerSel = null;
			FbCommand cmdSchedulerSel = null;

			FbParameter prmIntGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
			FbParameter prmIntCompId = new FbParameter("@COMPUTER_ID", FbDbType.Integer);
			FbParameter prmIntUserId = new FbParameter("@USER_ID", FbDbType.Integer);
			FbParameter prmIntOnOff = new FbParameter("@INT_ON", FbDbType.Integer);
			FbParameter prmRetVal = new FbParameter("@RET_VAL", FbDbType.Integer);
			// RET_VAL is output-only, so it is attached to the command but never given a value
			// here.
			prmRetVal.Direction=	ParameterDirection.Output;
			try
			{
				connSchedulerSel = new FbConnection(bConnection.connectionString);
				connSchedulerSel.Open();
	      

				cmdSchedulerSel = new FbCommand("INTERNET_ONOFF", connSchedulerSel);

				if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode) 
				{
					cmdSchedulerSel = new FbCommand("INTERNET_ONOFF_USER", connSchedulerSel);
				}
				else
				{
					cmdSchedulerSel = new FbCommand("INTERNET_ONOFF", connSchedulerSel);
				}

				cmdSchedulerSel.CommandType = CommandType.StoredProcedure;

				cmdSchedulerSel.Parameters.Add(prmIntGroupId);
				// Exactly one id parameter is attached, matching the chosen procedure.
				// intSystemIdval is assigned to both, but only the attached one reaches the
				// database.
				if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
				    cmdSchedulerSel.Parameters.Add(prmIntUserId);
				else
					cmdSchedulerSel.Parameters.Add(prmIntCompId);

				cmdSchedulerSel.Parameters.Add(prmIntOnOff);
				cmdSchedulerSel.Parameters.Add(prmRetVal);

				prmIntGroupId.Value = intGroupIDval;
				prmIntCompId.Value  = intSystemIdval;
				prmIntUserId.Value  = intSystemIdval;

				prmIntOnOff.Value  = intInternetOn;

				cmdSchedulerSel.ExecuteNonQuery();
				// Convert.ToInt32 turns the output into an int before the test; for example, a
				// RET_VAL of 1 gives true and 0 gives false.
				if (Convert.ToInt32(prmRetVal.Value) > 0)
				{
					retVal=true;
				}
			}
			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				connSchedulerSel.Close();
				connSchedulerSel.Dispose();
				if (cmdSchedulerSel != null) cmdSchedulerSel.Dispose();

				connSchedulerSel = null;
				prmIntGroupId = null;
				prmIntCompId = null;
				prmIntUserId = null;
				prmIntOnOff = null;
				prmRetVal = null;
				cmdSchedulerSel = null;
			}

			return retVal;
		}

		#region "Local Methods"
		/// <summary>
		/// Maps an English day name, in any letter case, to a single bit: Sunday 1, Monday 2,
		/// Tuesday 4 and so on up to Saturday 64. This is the bit layout checkCurScheduleStatus
		/// tests against the WEEKDAYS column. Any other string gives 0, which never matches a
		/// schedule.
		/// </summary>
		private int getWeekNo(string strDay)
		{
			int intwk = 0;
			try
			{
				// The caller passes DayOfWeek.ToString(), which yields the English enum names
				// regardless of culture, so these comparisons always line up with it.
				if (strDay.ToLower() == "sunday") 
				{
					intwk = 1;
				}
				else if (strDay.ToLower() == "monday") 
				{
					intwk = 2;
				}
				else if (strDay.ToLower() == "tuesday") 
				{
					intwk = 4;
				}
				else if (strDay.ToLower() == "wednesday") 
				{
					intwk = 8;
				}
				else if (strDay.ToLower() == "thursday") 
				{
					intwk = 16;
				}
				else if (strDay.ToLower() == "friday") 
				{
					intwk = 32;
				}
				else if (strDay.ToLower() == "saturday") 
				{
					intwk = 64;
				}
				return intwk;
			}
			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
		}

		/// <summary>
		/// Maps month 1–12 to the bit 2^(month−1): January 1, March 4, December 2048. This is the
		/// layout checkCurScheduleStatus tests against MONTHS. Values outside 1–12 give 0 and so
		/// never match; a MONTHS value of 4095 has all twelve bits set and matches every month.
		/// </summary>
		private int getMonthNo(int intMonthNo)
		{
			int intMonth = 0;
			try
			{
				if (intMonthNo == 1)
				{
					intMonth = 1;
				}
				else if (intMonthNo == 2) 
				{
					intMonth = 2;
				}
				else if (intMonthNo == 3)  
				{
					intMonth = 4;
				}
				else if (intMonthNo == 4)  
				{
					intMonth = 8;
				}
				else if (intMonthNo == 5)  
				{
					intMonth = 16;
				}
				else if (intMonthNo == 6)  
				{
					intMonth = 32;
				}
				else if (intMonthNo == 7)  
				{
					intMonth = 64;
				}
				else if (intMonthNo == 8)  
				{
					intMonth = 128;
				}
				else if (intMonthNo == 9)  
				{
					intMonth = 256;
				}
				else if (intMonthNo == 10) 
				{
					intMonth = 512;
				}
				else if (intMonthNo == 11) 
				{
					intMonth = 1024;
				}
				else if (intMonthNo == 12) 
				{
					intMonth = 2048;
				}
				return intMonth;
			}
			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
			    throw excep;
			}
		}
		#endregion

		/// <summary>
		/// Returns 1 when any schedule of the group, fetched with getSchedules(intSchGroup, 1),
		/// covers the current minute, and 0 otherwise. It stops at the first match. Daily rows test
		/// only the time, weekly rows also need today's bit in WEEKDAYS, and monthly rows also need
		/// this month's bit in MONTHS. An empty result gives 0.
		/// </summary>
		public short checkCurScheduleStatus(int intSchGroup)
		{
			DateTime dtecurTime;
			string strcurDateName;
			FbDataReader objdrSchedule = null;
			int intSCHType, intRunData, intCurMonth;
			short retVal = 0;
			try 
			{
				// The day name and month are taken from the full date before the date is cut down
				// to a time of day on the following line.
				dtecurTime = comn.func.getCurDate();
				strcurDateName = dtecurTime.DayOfWeek.ToString();
				intCurMonth = dtecurTime.Month;

				// Formatting as a short time and parsing back keeps only hours and minutes on
				// today's date. START_TIME and STOP_TIME are normalised the same way below, so
				// seconds and date parts never affect the comparisons.
				dtecurTime = Convert.ToDateTime(Strings.FormatDateTime(dtecurTime, DateFormat.ShortTime));

				objdrSchedule = getSchedules(intSchGroup, 1);
				
				while (objdrSchedule.Read())
				{
					intSCHType = Convert.ToInt32(objdrSchedule["DAILY_WEEKLY_MONTHLY"]);

					DateTime dteStart = Convert.ToDateTime(Strings.FormatDateTime((DateTime)objdrSchedule["START_TIME"],DateFormat.ShortTime));
					DateTime dteStop = Convert.ToDateTime(Strings.FormatDateTime((DateTime)objdrSchedule["STOP_TIME"],DateFormat.ShortTime));
									
                    if (intSCHType == m_cINTDAILYSCH) 
					{
						// The window is half-open: with START 09:00 and STOP 17:00, 09:00 counts
						// and 17:00 does not. A stop earlier than the start, such as 22:00 to
						// 06:00, never matches, since no time is both at or after 22:00 and before
						// 06:00. The non-short-circuit & evaluates both comparisons.
						if (DateTime.Compare(dtecurTime,dteStart) >= 0 & DateTime.Compare(dtecurTime,dteStop) < 0)
						{
                            retVal = 1;
							break;
						}
					}
					else if (intSCHType == m_cINTWEEKLYSCH)
					{
						intRunData = Convert.ToInt32(objdrSchedule["WEEKDAYS"]) ;
						// Worked example: WEEKDAYS 42 is Monday 2 + Wednesday 8 + Friday 32. On a
						// Wednesday getWeekNo returns 8, 42 & 8 = 8 and Convert.ToBoolean gives
						// true, after which the time window is checked as for daily rows.
						if (Convert.ToBoolean(intRunData & getWeekNo(strcurDateName)) & DateTime.Compare(dtecurTime,dteStart) >= 0 & DateTime.Compare(dtecurTime,dteStop) < 0)
						{
                            retVal = 1;
							break;
						}
					}
					else if (intSCHType == m_cINTMONTHLYSCH)
					{
						intRunData = Convert.ToInt32(objdrSchedule["MONTHS"]) ;
						// The monthly test compares the stop time with <=, so here the stop minute
						// itself still counts: with STOP 17:00, a check at 17:00 returns 1. As an
						// example of the month test, MONTHS 6 (February 2 + March 4) matches in
						// March because 6 & 4 = 4.
						if (Convert.ToBoolean(intRunData & getMonthNo(intCurMonth)) & DateTime.Compare(dtecurTime,dteStart) >= 0 & DateTime.Compare(dtecurTime,dteStop) <= 0)
						{
                            retVal = 1;
							break;
						}
					}
				}
				// Closing the reader also closes its connection, because getSchedules opened it
				// with CommandBehavior.CloseConnection; the break path reaches this line too.
				objdrSchedule.Close();
			} 
			catch (Exception excep)
			{
				// If reading fails, the reader is closed here so its connection does not stay open
				// while the exception is logged and rethrown.
				if (objdrSchedule != null) { if (!objdrSchedule.IsClosed) { objdrSchedule.Close(); } objdrSchedule = null; }
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				objdrSchedule = null;
			}
			return retVal;
		}

		/// <summary>
		/// Returns an open reader over GET_USERGROUP_SCHEDULER in mode 1 or GET_GROUP_SCHEDULER
		/// otherwise, for a group and an intSchFor code sent as a SmallInt. checkCurScheduleStatus
		/// reads DAILY_WEEKLY_MONTHLY, START_TIME, STOP_TIME, WEEKDAYS and MONTHS from it. The
		/// caller owns the reader and must close it to release the connection.
		/// </summary>
		public FbDataReader getSchedules(int intGroup, int intSchFor)
		{

			FbParameter prmIntGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
			FbParameter prmIntSchFor = new FbParameter("@SCHEDULER_FOR", FbDbType.SmallInt);

			FbDataReader objdrsch = null;
			FbConnection connSchSel = null;
			FbCommand cmdSchSel = null;

			try 
			{
				connSchSel = new FbConnection(bConnection.connectionString); 
				connSchSel.Open();

				if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
				{
					cmdSchSel = new FbCommand("GET_USERGROUP_SCHEDULER", connSchSel);
				}
				else
				{
					cmdSchSel = new FbCommand("GET_GROUP_SCHEDULER", connSchSel);
				}

			
				cmdSchSel.CommandType = CommandType.StoredProcedure;

				cmdSchSel.Parameters.Add(prmIntGroupId);
				cmdSchSel.Parameters.Add(prmIntSchFor);

				prmIntGroupId.Value = intGroup;
				prmIntSchFor.Value = intSchFor;


				objdrsch = cmdSchSel.ExecuteReader(CommandBehavior.CloseConnection);
			
			}
			catch (Exception excep)
			{
				connSchSel.Close();
				connSchSel.Dispose();
				if (cmdSchSel != null) cmdSchSel.Dispose();

				connSchSel = null;
				prmIntGroupId = null;
				cmdSchSel = null;

				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				// Only references are dropped; the connection now belongs to the returned reader.
				prmIntGroupId = null;
				cmdSchSel = null;
			}
		
			return (objdrsch);
		}


		/// <summary>
		/// Returns the scalar of CHECK_CUSTOMSCHEDULECOUNT for a group as a short. Convert.ToInt16
		/// turns a null result into 0 and throws on a value above 32767, which is logged and
		/// rethrown.
		/// </summary>
		public short getCustomSchedulCount(int intGroup)
		{
			FbParameter prmIntGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
			short cnt;
			FbConnection connSchSel = null;
			FbCommand cmdSchSel = null;


			try 
			{
				connSchSel = new FbConnection(bConnection.connectionString); 
				connSchSel.Open();


				cmdSchSel = new FbCommand("CHECK_CUSTOMSCHEDULECOUNT", connSchSel);
				cmdSchSel.CommandType = CommandType.StoredProcedure;

				cmdSchSel.Parameters.Add(prmIntGroupId);

				prmIntGroupId.Value = intGroup;
			
				cnt  = Convert.ToInt16(cmdSchSel.ExecuteScalar());
			}
			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				connSchSel.Close();
				connSchSel.Dispose();
				if (cmdSchSel != null) cmdSchSel.Dispose();
			
				prmIntGroupId = null;
				cmdSchSel = null;
				connSchSel = null;
			}
		
			return  (cnt);
		}
		
		/// <summary>
		/// Returns the scalar of GET_ENABLE_APP_SCH for a group. A null result becomes 0 through
		/// Convert.ToInt32, while a DBNull result throws.
		/// </summary>
		public int getAppSchedulerState(int intGroupValue)
		{
			int returnVal;
			FbParameter prmIntGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
			FbConnection connSchSel = null;
			FbCommand cmdSchSel = null;

			try 
			{
				connSchSel = new FbConnection(bConnection.connectionString);
				connSchSel.Open();


				cmdSchSel = new FbCommand("GET_ENABLE_APP_SCH", connSchSel);
				cmdSchSel.CommandType = CommandType.StoredProcedure;

				cmdSchSel.Parameters.Add(prmIntGroupId);

				prmIntGroupId.Value = intGroupValue;
			
				returnVal  = Convert.ToInt32(cmdSchSel.ExecuteScalar());
			}
			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				connSchSel.Close();
				connSchSel.Dispose();
				if (cmdSchSel != null) cmdSchSel.Dispose();
			
				prmIntGroupId = null;
				cmdSchSel = null;
				connSchSel = null;
			}
		
			return returnVal;
		}

		public void UpdateSchedulerType(string strGroupTag, short intSchedulerType)
		{
			FbConnection connSchSel = null;
			FbCommand cmdSchSel = null;

			FbParameter prmIntGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
			FbParameter prmIntSchedulerType = new FbParameter("@SCHEDULE_TYPE", FbDbType.SmallInt);
			
			try 
			{
				connSchSel = new FbConnection(bConnection.connectionString); 
				connSchSel.Open();

				if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
				{
					cmdSchSel = new FbCommand("UPDATE_SCH_GROUP_USER", connSchSel);
				}
				else
				{
					cmdSchSel = new FbCommand("UPDATE_SCH_GROUP", connSchSel);
				}

				cmdSchSel.CommandType = CommandType.StoredProcedure;
			
				cmdSchSel.Parameters.Add(prmIntGroupId);
				cmdSchSel.Parameters.Add(prmIntSchedulerType);

				prmIntGroupId.Value  = strGroupTag;
				prmIntSchedulerType.Value = intSchedulerType;
			
				
				cmdSchSel.ExecuteNonQuery();
			}
			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				connSchSel.Close();
				connSchSel.Dispose();
				if (cmdSchSel != null) cmdSchSel.Dispose();

				connSchSel = null;
				prmIntGroupId = null;
				prmIntSchedulerType= null;
				cmdSchSel = null;
			}
		}

		public void UpdateAppScheduler(int intGroupTag, int intSchedulerType)
		{
			FbConnection connSchSel = null;
			FbCommand cmdSchSel = null;

			FbParameter prmIntGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
			FbParameter prmIntSchedulerType = new FbParameter("@ENABLE_APP_SCH", FbDbType.SmallInt);
			try 
			{
				connSchSel = new FbConnection(bConnection.connectionString); 
				connSchSel.Open();

				cmdSchSel = new FbCommand("UPDATE_APP_SCH", connSchSel);

				cmdSchSel.CommandType = CommandType.StoredProcedure;
			
				cmdSchSel.Parameters.Add(prmIntGroupId);
				cmdSchSel.Parameters.Add(prmIntSchedulerType);

				prmIntGroupId.Value  = intGroupTag;
				prmIntSchedulerType.Value = intSchedulerType;

				cmdSchSel.ExecuteNonQuery();
			}
			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				connSchSel.Close();
				connSchSel.Dispose();
				if (cmdSchSel != null) cmdSchSel.Dispose();

				connSchSel = null;
				prmIntGroupId = null;
				prmIntSchedulerType= null;
				cmdSchSel = null;
			}
		}

		public bool removeSchedule(int intGroupSCHid, int intGroupIdval, int intSchFor)
		{
			FbConnection connSchSel = null;
			FbCommand cmdSchSel = null;
			FbParameter prmIntGroupid = new FbParameter("@GROUP_ID", FbDbType.Integer);
			FbParameter prmIntgroupSchId = new FbParameter("@GROUP_SCHEDULER_ID", FbDbType.Integer);
			FbParameter prmIntSchFor = new FbParameter("@SCHEDULER_FOR", FbDbType.SmallInt);
			FbParameter prmRetVal = new FbParameter("@RET_VAL", FbDbType.Integer);
			bool success = false;

			try
			{
				connSchSel = new FbConnection(bConnection.connectionString); 
				connSchSel.Open();

				if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
				{
					cmdSchSel = new FbCommand("DELETE_USERGROUP_SCHEDULER", connSchSel);
				}
				else
				{
					cmdSchSel = new FbCommand("DELETE_GROUP_SCHEDULER", connSchSel);
				}

				cmdSchSel.CommandType = CommandType.StoredProcedure;

				prmRetVal.Direction = ParameterDirection.Output;

				cmdSchSel.Parameters.Add(prmIntGroupid);
				cmdSchSel.Parameters.Add(prmIntgroupSchId);
				cmdSchSel.Parameters.Add(prmIntSchFor);
				cmdSchSel.Parameters.Add(prmRetVal);

				prmIntGroupid.Value = intGroupIdval;
				prmIntgroupSchId.Value = intGroupSCHid;
				prmIntSchFor.Value = intSchFor;

				cmdSchSel.ExecuteNonQuery();

				// The output value is unboxed straight to int, so it must come back as a non-null
				// Int32; any other type throws and is logged and rethrown.
				if ((int) (prmRetVal.Value) > 0)
				{
					success = true;
				}
			}

			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				connSchSel.Close();
				connSchSel.Dispose();
				if (cmdSchSel != null) cmdSchSel.Dispose();

				connSchSel = null;
				cmdSchSel = null;
				prmIntGroupid = null;
				prmRetVal = null;
			}
			return success;
		}

		/// <summary>
		/// Inserts a schedule through INSERT_USERGROUP_SCHEDULER in mode 1 or
		/// INSERT_GROUP_SCHEDULER otherwise, and returns the procedure's scalar as an int, or 0
		/// when it yields null. checkCurScheduleStatus acts only on rows whose type equals
		/// m_cINTDAILYSCH, m_cINTWEEKLYSCH or m_cINTMONTHLYSCH. It reads WEEKDAYS and MONTHS with
		/// the bit layouts of getWeekNo and getMonthNo, so intWeekdays and intMonths are compared
		/// against those bits.
		/// </summary>
		public int addSchedule(string strGroupTag, short intDayWeekMonth, short intWeekdays, short intMonths, 
			string strStart_time, string strStop_Time, short intScheduleFor, short Int_Status, short intCustom)
		{
			FbConnection connSchSel = null;
			FbCommand cmdSchSel = null;
			FbParameter prmIntGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
			FbParameter prmIntDayWeekMonth = new FbParameter("@DAILY_WEEKLY_MONTHLY", FbDbType.SmallInt);
			FbParameter prmIntWeekDays = new FbParameter("@WEEKDAYS", FbDbType.SmallInt);
			FbParameter prmIntMonths = new FbParameter("@MONTHS", FbDbType.SmallInt);
			FbParameter prmIntScheduleFor = new FbParameter("@SCHEDULER_FOR", FbDbType.SmallInt);
			FbParameter prmIntStatus = new FbParameter("@INTERNET_STATE", FbDbType.SmallInt);
			FbParameter prmDtStart = new FbParameter("@START_TIME", FbDbType.Time);
			FbParameter prmDtStop = new FbParameter("@STOP_TIME", FbDbType.Time);
			FbParameter prmIntCustom = new FbParameter("@CUSTOM_SCHEDULE", FbDbType.SmallInt);
			int retVal = 0;

			try
			{
				connSchSel = new FbConnection(bConnection.connectionString); 
				connSchSel.Open();

				if (comn.config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
				{
					cmdSchSel = new FbCommand("INSERT_USERGROUP_SCHEDULER", connSchSel);
				}
				else
				{
					cmdSchSel = new FbCommand("INSERT_GROUP_SCHEDULER", connSchSel);
				}
				
				cmdSchSel.CommandType = CommandType.StoredProcedure;

				cmdSchSel.Parameters.Add(prmIntGroupId);
				cmdSchSel.Parameters.Add(prmIntDayWeekMonth);
				cmdSchSel.Parameters.Add(prmIntWeekDays);
				cmdSchSel.Parameters.Add(prmIntMonths);
				cmdSchSel.Parameters.Add(prmIntScheduleFor);
				cmdSchSel.Parameters.Add(prmIntStatus);
				cmdSchSel.Parameters.Add(prmDtStart);
				cmdSchSel.Parameters.Add(prmDtStop);
				cmdSchSel.Parameters.Add(prmIntCustom);

				// As in UpdateSchedulerType, the string group tag is assigned as is to the Integer
				// @GROUP_ID parameter.
				prmIntGroupId.Value = strGroupTag;
				prmIntDayWeekMonth.Value = intDayWeekMonth;
				prmIntWeekDays.Value = intWeekdays;
				prmIntMonths.Value = intMonths;
				prmIntScheduleFor.Value = intScheduleFor;
				prmIntStatus.Value = Int_Status;
				// The start and stop strings are parsed by Convert.ToDateTime under the current
				// culture, so "09:00" becomes today at 09:00. A string that does not parse throws
				// FormatException before the procedure runs, and the exception is logged and
				// rethrown. The Time parameters carry only the time of day.
				prmDtStart.Value = Convert.ToDateTime(strStart_time);
				prmDtStop.Value = Convert.ToDateTime(strStop_Time);
				prmIntCustom.Value = intCustom;

				retVal = Convert.ToInt32(cmdSchSel.ExecuteScalar());
			} 
			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				connSchSel.Close();
				connSchSel.Dispose();
				if (cmdSchSel != null) cmdSchSel.Dispose();

				connSchSel = null;
				prmIntGroupId = null;
				prmIntDayWeekMonth = null;
				prmIntWeekDays = null;
				prmIntMonths = null;
				prmIntScheduleFor = null;
				prmIntStatus = null;
				prmDtStart = null;
				prmDtStop = null;
				prmIntCustom = null;
			}


			return retVal;
		}  //addSchedule

		/// <summary>
		/// Rewrites the schedule row identified by intSCHid with the same fields as addSchedule,
		/// including the same time parsing. It always calls UPDATE_GROUP_SCHEDULER whatever
		/// g_INTBCMODE is, and it takes the group as an int rather than a string tag. Returns true
		/// only when the procedure's scalar is exactly 1; 0, 2 or a null result give false.
		/// </summary>
		public bool updateSchedule(int intSCHid, int intGroupTag, short intDayWeekMonth, short intWeekdays, short intMonths, 
			string strStart_time, string strStop_Time, short intScheduleFor, short Int_Status, short intCustom)
		{
			FbConnection connSchSel = null;
			FbCommand cmdSchSel = null;
			FbParameter prmIntSCHId = new FbParameter("@GROUP_SCHEDULER_ID", FbDbType.Integer);
			FbParameter prmIntGroupId = new FbParameter("@GROUP_ID", FbDbType.Integer);
			FbParameter prmIntDayWeekMonth = new FbParameter("@DAILY_WEEKLY_MONTHLY", FbDbType.SmallInt);
			FbParameter prmIntWeekDays = new FbParameter("@WEEKDAYS", FbDbType.SmallInt);
			FbParameter prmIntMonths = new FbParameter("@MONTHS", FbDbType.SmallInt);
			FbParameter prmIntScheduleFor = new FbParameter("@SCHEDULER_FOR", FbDbType.SmallInt);
			FbParameter prmIntStatus = new FbParameter("@INTERNET_STATE", FbDbType.SmallInt);
			FbParameter prmDtStart = new FbParameter("@START_TIME", FbDbType.Time);
			FbParameter prmDtStop = new FbParameter("@STOP_TIME", FbDbType.Time);
			FbParameter prmIntCustom = new FbParameter("@CUSTOM_SCHEDULE", FbDbType.SmallInt);
			int intRetVal = 0;
			bool success = false;

			try
			{
				connSchSel = new FbConnection(bConnection.connectionString);
				connSchSel.Open();

				cmdSchSel = new FbCommand("UPDATE_GROUP_SCHEDULER", connSchSel);
				cmdSchSel.CommandType = CommandType.StoredProcedure;

				cmdSchSel.Parameters.Add(prmIntSCHId);
				cmdSchSel.Parameters.Add(prmIntGroupId);
				cmdSchSel.Parameters.Add(prmIntDayWeekMonth);
				cmdSchSel.Parameters.Add(prmIntWeekDays);
				cmdSchSel.Parameters.Add(prmIntMonths);
				cmdSchSel.Parameters.Add(prmIntScheduleFor);
				cmdSchSel.Parameters.Add(prmIntStatus);
				cmdSchSel.Parameters.Add(prmDtStart);
				cmdSchSel.Parameters.Add(prmDtStop);
				cmdSchSel.Parameters.Add(prmIntCustom);

				prmIntSCHId.Value = intSCHid;
				prmIntGroupId.Value = intGroupTag;
				prmIntDayWeekMonth.Value = intDayWeekMonth;
				prmIntWeekDays.Value = intWeekdays;
				prmIntMonths.Value = intMonths;
				prmIntScheduleFor.Value = intScheduleFor;
				prmIntStatus.Value = Int_Status;
				prmDtStart.Value = Convert.ToDateTime(strStart_time);
				prmDtStop.Value = Convert.ToDateTime(strStop_Time);
				prmIntCustom.Value = intCustom;

				intRetVal = Convert.ToInt32(cmdSchSel.ExecuteScalar());
				if (intRetVal == 1)
				{
					success = true;
				}
			} 
			catch (Exception excep)
			{
				comn.clsLogToFile.WriteFile(Marshal.GetHRForException(excep) + ": " + excep.Message + Environment.NewLine + excep.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
				throw excep;
			}
			finally
			{
				connSchSel.Close();
				connSchSel.Dispose();
				if (cmdSchSel != null) cmdSchSel.Dispose();

				connSchSel = null;
				prmIntSCHId = null;
				prmIntGroupId = null;
				prmIntDayWeekMonth = null;
				prmIntWeekDays = null;
				prmIntMonths = null;
				prmIntScheduleFor = null;
				prmIntStatus = null;
				prmDtStart = null;
				prmDtStop = null;
				prmIntCustom = null;
			}

			return success;
		}  //updateSchedule
		
		#region "Declarations"
		/// <summary>
		/// Schedule-type codes compared with DAILY_WEEKLY_MONTHLY in checkCurScheduleStatus: 1
		/// daily, 2 weekly, 3 monthly. A row with any other code never sets the status to 1. These
		/// are instance fields, so changing one affects only that instance.
		/// </summary>
		public short m_cINTDAILYSCH = 1;
		public short m_cINTWEEKLYSCH = 2;
		public short m_cINTMONTHLYSCH = 3;

		/// <summary>
		/// What checkCurScheduleStatus returns when a schedule covers the current time.
		/// </summary>
		public enum schedulerType
		{
			schON = 1
		}
		#endregion
	}
}
