/*
 * Builds the request strings sent to clients and reads single fields back out of received strings.
 * Every builder starts with config.g_Chr and ends each part with it, giving delimiter, code,
 * delimiter, field, delimiter and so on. getDataAt walks such a string with field 1 as the code.
 * Because a field value that contains the delimiter shifts every later field, values must not
 * contain it. The builders log and rethrow any exception, while getDataAt returns an empty string
 * instead.
 */
#region Using directives
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using BrowseControl.comn;
#endregion

namespace BrowseControl.cls
{
	public class dataProcess
	{
		/// <summary>
		/// Returns field nThdata of a string that begins with the delimiter, counting from 1 after
		/// that delimiter. The first pass keeps strData as the text from the first delimiter
		/// onward. Each later pass cuts one field off the front of Receiveddata. The difference in
		/// their lengths marks where the wanted field starts.
		/// </summary>
		public static string getDataAt(string Receiveddata,int nThdata)
		{
			string oldString  =Receiveddata;
			string strData =""; 
			string rString ="";
			string nString ="";
			int nindex,nLength;
			int nLoopCnt =0;
			try
			{
				for(nLoopCnt=0;nLoopCnt!=nThdata;nLoopCnt++)
				{
					if(nLoopCnt ==0)
					{
						if(Receiveddata.IndexOf(config.g_Chr) !=-1)
							strData = Receiveddata.Substring(Receiveddata.IndexOf(config.g_Chr) );
						else 
							strData="";
					}
					else
					{
						if(Receiveddata.IndexOf(config.g_Chr)!=-1)
							Receiveddata=Receiveddata.Substring(Receiveddata.IndexOf(config.g_Chr) +1 );
						else
							Receiveddata="";
					}
				}
				// For nThdata 0 the loop never runs, and the nLoopCnt check below then leaves the
				// result empty.
				if(strData !=""  || Receiveddata !="")
				{
					if(nLoopCnt!=0)
					{
						// Take the nine-character message delimiter, SCH, delimiter, 4, delimiter,
						// 9, delimiter, with nThdata 3. strData keeps all 9 characters and
						// Receiveddata is cut to 4, so nLength is 5. The next delimiter is found
						// at 6, and the field read is "9".
						nLength = strData.Length -Receiveddata.Length;
						// The count needs the string to begin with the delimiter. If text comes
						// before it, nLength is negative for nThdata 1, IndexOf throws, and the
						// catch returns empty.
						nindex = oldString.IndexOf(config.g_Chr,nLength);
						if(nindex != -1)
						{
							oldString = oldString.Substring(nindex +1);
							nLength = oldString.IndexOf(config.g_Chr);
							// With no further delimiter the field runs to the end, so a trailing
							// delimiter is optional. Asking past the last field leaves an empty
							// remainder and returns "".
							if(oldString.IndexOf(config.g_Chr )!=-1)
							{
								rString = oldString.Substring (nLength );
								nString = oldString.Substring (0,oldString.Length - rString.Length );
							}
							else
							{
								nString = oldString;
							}
						}
					}
				}
			}
			catch (Exception)
			{
				// Any failure, including null input or an out-of-range start index, yields an
				// empty string rather than an exception.
				nString ="";
			}

			return nString;
			
		}
		public  static string  getScheduleData(string GroupId,string SystemId)
		{
			string strRequestString ="";
			try
			{   
				// getScheduleData("4", "9") gives delimiter, SCH, delimiter, 4, delimiter, 9,
				// delimiter, from which getDataAt reads SCH, 4 and 9 as fields 1 to 3.
				strRequestString =config.g_Chr + "SCH" + config.g_Chr + GroupId + config.g_Chr + SystemId + config.g_Chr;
			}
			catch (Exception ex)
			{
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
			}
			return strRequestString;
		}
		public static string getAppScheduleData(string intGroupId,short intSystemId)
		{
			string strRequestString ="";
			try
			{   
                // The incoming system id is overwritten before use, so the system field of an SHA
                // request is always 0.
                intSystemId = 0;
				strRequestString =Convert.ToString(config.g_Chr) + "SHA" + config.g_Chr + intGroupId + config.g_Chr + intSystemId + config.g_Chr  ;
			}
			catch (Exception ex)
			{
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
			}
			return strRequestString;
		}

        public static string getShtScheduleData(string intGroupId)
		{
			string strRequestString ="";
			try
			{   
				strRequestString =Convert.ToString(config.g_Chr) + "SSH" + config.g_Chr + intGroupId + config.g_Chr ;
			}
			catch (Exception ex)
			{
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
			}
			return strRequestString;
		}

		public static string getRefreshData(string GroupId, string SystemId,g_BCrefreshType refreshLevel )
		{
			string strRequestString ="";
			try
			{   
				// The enum is concatenated, which writes its name, so the level field carries the
				// text Normal.
				strRequestString =config.g_Chr + "REF" + config.g_Chr +GroupId +config.g_Chr+SystemId+config.g_Chr+refreshLevel+config.g_Chr;
			}
			catch (Exception ex)
			{
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
			}
			return strRequestString;
		}

		public static string getLockData(string lockCmd,string GroupId, string SystemId)
		{
			string strRequestString ="";
			try
			{   
				// Adds this computer's name as a fourth field after the system id, with lockCmd as
				// the code.
				strRequestString =config.g_Chr + lockCmd + config.g_Chr +GroupId +config.g_Chr+SystemId+config.g_Chr +System.Environment.MachineName+config.g_Chr;
			}
			catch (Exception ex)
			{
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
			}
			return strRequestString;
		}

		public static string getCommandData(string GroupId, string SystemId,string strCommand)
		{
			string strRequestString ="";
			try
			{   
				// Any command that needs only group and system ids can use this builder. Null
				// arguments become empty fields, because string concatenation treats null as
				// empty.
				strRequestString =config.g_Chr + strCommand +config.g_Chr +GroupId +config.g_Chr+SystemId+config.g_Chr ;
			}
			catch (Exception ex)
			{
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
			}
			return strRequestString;
		}

        public static string getGSIData(string SystemId)
        {
            string strRequestString = "";
            try
            {
                strRequestString = config.g_Chr + "GSI" + config.g_Chr + SystemId + config.g_Chr;
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            return strRequestString;
        }

        public static string getShutdownData(string GroupId, string SystemId, string strCommand,int intshtType)
		{
			string strRequestString ="";
			try
			{   
				// The type goes last here; getUNIData builds the same layout under whatever code
				// it is given.
				strRequestString =config.g_Chr + strCommand +config.g_Chr +GroupId +config.g_Chr+SystemId+config.g_Chr+intshtType+config.g_Chr ;
			}
			catch (Exception ex)
			{
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
			}
			return strRequestString;
		}
        public static string getUNIData(string GroupId, string SystemId, string strCommand, int intshtType)
        {
            string strRequestString = "";
            try
            {
                strRequestString = config.g_Chr + strCommand + config.g_Chr + GroupId + config.g_Chr + SystemId + config.g_Chr + intshtType + config.g_Chr;
            }
            catch (Exception ex)
            {
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
            }
            return strRequestString;
        }

        public static string getVisCommandData(string GroupId, string SystemId, string strCommand, int intType)
		{
			string strRequestString ="";
			try
			{   
				// Here the type comes straight after the code, so the group id is field 3 and the
				// system id is field 4, unlike in the shutdown layout.
				strRequestString =config.g_Chr + strCommand +config.g_Chr +intType + config.g_Chr + GroupId +config.g_Chr+SystemId+config.g_Chr ;
			}
			catch (Exception ex)
			{
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
			}
			return strRequestString;
		}
        public static string getSettingsData(string GroupId, string systemId)
		{
			string strRequestString ="";
			try
			{   
				strRequestString =Convert.ToString(config.g_Chr) + "SET" + config.g_Chr + GroupId+ config.g_Chr +systemId +config.g_Chr   ;
			}
			catch (Exception ex)
			{
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
			}
			return strRequestString;
		}
        public static string getBlockedProgramListData(string intGroupId, string intSystemId)
		{
			string strRequestString ="";
			try
			{
				strRequestString = config.g_Chr + "BPL" +  config.g_Chr +intGroupId+ config.g_Chr + intSystemId + config.g_Chr  ;
			}
			catch (Exception ex)
			{
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
			}
			return strRequestString;
		}
        public static string getClientSettingsData(string GroupId, string systemId, string strClientPassword)
		{
			string strRequestString ="";
			try
			{   
				// The password is written as given in the last field, so a delimiter inside it
				// would shift the field count.
				strRequestString =Convert.ToString(config.g_Chr) + "CST" + config.g_Chr + GroupId+ config.g_Chr +systemId +config.g_Chr  + strClientPassword+config.g_Chr  ;
			}
			catch (Exception ex)
			{
                clsLogToFile.WriteFile(Marshal.GetHRForException(ex) + ": " + ex.Message + Environment.NewLine + ex.StackTrace, clsLogToFile.LOGTYPE.bcLogError, true);
                throw ex;
			}
			return strRequestString;
		}
        
        /// <summary>
        /// Only Normal is defined. getRefreshData writes the member by name, so renaming it changes
        /// what REF requests carry, while changing 17 does not.
        /// </summary>
        public enum g_BCrefreshType
        {
            Normal = 17,
        }

        /// <summary>
        /// Server mode as held in config.g_INTBCMODE: 1 means the leaves are users.
        /// </summary>
        public enum bcMode
        {
            bcUserMode = 1
        }
	}
}
