// Stand-in for the BrowseControl server service "BCServer" and for the client PCs it commands. The real
// service is not in the repository; this plain replacement lets the console (002) and the server manager
// (001) run. It reads CONSOLE_PORT, CLIENT_PORT and the mode (BC_MODE) from SETTINGS_TABLE at start, registers
// the simulated client PCs listed in clients.txt beside it (connected; new ones go into the ADDTOGROUP group,
// users into ADDTOGROUP_USER), listens for consoles on CONSOLE_PORT on 127.0.0.1 and answers their commands in
// the console's framing: GSI gets this machine's system information; SHT and TER take the target PCs offline,
// WOL brings them online, each followed by CON|Refresh|id; UNI removes the PC and sends UNI|id. At start and
// after each SCH it writes each PC's internet state (users' in user mode) to INTERNET_STATUS and sends
// sta|id|text for the connected ones. Every command is written to BCServer.log beside it. It stops when the file
// BCServer.stop appears beside it (the ServiceProcess stand-in's Stop) or on Ctrl+C, and then marks its PCs
// disconnected. Nothing goes to CLIENT_PORT.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using FirebirdSql.Data.FirebirdClient;

namespace BCServer
{
    /// <summary>
    /// Main opens the database, registers the PCs and starts a background thread that accepts
    /// consoles, then polls every 200 ms for the stop signal; its finally block closes the consoles
    /// and marks the PCs disconnected. Each console gets its own background reader thread, which
    /// collects bytes until takeFrame can cut out a whole frame and then passes its text to handle,
    /// which dispatches on the second field. All database work locks the one shared connection, and
    /// each transaction commits only after its work finishes without error. Sends lock their
    /// console link so that frames from different threads do not interleave.
    /// </summary>
    internal static class Program
    {
        private const char FIELD = '\x0b';
        // The account the console uses; the server manager sends the second password for the same account.
        private static readonly string[] s_astrPasswords = { "LOGIN_CODE_PLACEHOLDER", "YOUR_DB_PASSWORD" };
        private static readonly Encoding s_cp1252 = Encoding.GetEncoding(1252);
        private static readonly string s_strDir = AppDomain.CurrentDomain.BaseDirectory;
        private static readonly object s_objLog = new object();
        private static readonly List<ConsoleLink> s_lstConsoles = new List<ConsoleLink>();
        private static FbConnection s_con;
        private static bool s_blnUserMode;
        private static volatile bool s_blnStop;

        private sealed class ConsoleLink
        {
            public TcpClient Client;
            public bool Ready;   // has sent a command other than the CON greeting, so its main form is up
        }

        private static int Main()
        {
            string strPid = Path.Combine(s_strDir, "BCServer.pid");
            string strStop = Path.Combine(s_strDir, "BCServer.stop");
            TcpListener listener = null;
            try
            {
                File.WriteAllText(strPid, System.Diagnostics.Process.GetCurrentProcess().Id.ToString());
                System.Console.CancelKeyPress += (s, e) => { e.Cancel = true; s_blnStop = true; };
                s_con = openDB();
                object[] aobjSettings = queryRow("SELECT CONSOLE_PORT, CLIENT_PORT, BC_MODE, ADDTOGROUP FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1");
                int intConsolePort = Convert.ToInt32(aobjSettings[0]);
                s_blnUserMode = Convert.ToInt32(aobjSettings[2]) == 1;
                log("Started: console port " + intConsolePort + ", client port " + aobjSettings[1] + ", " + (s_blnUserMode ? "user" : "computer") + " mode");
                registerClients(Convert.ToInt32(aobjSettings[3]));
                listener = new TcpListener(IPAddress.Loopback, intConsolePort);
                listener.Start();
                new Thread(() => acceptConsoles(listener)) { IsBackground = true }.Start();
                while (!s_blnStop && !File.Exists(strStop))
                    Thread.Sleep(200);
                return 0;
            }
            catch (Exception ex)
            {
                log("ERR: " + ex);
                return 1;
            }
            finally
            {
                s_blnStop = true;
                if (listener != null)
                    listener.Stop();
                lock (s_lstConsoles)
                    foreach (ConsoleLink objConsole in s_lstConsoles)
                        objConsole.Client.Close();
                if (s_con != null)
                {
                    try { disconnectClients(); } catch (Exception ex) { log("ERR: " + ex.Message); }
                    s_con.Close();
                }
                log("Stopped");
                File.Delete(strStop);
                File.Delete(strPid);
            }
        }

        private static FbConnection openDB()
        {
            foreach (string strPassword in s_astrPasswords)
            {
                FbConnection con = new FbConnection("User=IBA80C03UR;Password=" + strPassword + ";Database=CWBCFBDB;DataSource=127.0.0.1;Port=3050;Dialect=3;Charset=NONE;Pooling=false");
                try
                {
                    con.Open();
                    return con;
                }
                catch (FbException ex)
                {
                    if (strPassword == s_astrPasswords[s_astrPasswords.Length - 1])
                        throw;
                    log("Database login failed (" + ex.Message + "), trying the next password");
                }
            }
            return null;
        }

        // ---- database ----------------------------------------------------------------------------------

        private static FbCommand command(string strSQL, FbTransaction tr, params object[] aobjValues)
        {
            FbCommand cmd = new FbCommand(strSQL, s_con, tr);
            for (int i = 0; i < aobjValues.Length; i++)
                cmd.Parameters.AddWithValue("@P" + i, aobjValues[i]);
            return cmd;
        }

        private static object[] queryRow(string strSQL, params object[] aobjValues)
        {
            lock (s_con)
                using (FbCommand cmd = command(strSQL, null, aobjValues))
                using (FbDataReader rdr = cmd.ExecuteReader())
                {
                    if (!rdr.Read())
                        throw new InvalidOperationException("No row: " + strSQL);
                    object[] aobjRow = new object[rdr.FieldCount];
                    rdr.GetValues(aobjRow);
                    return aobjRow;
                }
        }

        private static List<int> queryIds(FbTransaction tr, string strSQL, params object[] aobjValues)
        {
            List<int> lstIds = new List<int>();
            using (FbCommand cmd = command(strSQL, tr, aobjValues))
            using (FbDataReader rdr = cmd.ExecuteReader())
                while (rdr.Read())
                    lstIds.Add(Convert.ToInt32(rdr[0]));
            return lstIds;
        }

        private static void execute(FbTransaction tr, string strSQL, params object[] aobjValues)
        {
            using (FbCommand cmd = command(strSQL, tr, aobjValues))
                cmd.ExecuteNonQuery();
        }

        private static void inTransaction(Action<FbTransaction> work)
        {
            lock (s_con)
                using (FbTransaction tr = s_con.BeginTransaction())
                {
                    work(tr);
                    tr.Commit();
                }
        }

        // ---- simulated client PCs ----------------------------------------------------------------------

        private static List<string[]> readClients()
        {
            return File.ReadAllLines(Path.Combine(s_strDir, "clients.txt"))
                .Select(l => l.Trim()).Where(l => l.Length > 0 && !l.StartsWith("#"))
                .Select(l => l.Split((char[])null, StringSplitOptions.RemoveEmptyEntries)).ToList();
        }

        private static void registerClients(int intAddToGroup)
        {
            List<int> lstEntries = new List<int>();
            inTransaction(tr =>
            {
                foreach (string[] astrPC in readClients())
                {
                    List<int> lstIds = queryIds(tr, "SELECT COMPUTER_ID FROM COMPUTER_TABLE WHERE COMPUTER_NAME = @P0", astrPC[0]);
                    int intComputer = lstIds.Count > 0 ? lstIds[0] : queryIds(tr, "SELECT GEN_ID(COMPUTER_TABLE_COMPUTER_ID_GEN, 1) FROM RDB$DATABASE")[0];
                    if (lstIds.Count == 0)
                        execute(tr, "INSERT INTO COMPUTER_TABLE (COMPUTER_ID, GROUP_ID, COMPUTER_NAME, ALIAS, CONNECTION_STATUS) VALUES (@P0, @P1, @P2, @P2, 1)", intComputer, intAddToGroup, astrPC[0]);
                    execute(tr, "UPDATE COMPUTER_TABLE SET IP_ADDRESS = @P0, MAC_ADDRESS = @P1, CONNECTION_STATUS = 1, LAST_CONNECTED = CURRENT_TIMESTAMP WHERE COMPUTER_ID = @P2", astrPC[1], astrPC[2], intComputer);
                    if (s_blnUserMode && astrPC.Length > 3)
                    {
                        lstIds = queryIds(tr, "SELECT USER_ID FROM USER_TABLE WHERE USER_NAME = @P0", astrPC[3]);
                        int intUser = lstIds.Count > 0 ? lstIds[0] : queryIds(tr, "EXECUTE PROCEDURE INSERT_CONN_USER(@P0, 1, @P1, '')", astrPC[3], intComputer)[0];
                        if (queryIds(tr, "SELECT COMPUTER_USER_ID FROM COMPUTER_USER_TABLE WHERE COMPUTER_ID = @P0 AND USER_ID = @P1", intComputer, intUser).Count == 0)
                            execute(tr, "INSERT INTO COMPUTER_USER_TABLE (COMPUTER_USER_ID, COMPUTER_ID, USER_ID, LOGIN_STATUS) VALUES (GEN_ID(COMPUTER_USER_ID_GEN, 1), @P0, @P1, 0)", intComputer, intUser);
                        execute(tr, "UPDATE COMPUTER_USER_TABLE SET LOGIN_STATUS = 1, LOGIN_TIME = CURRENT_TIMESTAMP WHERE COMPUTER_ID = @P0 AND USER_ID = @P1", intComputer, intUser);
                        countLogins(tr, new List<int> { intUser });
                        lstEntries.Add(intUser);
                    }
                    else if (!s_blnUserMode)
                        lstEntries.Add(intComputer);
                    log("Client " + string.Join(" ", astrPC) + " connected as computer " + intComputer);
                }
            });
            reportInternet(lstEntries);
        }

        private static void disconnectClients()
        {
            inTransaction(tr =>
            {
                foreach (string[] astrPC in readClients())
                    foreach (int intComputer in queryIds(tr, "SELECT COMPUTER_ID FROM COMPUTER_TABLE WHERE COMPUTER_NAME = @P0", astrPC[0]))
                        setOnline(tr, intComputer, false);
            });
        }

        // Sets a PC's connection state; in user mode its users log off when it goes offline. Returns the users.
        private static List<int> setOnline(FbTransaction tr, int intComputer, bool blnOnline)
        {
            execute(tr, "UPDATE COMPUTER_TABLE SET CONNECTION_STATUS = @P0, " + (blnOnline ? "LAST_CONNECTED" : "LAST_DISCONNECTED") + " = CURRENT_TIMESTAMP WHERE COMPUTER_ID = @P1", blnOnline ? 1 : 0, intComputer);
            if (!s_blnUserMode)
                return new List<int>();
            List<int> lstUsers = queryIds(tr, "SELECT USER_ID FROM COMPUTER_USER_TABLE WHERE COMPUTER_ID = @P0", intComputer);
            if (!blnOnline)
                execute(tr, "UPDATE COMPUTER_USER_TABLE SET LOGIN_STATUS = 0, LOGOFF_TIME = CURRENT_TIMESTAMP WHERE COMPUTER_ID = @P0 AND LOGIN_STATUS = 1", intComputer);
            countLogins(tr, lstUsers);
            return lstUsers;
        }

        private static void countLogins(FbTransaction tr, List<int> lstUsers)
        {
            foreach (int intUser in lstUsers)
                execute(tr, "UPDATE USER_TABLE SET LOGIN_COUNT = (SELECT COUNT(*) FROM COMPUTER_USER_TABLE WHERE USER_ID = @P0 AND LOGIN_STATUS = 1) WHERE USER_ID = @P0", intUser);
        }

        // The console's target: s (a computer, or a user in user mode) when not 0, else every entry of group g.
        private static List<int> targets(FbTransaction tr, string strGroup, string strSystem)
        {
            int intSystem = Convert.ToInt32(strSystem);
            if (intSystem != 0)
                return new List<int> { intSystem };
            return queryIds(tr, s_blnUserMode ? "SELECT USER_ID FROM USER_TABLE WHERE GROUP_ID = @P0" : "SELECT COMPUTER_ID FROM COMPUTER_TABLE WHERE GROUP_ID = @P0", Convert.ToInt32(strGroup));
        }

        private static List<int> computersOf(FbTransaction tr, int intEntry)
        {
            return s_blnUserMode ? queryIds(tr, "SELECT COMPUTER_ID FROM COMPUTER_USER_TABLE WHERE USER_ID = @P0", intEntry) : new List<int> { intEntry };
        }

        // Internet state of each entry (computer, or user in user mode) from its own settings, or its group's while it
        // follows the group (APPLY_COMPUTERWISE_SETTINGS / APPLY_USERWISE_SETTINGS 0), keyed as GET_ACTIVE_SCH_TYPE:
        // SCHEDULE_TYPE 2 scheduler, 3 timer, else ON_INTERNET. Which schedule is on now and a timer running out are
        // the real server's work. Written to INTERNET_STATUS; sta|id|text goes out for the connected entries.
        private static void reportInternet(List<int> lstEntries)
        {
            List<string[]> lstStatus = new List<string[]>();
            inTransaction(tr =>
            {
                foreach (int intEntry in lstEntries)
                {
                    object[] aobjRow = null;
                    using (FbCommand cmd = command(s_blnUserMode
                        ? "SELECT E.LOGIN_COUNT, E.APPLY_USERWISE_SETTINGS, E.SCHEDULE_TYPE, E.ON_INTERNET, G.SCHEDULE_TYPE, G.ON_INTERNET FROM USER_TABLE E LEFT JOIN USERGROUP_TABLE G ON G.GROUP_ID = E.GROUP_ID WHERE E.USER_ID = @P0"
                        : "SELECT E.CONNECTION_STATUS, E.APPLY_COMPUTERWISE_SETTINGS, E.SCHEDULE_TYPE, E.ON_INTERNET, G.SCHEDULE_TYPE, G.ON_INTERNET FROM COMPUTER_TABLE E LEFT JOIN GROUP_TABLE G ON G.GROUP_ID = E.GROUP_ID WHERE E.COMPUTER_ID = @P0", tr, intEntry))
                    using (FbDataReader rdr = cmd.ExecuteReader())
                        if (rdr.Read())
                            rdr.GetValues(aobjRow = new object[rdr.FieldCount]);
                    if (aobjRow == null)
                        continue;
                    Func<int, int> value = i => aobjRow[i] is DBNull ? (i < 2 ? 0 : 1) : Convert.ToInt32(aobjRow[i]);   // unset: offline, follows, type 1, ON
                    int intFrom = value(1) == 1 ? 2 : 4;
                    string strStatus = value(intFrom) == 2 ? "Internet Scheduler" : value(intFrom) == 3 ? "Internet Timer" : value(intFrom + 1) == 0 ? "Internet OFF" : "Internet ON";
                    execute(tr, "UPDATE " + (s_blnUserMode ? "USER_TABLE SET INTERNET_STATUS = @P0 WHERE USER_ID" : "COMPUTER_TABLE SET INTERNET_STATUS = @P0 WHERE COMPUTER_ID") + " = @P1", strStatus, intEntry);
                    if (value(0) > 0)
                        lstStatus.Add(new[] { intEntry.ToString(), strStatus });
                }
            });
            foreach (string[] astrStatus in lstStatus)
                sendAll("sta", astrStatus[0], astrStatus[1]);
        }

        // ---- consoles ----------------------------------------------------------------------------------

        private static void acceptConsoles(TcpListener listener)
        {
            while (!s_blnStop)
            {
                try
                {
                    ConsoleLink objConsole = new ConsoleLink { Client = listener.AcceptTcpClient() };
                    lock (s_lstConsoles)
                        s_lstConsoles.Add(objConsole);
                    log("Console connected from " + objConsole.Client.Client.RemoteEndPoint);
                    new Thread(() => readConsole(objConsole)) { IsBackground = true }.Start();
                }
                catch (Exception ex)
                {
                    if (!s_blnStop)
                        log("ERR: " + ex.Message);
                }
            }
        }

        private static void readConsole(ConsoleLink objConsole)
        {
            List<byte> lstBuffer = new List<byte>();
            byte[] abytRead = new byte[8192];
            try
            {
                NetworkStream stream = objConsole.Client.GetStream();
                int intCount;
                while ((intCount = stream.Read(abytRead, 0, abytRead.Length)) > 0)
                {
                    lstBuffer.AddRange(abytRead.Take(intCount));
                    string strText;
                    while ((strText = takeFrame(lstBuffer)) != null)
                        handle(objConsole, strText);
                }
            }
            catch (Exception ex)
            {
                if (!s_blnStop)
                    log("ERR: " + ex.Message);
            }
            lock (s_lstConsoles)
                s_lstConsoles.Remove(objConsole);
            objConsole.Client.Close();
            log("Console disconnected");
        }

        private static void handle(ConsoleLink objConsole, string strText)
        {
            string[] astrField = strText.Split(FIELD);
            string strCode = astrField.Length > 1 ? astrField[1] : "";
            log("Received " + strText.Replace(FIELD, '|'));
            if (strCode != "CON")
                objConsole.Ready = true;
            try
            {
                switch (strCode)
                {
                    case "GSI":
                        send(objConsole, "gsi", new[] { astrField[2] }.Concat(systemInformation()).ToArray());
                        break;
                    case "SHT":
                    case "TER":
                    case "WOL":
                        List<int> lstEntries = null;
                        inTransaction(tr =>
                        {
                            lstEntries = targets(tr, astrField[2], astrField[3]);
                            foreach (int intEntry in lstEntries)
                                foreach (int intComputer in computersOf(tr, intEntry))
                                    setOnline(tr, intComputer, strCode == "WOL");
                        });
                        foreach (int intEntry in lstEntries)
                            sendAll("CON", "Refresh", intEntry.ToString());
                        break;
                    case "SCH":
                        List<int> lstTargets = null;
                        inTransaction(tr => lstTargets = targets(tr, astrField[2], astrField[3]));
                        reportInternet(lstTargets);
                        break;
                    case "UNI":
                        List<int> lstRemoved = null;
                        inTransaction(tr =>
                        {
                            lstRemoved = targets(tr, astrField[2], astrField[3]);
                            foreach (int intEntry in lstRemoved)
                                foreach (int intComputer in computersOf(tr, intEntry))
                                {
                                    List<int> lstUsers = queryIds(tr, "SELECT USER_ID FROM COMPUTER_USER_TABLE WHERE COMPUTER_ID = @P0", intComputer);
                                    execute(tr, "EXECUTE PROCEDURE FORCED_DELETE_COMPUTER(@P0)", intComputer);
                                    countLogins(tr, lstUsers);
                                }
                        });
                        foreach (int intEntry in lstRemoved)
                            sendAll("UNI", intEntry.ToString());
                        break;
                }
            }
            catch (Exception ex)
            {
                log("ERR: " + strCode + ": " + ex.Message);
            }
        }

        // Unsolicited status goes only to consoles whose main form is up (they have sent a command).
        private static void sendAll(params string[] astrFields)
        {
            lock (s_lstConsoles)
                foreach (ConsoleLink objConsole in s_lstConsoles.Where(c => c.Ready))
                    send(objConsole, astrFields[0], astrFields.Skip(1).ToArray());
        }

        private static void send(ConsoleLink objConsole, string strCode, string[] astrFields)
        {
            string strText = FIELD + strCode + FIELD + string.Concat(astrFields.Select(f => f.Replace(FIELD, ' ') + FIELD));
            byte[] abytFrame = frame(strText);
            try
            {
                lock (objConsole)
                    objConsole.Client.GetStream().Write(abytFrame, 0, abytFrame.Length);   // one frame, one write
                log("Sent " + strText.Replace(FIELD, '|'));
            }
            catch (Exception ex)
            {
                log("ERR: sending " + strCode + ": " + ex.Message);
            }
        }

        // ---- framing: 8 hex digits of length, then zlib(CP1252 text) + 16-byte size trailer, all UTF-16LE ----

        private static byte[] frame(string strText)
        {
            byte[] abytRaw = s_cp1252.GetBytes(strText);
            MemoryStream ms = new MemoryStream();
            ms.WriteByte(0x78);
            ms.WriteByte(0xDA);
            using (DeflateStream deflate = new DeflateStream(ms, CompressionLevel.Optimal, true))
                deflate.Write(abytRaw, 0, abytRaw.Length);
            uint a = 1, b = 0;
            foreach (byte byt in abytRaw)
            {
                a = (a + byt) % 65521;
                b = (b + a) % 65521;
            }
            uint adler = (b << 16) | a;
            ms.Write(new[] { (byte)(adler >> 24), (byte)(adler >> 16), (byte)(adler >> 8), (byte)adler }, 0, 4);
            byte[] abytTrailer = new byte[16];
            Encoding.ASCII.GetBytes(abytRaw.Length.ToString()).CopyTo(abytTrailer, 5);
            ms.Write(abytTrailer, 0, 16);
            string strBody = s_cp1252.GetString(ms.ToArray());
            return Encoding.Unicode.GetBytes(strBody.Length.ToString("X8") + strBody);
        }

        private static string takeFrame(List<byte> lstBuffer)
        {
            if (lstBuffer.Count < 16)
                return null;
            int intChars = Convert.ToInt32(Encoding.Unicode.GetString(lstBuffer.ToArray(), 0, 16), 16);
            if (lstBuffer.Count < 16 + 2 * intChars)
                return null;
            byte[] abytBody = s_cp1252.GetBytes(Encoding.Unicode.GetString(lstBuffer.ToArray(), 16, 2 * intChars));
            lstBuffer.RemoveRange(0, 16 + 2 * intChars);
            MemoryStream msText = new MemoryStream();
            using (DeflateStream inflate = new DeflateStream(new MemoryStream(abytBody, 2, abytBody.Length - 2 - 16), CompressionMode.Decompress))
                inflate.CopyTo(msText);
            return s_cp1252.GetString(msText.ToArray());
        }

        // ---- the 21 fields of a gsi reply, from this machine -----------------------------------------------

        private static string[] systemInformation()
        {
            Dictionary<string, string> cpu = keyValues("/proc/cpuinfo", ':');
            Dictionary<string, string> mem = keyValues("/proc/meminfo", ':');
            Func<string, long> bytes = k => mem.ContainsKey(k) ? long.Parse(mem[k].Split(' ')[0]) * 1024 : 0;
            long lngTotal = bytes("MemTotal"), lngAvail = bytes("MemAvailable");
            NetworkInterface nic = NetworkInterface.GetAllNetworkInterfaces()
                .FirstOrDefault(n => n.OperationalStatus == OperationalStatus.Up && n.NetworkInterfaceType != NetworkInterfaceType.Loopback);
            string strIP = nic == null ? "" : nic.GetIPProperties().UnicastAddresses
                .Where(u => u.Address.AddressFamily == AddressFamily.InterNetwork).Select(u => u.Address.ToString()).FirstOrDefault() ?? "";
            Func<string, string> get = k => cpu.ContainsKey(k) ? cpu[k] : "";
            return new[]
            {
                Environment.MachineName,
                Environment.UserName,
                Environment.OSVersion.ToString(),
                nic == null ? "" : string.Join("-", nic.GetPhysicalAddress().GetAddressBytes().Select(x => x.ToString("X2"))),
                get("model name"),
                RuntimeInformation.OSArchitecture.ToString(),
                "Family " + get("cpu family") + " Model " + get("model") + " Stepping " + get("stepping"),
                get("cpu MHz") + " MHz",
                get("vendor_id"),
                readLine("/sys/class/dmi/id/bios_version"),
                readLine("/sys/class/dmi/id/bios_date"),
                lngTotal.ToString(),
                lngAvail.ToString(),
                (lngTotal + bytes("SwapTotal")).ToString(),
                (lngAvail + bytes("SwapFree")).ToString(),
                bytes("SwapTotal").ToString(),
                bytes("SwapFree").ToString(),
                lngTotal == 0 ? "0" : (100 - lngAvail * 100 / lngTotal).ToString(),
                Environment.GetFolderPath(Environment.SpecialFolder.Windows),
                Environment.SystemDirectory,
                strIP
            };
        }

        private static Dictionary<string, string> keyValues(string strFile, char chrSeparator)
        {
            Dictionary<string, string> dic = new Dictionary<string, string>();
            if (File.Exists(strFile))
                foreach (string strLine in File.ReadAllLines(strFile))
                {
                    int i = strLine.IndexOf(chrSeparator);
                    if (i > 0 && !dic.ContainsKey(strLine.Substring(0, i).Trim()))
                        dic[strLine.Substring(0, i).Trim()] = strLine.Substring(i + 1).Trim();
                }
            return dic;
        }

        private static string readLine(string strFile)
        {
            return File.Exists(strFile) ? File.ReadAllText(strFile).Trim() : "";
        }

        private static void log(string strText)
        {
            lock (s_objLog)
                File.AppendAllText(Path.Combine(s_strDir, "BCServer.log"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + " " + strText + Environment.NewLine);
        }
    }
}
