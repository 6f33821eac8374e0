/*
 * Keeps the console's settings as string values under one key in the machine-wide registry. The
 * server getter falls back to writing and returning a loopback default through the setter, so a
 * first read can create the key. The setter logs any failure to file and rethrows it, while the
 * install-path getter turns any failure or missing value into an empty string.
 */
using System;
using System.Data;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using Microsoft.VisualBasic;
using System.Net.Sockets;
using BrowseControl.comn;


namespace BrowseControl.conn
{
    class registry
    {
        private static string strRegPath = "SOFTWARE\\Dorvavik\\BrowseControl\\BCConsole";

        /// <summary>
        /// Returns true whenever it returns, because any failure is logged and rethrown, so false
        /// never reaches the caller.
        /// </summary>
        public static bool setRegistryEntry(string strKey, string strValue)
        {
            bool result = false;

            try
            {

                RegistryKey regKey = Registry.LocalMachine.OpenSubKey(strRegPath, true);
                try
                {
                    // OpenSubKey yields null when the key is absent, so the key is created before the
                    // value is written.
                    if (regKey == null)
                    {
                        regKey = Registry.LocalMachine.CreateSubKey(strRegPath);
                        regKey.SetValue(strKey, strValue);
                    }
                    else
                        regKey.SetValue(strKey, strValue);
                }
                finally
                {
                    if (regKey != null)
                        regKey.Close();
                }

                result = true;

            }
            catch (Exception e)
            {
                clsLogToFile.WriteFile(
                    Marshal.GetHRForException(e) + ": " + e.Message +
                    Environment.NewLine + e.StackTrace,
                   clsLogToFile.LOGTYPE.bcLogError, true);
                throw e;
            }

            return result;
        }

        public static string serverName
        {
            get
            {
                string strValue;

                try
                {

                    using (RegistryKey regKey = Registry.LocalMachine.OpenSubKey(strRegPath))
                    {
                        // A missing key leaves regKey null and throws here, which leads to the
                        // fallback below; a present key without a Server value returns null instead.
                        strValue = (string)regKey.GetValue("Server");
                    }

                }
                catch (Exception)
                {
                    strValue = "LOOPBACK";
                    // If this write fails, the exception is logged and the fallback is still returned.
                    try
                    {
                        setRegistryEntry("Server", strValue);
                    }
                    catch (Exception)
                    {
                    }
                }

                return strValue;
            }
        }

        public static string clientInstallPath
        {
            get
            {
                string strValue;

                try
                {

                    using (RegistryKey regKey = Registry.LocalMachine.OpenSubKey(strRegPath))
                    {
                        strValue = (string)regKey.GetValue("ClientInstallPath");
                    }

                    if (strValue == null)
                        strValue = "";
                }
                catch (Exception)
                {
                    strValue = "";
                }

                return strValue;
            }
        }
    }
}
