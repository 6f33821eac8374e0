/*
 * Runs the console's side of a length-prefixed socket protocol with the server and connects it to
 * the forms and the Firebird database. On the way out, Send adds a timestamp and a delimiter to
 * the text, compresses it, puts an 8-character hex length in front and sends it as UTF-16.
 * ReceiveCallback undoes these steps, rebuilds messages that arrive split or merged across reads,
 * and passes each one to doData, which dispatches on its first delimited token. The callbacks run
 * on thread-pool threads and share static state in config: the console socket, the connect event,
 * g_blnData, g_intdataLength and g_strResponse. getCultureInfo must run before any message is sent
 * or parsed, because it sets the delimiter g_Chr. A failed send or a closed connection ends in
 * socketDispose, which can disable every form and exit the process; the remaining methods open
 * dialogs and apply an operator's stored layout and menu permissions to the main form.
 */
using System;
using BrowseControl.conn;
using BrowseControl.cls;
using BrowseControl.bcObj;
using FirebirdSql.Data.FirebirdClient;
using System.Windows.Forms;
using System.Diagnostics;
using System.Data;
using System.Text;
using System.ServiceProcess;
using System.Globalization;
using System.Threading;
using System.Net.Sockets;
using System.Net;
using System.Management;
using System.IO;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;

namespace BrowseControl.comn
{
    /// <summary>
    /// Nearly all members are static; the instance members are getOptions, getLogout,
    /// getMemoryKiloBytes, getVersion and checkConnect. Every method reads or writes fields of
    /// config, so code running on socket callback threads and code running on the UI thread work on
    /// the same shared state.
    /// </summary>
    class func
    {
        public static ServiceController FBController;
        /// <summary>
        /// Cached delegate for Control.Invoke; it runs closeConForm on the thread that owns the
        /// connecting dialog, because a form must be closed on its own thread.
        /// </summary>
        private static delConFormClose closeDelegate = new delConFormClose(closeConForm);
        /// <summary>
        /// Cached delegate that socketDispose uses to run disableForms on the UI thread when
        /// teardown starts from a socket callback thread.
        /// </summary>
        private static delDisableForm disableDelegate = new delDisableForm(disableForms);
        /// <summary>
        /// Used only by fbConnect and fbConnectCallback to probe whether the database port accepts
        /// a TCP connection; the callback closes it and sets it back to null.
        /// </summary>
        private static Socket sktDB = null;

        /// <summary>
        /// Parameterless signatures that match closeConForm and disableForms, so either method can
        /// be passed to Control.Invoke with no arguments.
        /// </summary>
        private delegate void delConFormClose();
        private delegate void delDisableForm();

        #region Connection Process Start/Stop
        
        #region Connecting Dialog
        /// <summary>
        /// This method start the thread and shows the connecting form.
        /// </summary>
        public static void startConnectionProcess()
        {
            try
            {
                // Only one connecting dialog exists at a time: while g_threadConnect is set, a
                // second call does nothing.
                if (config.g_threadConnect == null)
                {
                    // The form is created here and shown by showConnect on the new thread, where
                    // ShowDialog runs its own message loop, so the caller keeps running while the
                    // connection is attempted.
                    config.g_frmCon = new frmConnecting();
                    config.g_threadConnect = null;

                    config.g_threadConnect = new Thread(new ThreadStart(showConnect));
                    // A thread that has just been constructed is never alive, so this test always
                    // passes and Start always runs.
                    if (config.g_threadConnect.IsAlive == false)
                    {
                        config.g_threadConnect.Start();
                    }
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                // Errors are logged with their HRESULT, message and stack trace and then rethrown
                // to the caller; most helpers in this class follow the same log-and-rethrow
                // pattern.
                throw err;
            }
        }

        /// <summary>
        /// This method close connecting form and kills the thread.
        /// </summary>
        public static void endConnectionProcess()
        {
            try
            {
                // Nothing happens unless startConnectionProcess left a dialog thread that is still
                // running.
                if (config.g_threadConnect != null && config.g_threadConnect.IsAlive)
                {
                    if (config.g_frmCon != null)
                    {
                        // Until the dialog thread has shown the form, InvokeRequired is false and
                        // Close would be skipped, leaving Join below waiting for ever. Mono marks
                        // the form visible and its handle created before it records the handle's
                        // thread, so InvokeRequired itself is waited for.
                        while (config.g_threadConnect.IsAlive && !(config.g_frmCon.InvokeRequired && config.g_frmCon.Visible))
                            Thread.Sleep(10);
                        // Close has to run on the dialog's own thread, so a call from any other
                        // thread is sent there through closeDelegate.
                        if (config.g_frmCon.InvokeRequired)
                        {
                            config.g_frmCon.Invoke(closeDelegate);
                        }

                        config.g_frmCon = null;
                    }

                    // Join waits for showConnect to return, and that happens only once ShowDialog
                    // ends, so the form is closed first; joining before the close would block this
                    // thread until the dialog was dismissed some other way.
                    config.g_threadConnect.Join();
                    // Clearing the field allows a later startConnectionProcess to open a new
                    // dialog.
                    config.g_threadConnect = null;
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This method closes the connection form.
        /// </summary>
        private static void closeConForm()
        {
            try
            {
                // Reached through Invoke on the dialog thread; closing the form ends ShowDialog in
                // showConnect, which lets the thread finish.
                config.g_frmCon.Close();
            }
            catch (Exception srcErr)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(srcErr) + ": " + srcErr.Message + Environment.NewLine + srcErr.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw srcErr;
            }
        }

        /// <summary>
        /// This method shows the connecting form.
        /// </summary>
        private static void showConnect()
        {
            // Thread body: it blocks inside ShowDialog until the dialog closes, then the thread
            // ends and the Join in endConnectionProcess returns.
            config.g_frmCon.ShowDialog();
        }
        #endregion
        #endregion

        #region Database Connectivity

        #region Firebird DB
        /// <summary>
        /// This method checks the connection to the database and closes it.
        /// </summary>
        public static bool openDB()
        {
            // Returns true once Open succeeds. The connection is closed again straight away, so
            // the method only tests that the connection string reaches a working database and
            // keeps no session open.
            bool blnStatus = false;
            FbConnection cnDB = null;

            try
            {
                conn.bConnection.strPconnection = "";
                cnDB = new FbConnection(conn.bConnection.connectionString);

                cnDB.Open();
                // This is set before Close, so an exception thrown by Close still leaves the
                // result true.
                blnStatus = true;
                
                if(cnDB.State == ConnectionState.Open) {
                    cnDB.Close();
                }

                cnDB = null;
            }
            catch (FbException fbx)
            {
                // A Firebird error during Open leaves blnStatus false; nothing is logged and the
                // caller only sees the false result.
                cnDB = null;
            }
            catch(Exception err)
            {

                // Any other exception also returns false, after closing and disposing a connection
                // object that had been created.
                if (cnDB != null)
                {
                    cnDB.Close();
                    cnDB.Dispose();
                    cnDB = null;
                }
            }

            return blnStatus;
        }

        /// <summary>
        /// This method closes the database connection.
        /// </summary>
        public static void closeDB()
        {
            FbConnection cnDB;

            try
            {
                cnDB = new FbConnection(conn.bConnection.connectionString);
                cnDB.ConnectionTimeout.Equals(5);
                cnDB.Close();
                cnDB.Dispose();
                cnDB = null;
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                clsLogToFile.logClose();
                // A failure here counts as fatal: it is logged, the log file is closed and the
                // process exits with code 0.
                Environment.Exit(0);
            }
        }
        #endregion

        #region Console Connectivity

        #region Firebird DB Connection

        /// <summary>
        /// This method returns the IP address of the specified host.
        /// </summary>
        /// <param name="ipHostInfo">The host whose IP is to be resolved</param>
        /// <returns></returns>
        public static IPAddress getIPv4(IPHostEntry ipHostInfo)
        {
            int i=0;
            IPAddress ipAddress = null;

            try
            {
                // Walks AddressList in order and stops at the first InterNetwork (IPv4) entry, so
                // a host that lists IPv6 addresses first still resolves to its IPv4 one; an empty
                // list leaves the result null.
                for (i = 0;i < ipHostInfo.AddressList.Length;i++)
                {
                    ipAddress = (IPAddress)ipHostInfo.AddressList[i];
                    if (ipAddress.AddressFamily == AddressFamily.InterNetwork)
                    {
                        break;
                    }
                }
            }
            catch (Exception err)
            {
                // A lookup error is logged and does not propagate; the value ipAddress held at
                // that point is returned.
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
            }

            return ipAddress;
        }

        /// <summary>
        /// Checks within 10 seconds whether the database port on the server named in the registry
        /// accepts a TCP connection. It returns true only if fbConnectCallback finished the connect
        /// in time, and the probe socket is closed on every path, so no database session is
        /// created.
        /// </summary>
        public static bool fbConnect()
        {
            string strServerName = null;
            bool blnStatus = false;
            int intPort = 0;
            IPHostEntry ipHostInfo;
            IPAddress ipAddress;
            IPEndPoint remoteEP = null;

            try
            {
                strServerName = conn.registry.serverName.Trim();
                // The port is the fixed default database port from config; it is not read from the
                // database, which may not be reachable yet.
                intPort = config.g_cINTDEFAULTDATABASEPORT;

                if (strServerName != "")
                {
                    ipHostInfo = Dns.GetHostEntry(strServerName);
                    ipAddress = getIPv4(ipHostInfo);
                    // The callers treat null as meaning no IPv4 address; the attempt stops here,
                    // is logged, and false is returned.
                    if (ipAddress == null)
                    {
                        clsLogToFile.WriteFile("No IPv4 associated with this computer.", clsLogToFile.LOGTYPE.bcLogError, true);
                        return blnStatus;
                    }

                    remoteEP = new IPEndPoint(ipAddress, intPort);
                }

                sktDB = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
                // BeginConnect returns at once; fbConnectCallback completes the connect on a
                // thread-pool thread and signals g_evtConnectDone when it succeeds.
                config.g_evtConnectDone.Reset();
                sktDB.BeginConnect(remoteEP, new AsyncCallback(fbConnectCallback), sktDB);
                // Waits up to 10000 ms for that signal. g_evtConnectDone is the same event that
                // consolConnect resets and waits on.
                if (config.g_evtConnectDone.WaitOne(10000, true))
                {
                    blnStatus = true;
                }
                else
                {
                    blnStatus = false;
                    // On timeout the pending socket is closed and the field cleared, so nothing
                    // stays connected.
                    sktDB.Close();
                    sktDB = null;
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                blnStatus = false;
            }

            return blnStatus;
        }

        public static void fbConnectCallback(IAsyncResult ar)
        {
            try
            {
                // The socket is taken from the async state passed to BeginConnect rather than from
                // the field.
                sktDB = (Socket)ar.AsyncState;

                if (sktDB != null)
                {
                    // EndConnect throws when the connect failed; the event is then never set and
                    // fbConnect gives up after its 10-second wait.
                    sktDB.EndConnect(ar);
                    config.g_evtConnectDone.Set();
                    // Only reachability matters, so the probe socket is closed right after the
                    // signal.
                    sktDB.Close();
                }

                sktDB = null;
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                // A failed probe also clears g_blnConsoleConnectFlag, the flag the console
                // connection uses to mark itself disconnected.
                config.g_blnConsoleConnectFlag = false;
            }
        }
        #endregion

        #region Console Socket
        /// <summary>
        /// This method creates a connection to the server board.
        /// </summary>
        /// <returns></returns>
        public static bool consolConnect()
        {
            string strServerName = null;
            bool blnStatus = false;
            int intPort = 0;
            FbDataReader rsDetails = null;
            IPHostEntry ipHostInfo;
            IPAddress ipAddress;
            IPEndPoint remoteEP = null;

            try
            {
                // getConn returns a reader over connection settings. Only CONSOLE_PORT is taken
                // from it, and if several rows come back the last one wins; the server name always
                // comes from the registry.
                rsDetails = config.g_objOptions.getConn();

                while (rsDetails.Read() == true)
                {
                    strServerName = conn.registry.serverName.Trim();
                    intPort = Convert.ToInt32((rsDetails["CONSOLE_PORT"]));
                }

                // The reader is closed before connecting, so database resources are released
                // however the connect turns out.
                rsDetails.Close();
                rsDetails = null;

                // An empty server name leaves remoteEP null; BeginConnect then throws and the
                // catch below turns that into false.
                if (strServerName != "")
                {
                    ipHostInfo = Dns.GetHostEntry(strServerName);
                    ipAddress = getIPv4(ipHostInfo);
                    if (ipAddress == null)
                    {
                        clsLogToFile.WriteFile("No IPv4 associated with this computer.", clsLogToFile.LOGTYPE.bcLogError, true);
                        return blnStatus;
                    }

                    remoteEP = new IPEndPoint(ipAddress, intPort);
                }

                // The event is reset before each attempt, so a signal left over from an earlier
                // connect or from the database probe cannot count as success.
                config.g_evtConnectDone.Reset();
                config.g_sktConsole = null;
                config.g_sktConsole = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
                // Each new socket greets the server again, also after a logout.
                config.g_blnInformSend = false;
                // ConnectCallback finishes the connect on a thread-pool thread, sets the connected
                // flag and the event, and sends the console's greeting.
                config.g_sktConsole.BeginConnect(remoteEP, new AsyncCallback(ConnectCallback), config.g_sktConsole);
                // Success means the callback signalled within 10 seconds. Only then is the first
                // asynchronous receive posted; from then on ReceiveCallback posts each following
                // receive itself for the life of the connection.
                if (config.g_evtConnectDone.WaitOne(10000, true))
                {
                    blnStatus = true;
                    Receive();
                }
                else
                {
                    blnStatus = false;
                }
            }
            catch
            {
                // Any exception, such as a DNS failure, a non-numeric port or a null endpoint,
                // gives false without being logged.
                blnStatus = false;
            }
            return blnStatus;
        }

        /// <summary>
        /// This method is the call back method for connecting to the server.
        /// </summary>
        /// <param name="ar"></param>
        public static void ConnectCallback(IAsyncResult ar)
        {
            try
            {
                // Stores the completed socket in config.g_sktConsole, which Send, Receive and
                // socketDispose all use.
                config.g_sktConsole = (Socket)ar.AsyncState;
                config.g_sktConsole.EndConnect(ar);

                // The flag and the event are set before the greeting is sent, so consolConnect may
                // already be posting its first receive while the send is still in progress.
                config.g_blnConsoleConnectFlag = true;
                config.g_evtConnectDone.Set();

                //Send ConsoleStatus
                if (config.g_blnInformSend == false)
                {
                    // The CON greeting from getConsoleInformation goes out once per connection:
                    // consolConnect clears g_blnInformSend for each new socket.
                    func.Send(config.g_sktConsole, getConsoleInformation());
                    config.g_blnInformSend = true;
                }
            }
            catch (SocketException)
            {
                // A failed connect only clears the flag. The event is not set, so consolConnect
                // reports false after its 10-second wait.
                config.g_blnConsoleConnectFlag = false;
            }
            catch (Exception)
            {
                config.g_blnConsoleConnectFlag = false;
            }
        }

        /// <summary>
        /// This method start receiving asynchronously.
        /// </summary>
        public static void Receive()
        {
            try
            {
                // Each call creates a new stateObject with the receive buffer and a StringBuilder.
                // That one object is passed on through every re-posted ReceiveCallback on this
                // connection, so a partial message stays in its m_SB between reads.
                stateObject state = new stateObject();
                state.m_sktServerSocket = config.g_sktConsole;

                config.g_sktConsole.BeginReceive(state.m_buffer, 0, state.m_cINTBUFFERSIZE,
                    SocketFlags.None, new System.AsyncCallback(ReceiveCallback), state);
            }
            catch (SocketException sockErr)
            {
                // A socket error here is logged as information and marks the console as
                // disconnected; the socket itself is not disposed on this path.
                clsLogToFile.WriteFile(sockErr.Message, clsLogToFile.LOGTYPE.bcLogInfo, true);
                config.g_blnConsoleConnectFlag = false;
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This methos is the call back for receiving asynchronously.
        /// </summary>
        /// <param name="ar"></param>
        private static void ReceiveCallback(IAsyncResult ar)
        {
            stateObject state;
            int intbytesRead;
            string strResponse,strResponseData;
            System.Type lockType;

            // All receive callbacks take a lock on the stateObject type, because they share
            // g_blnData, g_intdataLength and g_strResponse. The finally block releases the lock on
            // every path, the early returns included.
            Monitor.Enter(lockType = typeof(stateObject));

            try
            {
                //Retrieve state objects and client from the async State
                state = (stateObject)ar.AsyncState;
                // The socket comes from the state object, so the callback uses the socket the
                // receive was posted on.
                config.g_sktConsole = state.m_sktServerSocket;

                if (config.g_sktConsole != null)
                {
                    //Read data from the socket
                    if (config.g_sktConsole.Connected == true)
                    {
                        // EndReceive gives the number of bytes in this read; 0 means the server
                        // closed the connection and leads to socketDispose in the else branch
                        // below.
                        intbytesRead = config.g_sktConsole.EndReceive(ar);
                        if (intbytesRead > 0)
                        {
                            //If the data is received directly then make the data blank and read else assume that previous packet is still recevied and append them together.
                            if (config.g_blnData)
                            {
                                // g_blnData true means the previous message was complete, so this
                                // chunk starts a new one and replaces whatever the builder held.
                                state.m_SB.Remove(0, state.m_SB.Length);
                                // The bytes are decoded as UTF-16 (Encoding.Unicode), as Send
                                // encodes them, so the header and the length it carries count
                                // characters: a 300-character payload with its 8-character header
                                // arrives as 616 bytes.
                                state.m_SB.Insert(0, Encoding.Unicode.GetString(state.m_buffer, 0, intbytesRead));
                            }
                            else
                            {
                                // g_blnData false means an earlier pass kept an unfinished piece
                                // in the builder. The new chunk is appended to it and the flag is
                                // set again, so getOrigData reads the header at the front of the
                                // joined text.
                                state.m_SB.Append(Encoding.Unicode.GetString(state.m_buffer, 0, intbytesRead));
                                config.g_blnData = true;
                            }

                            // A read that leaves only a single character in the builder is not
                            // parsed and goes straight to the re-post at the end.
                            if (state.m_SB.Length > 1)
                            {
                                // g_strResponse takes the whole buffer, header included;
                                // getOrigData then strips the 8-character header from both
                                // g_strResponse and the builder and stores the length the header
                                // gives.
                                config.g_strResponse = state.m_SB.ToString();

                                //get the original data from the recvd data.
                                getOrigData(ref state.m_SB, ref config.g_strResponse);

                                //Check for complete data recieved
                                if ((config.g_strResponse.Length == 0 && config.g_intdataLength == 0))
                                {
                                    // An empty payload with length 0 means the header did not
                                    // parse; nothing is dispatched.
                                    config.g_blnData = true;
                                }
                                else if (config.g_strResponse.Length < config.g_intdataLength)
                                {
                                    //Update the state flag to make sure the next read is new and wait for other packet.
                                    config.g_blnData = false;
                                    // The payload is shorter than its header says. getOrigData
                                    // took the header off the builder, so it is put back in front,
                                    // as for a partial message in the loop below; the flag is
                                    // cleared and another receive is posted for the rest.
                                    strResponse = "";
                                    state.m_SB.Insert(0, appendLengthWithData(ref strResponse, config.g_intdataLength.ToString()));
                                    state.m_sktServerSocket.BeginReceive(state.m_buffer, 0, state.m_cINTBUFFERSIZE,
                                        System.Net.Sockets.SocketFlags.None, new System.AsyncCallback(ReceiveCallback), state);
                                    // As there, returning skips the reset at the end of the method.
                                    return;
                                }
                                //Convert the Corrupt data into Proper one
                                else if (config.g_strResponse.Length == config.g_intdataLength)
                                {
                                    // Exactly one complete message: it is decompressed in place
                                    // and passed to doData.
                                    compDecomp.ZDecompressString((config.g_strResponse), ref config.g_strResponse);
                                    doData(config.g_strResponse);
                                }
                                else if (config.g_strResponse.Length > config.g_intdataLength)
                                {
                                    // More characters than the first header covers means that
                                    // message is followed by one or more others, each with its own
                                    // 8-character header. Example: 00000004ABCD00000003XYZ gives
                                    // datalength 4 and strResponse ABCD00000003XYZ. The loop
                                    // dispatches ABCD; getCorrectData cuts it off and reads
                                    // 00000003; the next pass dispatches XYZ, and the empty
                                    // remainder ends the loop.
                                    int datalength = config.g_intdataLength;
                                    strResponse = config.g_strResponse;
                                    while (strResponse != "")
                                    {
                                        //for the response with invalid len indicator
                                        if (datalength == -8)
                                        {
                                            // -8 comes from getCorrectData and means 1 to 7
                                            // characters are left, too few for a header. They are
                                            // kept in the builder with g_blnData false, so the
                                            // next read is appended and the header can then be
                                            // read whole.
                                            state.m_SB.Remove(0, state.m_SB.Length);
                                            state.m_SB.Insert(0, strResponse);

                                            config.g_blnData = false;
                                            state.m_sktServerSocket.BeginReceive(state.m_buffer, 0, state.m_cINTBUFFERSIZE,
                                                System.Net.Sockets.SocketFlags.None, new System.AsyncCallback(ReceiveCallback), state);
                                            // Returning here skips the reset at the end of the
                                            // method, so the kept text and the cleared flag last
                                            // until the next read; the finally block still
                                            // releases the lock.
                                            return;
                                        }
                                        else
                                        {
                                            // A header can promise more characters than are left;
                                            // the whole remainder is then taken and handled below
                                            // as a partial message.
                                            if (datalength > strResponse.Length)
                                            {
                                                strResponseData = strResponse;
                                            }
                                            else
                                            {
                                                //get the proper data
                                                strResponseData = strResponse.Substring(0, datalength);
                                            }
                                            
                                            // A header that gave 0 with nothing left ends the
                                            // loop.
                                            if (strResponseData.Length == 0 && datalength == 0)
                                            {
                                                break;
                                            }
                                            if (strResponseData.Length == datalength)
                                            {
                                                // A complete message is decompressed and passed to
                                                // doData; config.g_strResponse is overwritten with
                                                // the decompressed text.
                                                compDecomp.ZDecompressString((strResponseData), ref strResponseData);
                                                config.g_strResponse = strResponseData;
                                                doData(config.g_strResponse);
                                            }
                                            else if (strResponseData.Length < datalength)
                                            {
                                                // A partial trailing message gets its 8-character
                                                // hex header rebuilt from datalength and put back in
                                                // front, so after the next read getOrigData finds
                                                // header and payload together again.
                                                appendLengthWithData(ref strResponseData, datalength.ToString());
                                                state.m_SB.Remove(0, state.m_SB.Length);
                                                state.m_SB.Insert(0, strResponseData);

                                                config.g_blnData = false;
                                                state.m_sktServerSocket.BeginReceive(state.m_buffer, 0, state.m_cINTBUFFERSIZE,
                                                    System.Net.Sockets.SocketFlags.None, new System.AsyncCallback(ReceiveCallback), state);
                                                return;
                                            }
                                        }

                                        if (strResponse != "")
                                        {
                                            // Cuts off the message just handled and reads the next
                                            // header into datalength, or sets datalength to -8 or
                                            // 0 when the tail is short or empty.
                                            getCorrectData(ref strResponse, ref datalength);
                                        }
                                    }
                                }
                            }

                            // Every path that reaches this point treats the buffer as used up: the
                            // next read starts a new message and another receive is posted, which
                            // keeps the receive loop running.
                            config.g_blnData = true;
                            config.g_intdataLength = 0;

                            state.m_sktServerSocket.BeginReceive(state.m_buffer, 0, state.m_cINTBUFFERSIZE,
                                System.Net.Sockets.SocketFlags.None, new System.AsyncCallback(ReceiveCallback), state);

                        }
                        else
                        {
                            // A zero-byte read means the server closed the socket.
                            socketDispose();
                        }
                    }
                }
            }
            catch (SocketException)
            {
                // A socket error resets the reassembly flag and goes to socketDispose, which may
                // end the process depending on g_blndisConnect.
                config.g_blnData = true;
                socketDispose();
            }
            catch (Exception err)
            {
                // Other errors, a message that doData fails on among them, are logged and that
                // message is dropped. Unless the socket has gone, the flags are reset and another
                // receive is posted, as at the end of the try block, so receiving goes on.
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                state = (stateObject)ar.AsyncState;
                if (!(err is ObjectDisposedException) && state.m_sktServerSocket.Connected)
                {
                    config.g_blnData = true;
                    config.g_intdataLength = 0;
                    state.m_sktServerSocket.BeginReceive(state.m_buffer, 0, state.m_cINTBUFFERSIZE,
                        System.Net.Sockets.SocketFlags.None, new System.AsyncCallback(ReceiveCallback), state);
                }
            }
            finally
            {
                Monitor.Exit(lockType);
            }
        }

        /// <summary>
        /// This method sends the specified data to the server board.
        /// </summary>
        /// <param name="sktConsole"></param>
        /// <param name="data"></param>
        public static void Send(Socket sktConsole, string data)
        {
            try
            {
                // The thread culture is switched to the English culture so that the timestamp's
                // date separator, time separator and AM/PM designator match the MM/dd/yyyy
                // hh:mm:ss tt layout that getFormattedDate parses.
                Thread.CurrentThread.CurrentCulture = config.g_cENGLISHCULTURE;

                // Every outgoing message ends with the sender's local timestamp as its last field,
                // followed by one more g_Chr delimiter.
                data = data + System.String.Format("{0:MM/dd/yyyy hh:mm:ss tt}", System.DateTime.Now) + config.g_Chr;

                // The order mirrors ReceiveCallback: compress first, then put the length of the
                // compressed text in front, then encode as UTF-16.
                compDecomp.ZCompressString(data, ref data);
                getFormattedData(ref data);
                // The encoded bytes go into config.g_byteData, one shared buffer that every send
                // reuses.
                config.g_byteData = Encoding.Unicode.GetBytes(data);

                if (sktConsole.Connected == true)
                {
                    // BeginSend returns at once; SendCallback completes the send on a thread-pool
                    // thread.
                    sktConsole.BeginSend(config.g_byteData, 0, config.g_byteData.Length, SocketFlags.None, new AsyncCallback(SendCallback), sktConsole);
                }
                else
                {
                    // Setting g_blndisConnect to false before socketDispose picks its fatal
                    // branch: the forms are disabled and the process exits.
                    config.g_blndisConnect = false;
                    socketDispose();
                }

                // The local culture is restored for the rest of the UI code once the send has been
                // started.
                Thread.CurrentThread.CurrentCulture = config.g_cLOCALCULTURE;
            }
            catch (SocketException)
            {
                // A socket error takes the same fatal path as sending on a socket that is no
                // longer connected.
                clsLogToFile.WriteFile("Error during data send, Connection closed.", clsLogToFile.LOGTYPE.bcLogError, true);
                config.g_blndisConnect = false;
                socketDispose();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This method is the call callback for the send asynchronously.
        /// </summary>
        /// <param name="ar"></param>
        private static void SendCallback(IAsyncResult ar)
        {
            try
            {
                Socket sktConsole = (Socket)ar.AsyncState;
                if (sktConsole != null)
                {
                    // EndSend is called only while the socket still reports Connected. Errors are
                    // logged and not rethrown, because no caller waits on this callback.
                    if (sktConsole.Connected == true)
                    {
                        int bytesSent = sktConsole.EndSend(ar);
                    }
                }
            }
            catch (SocketException sockErr)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(sockErr) + ": " + sockErr.Message + Environment.NewLine + sockErr.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
            }
        }

        /// <summary>
        /// This method disposes the socket.
        /// </summary>
        private static void socketDispose()
        {
            try
            {
                // g_blndisConnect false is the fatal branch: the forms are disabled, the socket
                // shut down, the database closed, the log closed and the process exited with code
                // 0. When the flag is true, only the socket is shut down and closed.
                if (config.g_blndisConnect == false)
                {
                    // Forms are disabled through Invoke only when this code runs off the UI
                    // thread. Called on the UI thread, neither branch is taken and the forms stay
                    // enabled. The main form is tried first, then the log form.
                    if (config.g_frmBC != null && config.g_frmBC.InvokeRequired)
                    {
                        config.g_frmBC.Invoke(disableDelegate);
                    }
                    else if (config.g_frmLog != null && config.g_frmLog.InvokeRequired)
                    {
                        config.g_frmLog.Invoke(disableDelegate);
                    }
                    
                    // Called before the socket is shut down; if the delegate is null the call
                    // throws, and the catch below logs the error and exits the process.
                    config.g_stopDel();

                    if (config.g_sktConsole != null)
                    {
                        // Shutdown and Close run only while the socket still reports Connected.
                        if (config.g_sktConsole.Connected == true)
                        {
                            config.g_sktConsole.Shutdown(SocketShutdown.Both);
                            config.g_sktConsole.Close();
                        }
                    }

                    closeDB();
                    clsLogToFile.logClose();
                    Environment.Exit(0);
                }
                else
                {
                    if (config.g_sktConsole != null)
                    {
                        if (config.g_sktConsole.Connected == true)
                        {
                            config.g_sktConsole.Shutdown(SocketShutdown.Both);
                            config.g_sktConsole.Close();
                        }
                    }
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                // Any error during teardown is logged and the process exits with code 0.
                Environment.Exit(0);
            }
        }

        /// <summary>
        /// This method processes the data received from the server board.
        /// </summary>
        /// <param name="strData">Data.</param>
        public static void doData(string strData)
        {
            string strDataStrnd;
            try
            {
                // Token 1 is the command. CON, UNI and sta refresh the main console with the whole
                // message, gsi opens the system information dialog, and anything else, including
                // an empty first token, is ignored. The comparison is exact and case-sensitive, so
                // CON must be upper case and gsi lower case.
                strDataStrnd = func.getDataAt(strData, 1);

                if (strDataStrnd != "")
                {
                    if (strDataStrnd == "CON")
                    {
                        // The refresh happens only while the main form exists; status messages
                        // that arrive before it is created are dropped.
                        if (config.g_frmBC != null)
                        {
                            frmBrowseControl.refreshConsole(strData);
                        }
                    }
                    else if (strDataStrnd == "UNI")
                    {
                        if (config.g_frmBC != null)
                        {
                            frmBrowseControl.refreshConsole(strData);
                        }
                    }
                    else if (strDataStrnd == "gsi")
                    {
                        getGSI(strData);
                    }
                    else if (strDataStrnd == "sta")
                    {
                        if (config.g_frmBC != null)
                        {
                            frmBrowseControl.refreshConsole(strData);
                        }
                    }
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
            finally
            {
                strData = "";
            }
        }
        #endregion
        #endregion
        #endregion

        #region Bundle of Functions

        /// <summary>
        /// This method returns the memory in Kb.
        /// </summary>
        /// <param name="strMem">Converts bytes to Kb</param>
        /// <returns>String value of the memory</returns>
        public static string MemoryKiloBytes(string strMem)
        {
            long lngMem = 0;
            ulong lngKiloBytes = 0;

            try
            {
                // Integer division by 1024: 2048 gives 2 K and 1500 gives 1 K. Empty or
                // non-numeric text throws and gives 0 K, and so does a negative number, because
                // Convert.ToUInt64 rejects it.
                lngMem = Convert.ToInt64(strMem);
                lngKiloBytes = Convert.ToUInt64(lngMem / (1024));
                strMem = lngKiloBytes.ToString() + " K";
            }
            catch (Exception)
            {
                strMem = "0 K";
            }

            return strMem;
        }
        
        /// <summary>
        /// This method returns the desired token specified in the nThdata from the token string.
        /// </summary>
        /// <param name="Receiveddata">Tokenized string</param>
        /// <param name="nThdata">Required token position</param>
        /// <returns>string</returns>
        public static string getDataAt(string Receiveddata, int nThdata)
        {
            string strReceiveddata, strDptr = null, strBakptr, strDataReceived;
            int intindex = 0, intPos = 0, intothIndx = 0, i = 0;

            strDataReceived = "";

            try
            {
                // Keeps the input unchanged, because Receiveddata is cut down in the loop and the
                // final offset is applied to the original text.
                strReceiveddata = Receiveddata;

                // Runs nThdata times. The first pass stores in strDptr the text from the first
                // delimiter on, and each later pass removes everything up to and including the
                // next delimiter from Receiveddata. An nThdata of 0 skips the loop and gives an
                // empty string.
                while (i != nThdata)
                {
                    //First Check whether any valid Delimiter (11) is available, if not set complete data set as DataPart
                    //This is important for Simple one field data like Message, because We can't find an 11 and we will
                    //Get data after 1st 11, but data set from file doesn't have 11 in end. This may result in loss of data
                    if (i == 0)
                    {
                        //Delimiter Check
                        if (Receiveddata.IndexOf(config.g_Chr) != -1)
                        {
                            strDptr = Receiveddata.Substring(Receiveddata.IndexOf(config.g_Chr));
                        }
                        else
                        {
                            strDptr = "";
                        }
                    }
                    else
                    {
                        //Delimiter Check and Get Rest of the Data after the next 11 occurance
                        if (Receiveddata.IndexOf(config.g_Chr) != -1)
                        {
                            Receiveddata = Receiveddata.Substring(Receiveddata.IndexOf(config.g_Chr) + 1);
                        }
                        else
                        {
                            Receiveddata = "";
                        }

                    }
                    i += 1;
                }

                // Following Check will take care of Last data token, which will take care of those Error Data Set
                if ((strDptr == "" && Receiveddata == ""))
                    return strDataReceived;

                // intPos is how far Receiveddata has moved past the first delimiter; the token is
                // the text after the delimiter found at or beyond that offset, up to the next
                // delimiter or the end. Example, writing | for g_Chr: for |CON|X| and n = 2,
                // strDptr has 7 characters and Receiveddata CON|X| has 6, so intPos is 1, the
                // delimiter at index 4 is found, and X is returned.
                if (i != 0)
                {
                    intPos = strDptr.Length - Receiveddata.Length;
                    intindex = strReceiveddata.IndexOf(config.g_Chr, intPos);

                    // Asking for a token beyond the last delimiter finds no delimiter and gives
                    // empty text; data without any delimiter also comes out empty, either through
                    // the early return or through the catch.
                    if (intindex != -1)
                    {
                        strReceiveddata = strReceiveddata.Substring(intindex + 1);
                        intothIndx = strReceiveddata.IndexOf(config.g_Chr);

                        if (strReceiveddata.IndexOf(config.g_Chr) != -1)
                        {
                            strBakptr = strReceiveddata.Substring(intothIndx);
                            strDataReceived = strReceiveddata.Substring(0, strReceiveddata.Length - strBakptr.Length);
                        }
                        else
                        {
                            strDataReceived = strReceiveddata;
                        }
                    }
                }
            }
            catch (Exception)
            {
                // Any exception, such as a negative start offset, gives an empty token instead of
                // an error.
                strDataReceived = "";
            }

            return strDataReceived;
        }

        /// <summary>
        /// This method gets the culture information.
        /// </summary>
        public static void getCultureInfo()
        {
            try
            {
                Thread.CurrentThread.CurrentCulture = config.g_cENGLISHCULTURE;
                // Sets the field delimiter to the character with code 11. Send, getDataAt and the
                // message builders all depend on it, so this must run before any message is sent
                // or parsed.
                config.g_Chr = System.Convert.ToString(Strings.Chr(11));

                Thread.CurrentThread.CurrentCulture = config.g_cLOCALCULTURE;

                // Keeps both cultures' DateTimeFormatInfo and the local short time pattern in
                // config for later formatting.
                config.dtFLocal = config.g_cLOCALCULTURE.DateTimeFormat;
                config.dtFUS = config.g_cENGLISHCULTURE.DateTimeFormat;
                config.g_strCustomHourFormat = config.dtFLocal.ShortTimePattern;
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This method gets the formatted date.
        /// </summary>
        /// <param name="strDate"></param>
        /// <param name="dT"></param>
        public static void getFormattedDate(ref string strDate, ref System.DateTime dT)
        {
            string[] dtlist;
            string[] dtlist_date;
            string[] dtlist_time;
            int hh;

            try
            {
                strDate = strDate.Trim();
                // Expects the layout Send writes: MM/dd/yyyy, a space, hh:mm:ss, and an optional
                // AM or PM field after another space.
                dtlist = strDate.Split(System.Convert.ToChar(" "));

                dtlist_date = dtlist[0].Split(System.Convert.ToChar("/"));
                dtlist_time = dtlist[1].Split(System.Convert.ToChar(":"));

                // With a third field the hour is converted from 12-hour to 24-hour time: 12 PM
                // stays 12, 07 PM becomes 19, 12 AM becomes 0, and other AM hours stay as they
                // are. Any third field other than PM is treated as AM. Without a third field the
                // hour is taken as 24-hour time.
                if (dtlist.Length > 2)
                {
                    if (dtlist[2] == "PM")
                    {
                        hh = System.Convert.ToInt32(dtlist_time[0]);
                        if (hh != 12)
                        {
                            hh = hh + 12;
                        }
                    }
                    else
                    {
                        hh = System.Convert.ToInt32(dtlist_time[0]);
                        if (hh == 12)
                        {
                            hh = 0;
                        }
                    }

                }
                else
                {
                    hh = System.Convert.ToInt32(dtlist_time[0]);
                }

                // The first date part is the month and the second is the day, in US order.
                dT = new System.DateTime(System.Convert.ToInt32(dtlist_date[2]), System.Convert.ToInt32(dtlist_date[0]),
                    System.Convert.ToInt32(dtlist_date[1]), hh, System.Convert.ToInt32(dtlist_time[1]),
                    System.Convert.ToInt32(dtlist_time[2]));
            }
            catch
            {
                // Any parse failure, missing part or out-of-range value gives the current time
                // from getCurDate instead of an error.
                dT = func.getCurDate();
            }
        }
        
        /// <summary>
        /// This method gives the build number of the application.
        /// </summary>
        /// <returns></returns>
        public static string getBuildNo()
        {
            string strBuild;
            int indx;

            try
            {
                strBuild = System.Windows.Forms.Application.ProductVersion;
                indx = strBuild.IndexOf(".", 3);
                strBuild = strBuild.Substring(indx + 1);
                return strBuild.Substring(0, strBuild.IndexOf("."));
            }
            catch
            {
                return "";
            }
        }
        
        /// <summary>
        /// This method corrects the data using the length padded in front of the data.
        /// </summary>
        /// <param name="strResponseData">Data</param>
        /// <param name="lngDatalngth">length to be padded.</param>
        private static void getCorrectData(ref string strResponseData,ref int lngDatalngth)
        {
            string strLengthData;

            try
            {
                // First removes the lngDatalngth characters of the message just handled, then
                // looks at what follows.
                strResponseData = strResponseData.Substring(lngDatalngth);
                // With 8 or more characters left, the next 8 are a hex header. A valid header is
                // cut off and its value becomes the next length; an invalid one empties the
                // remainder, which ends the caller's loop.
                if (strResponseData.Length >= 8)
                {
                    strLengthData = strResponseData.Substring(0, 8);
                    int dataLength = getDataLength(strLengthData);

                    if (dataLength == -1)
                    {
                        strResponseData = "";
                        lngDatalngth = 0;
                    }
                    else
                    {
                        strResponseData = strResponseData.Substring(8);
                        lngDatalngth = dataLength;
                    }
                }
                else if (strResponseData.Length > 0)
                {
                    // 1 to 7 characters left is an incomplete header; -8 tells ReceiveCallback to
                    // keep this tail and wait for more data.
                    lngDatalngth = -8;
                }
                else
                {
                    // Nothing left: length 0 and an empty string end the caller's loop.
                    lngDatalngth = 0;
                    strResponseData = "";
                }
            }
            catch (Exception ex)
            {
                // On an error, for example a length longer than the text left, the rest is
                // discarded by returning an empty string and length 0.
                clsLogToFile.WriteFile(ex.Source + "; " + ex.TargetSite.Name + "; " + ex.Message + "; ", clsLogToFile.LOGTYPE.bcLogError, true);
                strResponseData = "";
                lngDatalngth = 0;
            }
            finally
            {
                strLengthData = null;
            }
        }
        
        /// <summary>
        /// This method strips the length padded in front of the data.
        /// </summary>
        /// <param name="sbData">Data buffer</param>
        /// <param name="strData">Data</param>
        private static void getOrigData(ref System.Text.StringBuilder sbData, ref string strData)
        {
            string strLengthData, strTempdata;
            int iDataLength;
            try
            {
                // Works on config.g_strResponse, which ReceiveCallback also passes in as strData.
                // The header is stripped only at the start of a message (g_blnData true) and only
                // when at least 8 characters exist; otherwise nothing changes.
                if (config.g_blnData && config.g_strResponse.Length >= 8)
                {
                    strLengthData = config.g_strResponse.Substring(0, 8);
                    strTempdata = config.g_strResponse.Substring(8, config.g_strResponse.Length - 8);

                    // The builder keeps the payload without its header, so later appends add to
                    // the payload.
                    sbData.Remove(0, sbData.Length);
                    sbData.Insert(0, strTempdata);

                    iDataLength = getDataLength(strLengthData);
                    // An invalid header empties the response and sets the expected length to 0,
                    // which ReceiveCallback treats as nothing to dispatch.
                    if (iDataLength == -1)
                    {
                        strData = "";
                        config.g_intdataLength = 0;
                    }
                    else
                    {
                        strData = sbData.ToString();
                        config.g_intdataLength = iDataLength;
                    }
                }
            }
            catch
            {
                // If anything fails, the response and the expected length are cleared, so
                // ReceiveCallback dispatches nothing for this read.
                config.g_strResponse = "";
                config.g_intdataLength = 0;
            }
        }

        /// <summary>
        /// This method pads the data with its length.
        /// </summary>
        /// <param name="strData">Data</param>
        /// <returns>Formatted Data</returns>
        private static string getFormattedData(ref string strData)
        {
            int intLen = 0;
            try
            {
                intLen = strData.Length;
                // Conversion.Hex writes the character count in upper-case hex, padded to 8 digits:
                // 300 characters become 0000012C. The receiver reads exactly these 8 characters as
                // the length.
                string strLen = Conversion.Hex(intLen).PadLeft(8, Convert.ToChar("0"));
                strData = strLen + strData;
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }

            return strData;
        }

        /// <summary>
        /// This method appends the length to the data.
        /// </summary>
        /// <param name="strData">Data</param>
        /// <param name="strLength">Length</param>
        /// <returns>Data with length padded</returns>
        private static string appendLengthWithData(ref string strData,string strLength)
        {
            try
            {
                // Takes the length as decimal text; Conversion.Hex turns it into a number and
                // writes it in hex, so 300 becomes 0000012C, the same header getFormattedData
                // produces.
                string strLen = Conversion.Hex(strLength).PadLeft(8, Convert.ToChar("0"));
                strData = strLen + strData;
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }

            return strData;
        }

        /// <summary>
        /// This method gets the length data padded in front of the data.
        /// </summary>
        /// <param name="strLengthData">Data</param>
        /// <returns>Length</returns>
        private static int getDataLength(string strLengthData)
        {
            int iLength;
            string targetStr = "0123456789ABCDEFabcdef";
            char[] targetChar = targetStr.ToCharArray();
            bool isHex = true;


            try
            {
                // Every character must be a hex digit in either case; a single other character
                // makes the result -1, which the callers read as an invalid header.
                for (int i = 0; i <= strLengthData.Length - 1; i++)
                {
                    //if any character not available in the hexadecimal character list.
                    if (targetStr.IndexOf(strLengthData[i]) == -1)
                    {
                        isHex = false;
                    }
                }


                if (!isHex)
                {
                    iLength = -1;
                }
                else
                {
                    strLengthData = "0X" + strLengthData;
                    // Convert.ToInt32 with base 16 accepts the 0X prefix, so 0000012C gives 300.
                    // Values from 80000000 upward come out negative, and FFFFFFFF comes out as -1.
                    iLength = System.Convert.ToInt32(strLengthData, 16);
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                iLength = -1;
            }

            return iLength;
        }

        /// <summary>
        /// This method repackages the data to be sent to the server board.
        /// </summary>
        /// <returns></returns>
        private static string getConsoleInformation()
        {
            string strConsoleInfo;
            try
            {
                string strSiteIP = SystemInformation.ComputerName;
                string strVer = Application.ProductVersion;
                int intLastDot = strVer.LastIndexOf(".");
                strVer = strVer.Substring(0, intLastDot);
                string strBuild = "";

                // Greeting layout, writing | for g_Chr: |CON|computer name|version||. The build
                // field is left empty, and Send adds the timestamp and a closing delimiter after
                // it.
                strConsoleInfo = config.g_Chr + "CON" + config.g_Chr + strSiteIP + config.g_Chr
                    + strVer + config.g_Chr + strBuild + config.g_Chr;
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }

            return strConsoleInfo;
        }

        /// <summary>
        /// This method shows the options form
        /// </summary>
        public void getOptions()
        {
            try
            {
                // The new form is kept in config.g_frmOption, so disableForms can reach it while
                // it is open.
                config.g_frmOption = new frmOptions();
                config.g_frmOption.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This method shows the registration form.
        /// </summary>
        public static void getLicense()
        {
            // Overload for a first-time registration; it passes false.
            getLicense(false);
        }

        /// <summary>
        /// This method shows the registration form.
        /// </summary>
        /// <param name="blnRegAgain">Registration again or during first time registration.</param>
        public static void getLicense(bool blnRegAgain)
        {
            try
            {
                config.g_frmReg = new frmRegistration();
                // m_blnRegAgain tells the registration form whether this is a repeat registration;
                // it is set before ShowDialog so the form has it when it loads.
                config.g_frmReg.m_blnRegAgain = blnRegAgain;
                config.g_frmReg.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This method logout the operator.
        /// </summary>
        public void getLogout()
        {
            DialogResult dlgResult;

            try
            {
                dlgResult = MessageBox.Show("Are you sure you want to Logout?", config.g_cSTRMSGTITLE,
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question);

                if (dlgResult == DialogResult.Yes)
                {
                    // After the user confirms, the main form is closed and DialogResult.Retry is
                    // left as its result.
                    config.g_frmBC.Close();
                    config.g_frmBC.DialogResult = DialogResult.Retry;
                }
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }
        private string getMemoryKiloBytes(string strMem)
        {

            try
            {
                // Same conversion as MemoryKiloBytes but through Int32, so values above
                // Int32.MaxValue, or text that is not a whole number, give 0 K.
                int intMemVal = System.Convert.ToInt32(strMem);
                strMem = System.Convert.ToString(intMemVal / 1024);
                strMem += " K";
            }
            catch
            {
                strMem = "0 K";
            }

            return strMem;
        }

        public void getVersion()
        {
        }

        /// <summary>
        /// This method sets the date format to English culture.
        /// </summary>
        public static void setDateTimeFormat()
        {
            // Replaces the English culture's date format with fixed patterns and separators, so
            // text formatted under config.g_cENGLISHCULTURE keeps the MM/dd/yyyy hh:mm:ss tt shape
            // whatever the system settings are.
            DateTimeFormatInfo dtf = new DateTimeFormatInfo();

            dtf.ShortDatePattern = "MM/dd/yyyy";
            dtf.LongTimePattern = "hh:mm:ss tt";
            dtf.DateSeparator = "/";
            dtf.TimeSeparator = ":";

            config.g_cENGLISHCULTURE.DateTimeFormat = dtf;

            dtf = null;
        }
        #endregion

        #region Database Access Functions

        /// <summary>
        /// This method gets the BC_SERVERMODE.
        /// </summary>
        /// <returns>Server Mode</returns>
        public static Int16 getBCSERVERmode()
        {
            FbConnection cnDB = null;
            FbCommand cmdDB = null;
            Int16 intSERVMODE = 0;

            try
            {
                cnDB = new FbConnection(conn.bConnection.connectionString);
                cnDB.Open();

                // Reads the single settings row with SETTINGS_ID 1; if no row matches,
                // ExecuteScalar returns null and Convert.ToInt16 turns it into 0.
                cmdDB = new FbCommand("SELECT BC_SERVERMODE FROM SETTINGS_TABLE WHERE SETTINGS_ID = 1", cnDB);
                cmdDB.CommandType = CommandType.Text;

                intSERVMODE = Convert.ToInt16(cmdDB.ExecuteScalar());
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
            finally
            {
                cnDB.Close();
                cnDB.Dispose();
                if (cmdDB != null) cmdDB.Dispose();

                cmdDB = null;
                cnDB = null;
            }

            return intSERVMODE;
        }

        /// <summary>
        /// This method gets the number of clients under the operator.
        /// </summary>
        /// <returns>Data reader</returns>
        public static FbDataReader getClientCount()
        {
            FbConnection cnDB = null;
            FbCommand cmdDB = null;
            FbDataReader rsDB = null;
            FbParameter prmOpID = new FbParameter("@OPERATOR_ID", FbDbType.Integer);

            try
            {
                cnDB = new FbConnection(conn.bConnection.connectionString);
                cnDB.Open();
                cmdDB = new FbCommand("GET_CLIENTCOUNT", cnDB);
                cmdDB.CommandType = CommandType.StoredProcedure;
                cmdDB.Parameters.Add(prmOpID);

                // Role 1 passes the current operator's ID, config.g_INTOPERATOR; every other role
                // passes 0.
                if (config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                {
                    prmOpID.Value = config.g_INTOPERATOR;
                }
                else
                {
                    prmOpID.Value = 0;
                }

                // CommandBehavior.CloseConnection ties the connection to the reader: the caller
                // owns the returned reader and must close it, which also closes the connection.
                rsDB = cmdDB.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch (Exception err)
            {
                if (rsDB != null)
                {
                    if (rsDB.IsClosed == false)
                    {
                        rsDB.Close();
                    }
                    rsDB = null;
                }
                cnDB.Close();
                cnDB = null;
                cmdDB = null;

                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
            finally
            {
                prmOpID = null;
                cmdDB = null;
            }

            return rsDB;
        }

        /// <summary>
        /// This method gets the current date of the database server system.
        /// </summary>
        /// <returns>Current date</returns>
        public static DateTime getCurDate()
        {
            FbConnection cnDB = null;
            FbCommand cmdDB;
            FbParameter prmNow = new FbParameter("@CUR_DATE", FbDbType.TimeStamp);
            DateTime dtNow;
            try
            {
                cnDB = new FbConnection(conn.bConnection.connectionString);
                cnDB.Open();
                cmdDB = new FbCommand("GET_NOW", cnDB);
                cmdDB.CommandType = CommandType.StoredProcedure;
                cmdDB.Parameters.Add(prmNow);
                prmNow.Direction = ParameterDirection.Output;

                // The value ExecuteScalar returns for GET_NOW is cast to DateTime; a null or any
                // other type throws and takes the fallback below.
                dtNow = (System.DateTime)cmdDB.ExecuteScalar();

                cnDB.Close();
            }
            catch
            {
                cnDB.Close();
                // Any failure falls back to this machine's clock, so the caller always gets a
                // value.
                dtNow = System.DateTime.Now;
            }
            finally
            {
                cnDB = null;
                cmdDB = null;
                prmNow = null;
            }

            return dtNow;
        }
        #endregion

        #region Data Processing

        /// <summary>
        /// This method gather the data about the console and displays it.
        /// </summary>
        /// <param name="strData">Data</param>
        private static void getGSI(string strData)
        {
            string strComputerName, strUserName, strOS, strNWAddress;
            string strProcessor, strVersion, strPSending, strPIden;
            string strVendIden, strspeed, strBios, strMem;
            string strPTotalPgFileSize;
            string strPageFileSize, strTotalPhMem, strAvPhMem, strTotVM, strAvVM;
            string strWinDir, strSysDir;
            string strIP;

            ListViewItem lvwItemCN;
            ListViewItem lvwItemUN;
            ListViewItem lvwItemOS;
            ListViewItem lvwItemNA;
            ListViewItem lvwItemPr;
            ListViewItem lvwItemcPr;
            ListViewItem lvwItemcPrId;
            ListViewItem lvwItemcPrSp;
            ListViewItem lvwItemcId;
            ListViewItem lvwItemcBIOS;
            ListViewItem lvwItemcBIOSD;
            ListViewItem lvwItemcTPS;
            ListViewItem lvwItemcPS;
            ListViewItem lvwItemPTM;
            ListViewItem lvwItemAPM;
            ListViewItem lvwItemTVM;
            ListViewItem lvwItemAVM;
            ListViewItem lvwItemMP;
            ListViewItem lvwItemIP;
            ListViewItem lvwItemWD;
            ListViewItem lvwItemSD;

            try
            {
                // Fields are read by position with getDataAt; token 1 is gsi and token 2 is not
                // used here. Tokens 3 to 23 hold computer name, user, OS, network address,
                // processor details, BIOS, six memory sizes, memory load, the Windows and system
                // directories and the IP address.
                strComputerName = getDataAt(strData, 3);
                strUserName = getDataAt(strData, 4);
                strOS = getDataAt(strData, 5);
                strNWAddress = getDataAt(strData, 6);

                strProcessor = getDataAt(strData, 7);

                strPSending = getDataAt(strData, 8);
                strPIden = getDataAt(strData, 9);
                strspeed = getDataAt(strData, 10);
                strVendIden = getDataAt(strData, 11);
                strBios = getDataAt(strData, 12);
                strVersion = getDataAt(strData, 13);

                strTotalPhMem = getDataAt(strData, 14);
                // Tokens 14 to 19 arrive as byte counts and are shown in kilobytes through
                // MemoryKiloBytes; unreadable values show as 0 K.
                strTotalPhMem = MemoryKiloBytes(strTotalPhMem);

                strAvPhMem = getDataAt(strData, 15);
                strAvPhMem = MemoryKiloBytes(strAvPhMem);

                strTotVM = getDataAt(strData, 16);
                strTotVM = MemoryKiloBytes(strTotVM);

                strAvVM = getDataAt(strData, 17);
                strAvVM = MemoryKiloBytes(strAvVM);

                strPTotalPgFileSize = getDataAt(strData, 18);
                strPTotalPgFileSize = MemoryKiloBytes(strPTotalPgFileSize);

                strPageFileSize = getDataAt(strData, 19);
                strPageFileSize = MemoryKiloBytes(strPageFileSize);

                // Memory load (token 20) is shown as received, with no unit conversion.
                strMem = getDataAt(strData, 20);

                strWinDir = getDataAt(strData, 21);
                strSysDir = getDataAt(strData, 22);
                strIP = getDataAt(strData, 23);

                // Every gsi message creates a new dialog, titled with the remote computer's name.
                config.g_frmGetSystemInfo = new frmGSI();
                config.g_frmGetSystemInfo.Text = config.g_frmGetSystemInfo.Text + " - " + strComputerName;

                lvwItemCN = new ListViewItem("Computer Name");
                lvwItemCN.SubItems.Add(strComputerName);

                lvwItemUN = new ListViewItem("Current User");
                lvwItemUN.SubItems.Add(strUserName);

                lvwItemOS = new ListViewItem("Operating System");
                lvwItemOS.SubItems.Add(strOS);

                lvwItemNA = new ListViewItem("Network Address");
                lvwItemNA.SubItems.Add(strNWAddress);

                lvwItemPr = new ListViewItem("Processor");
                lvwItemPr.SubItems.Add(strProcessor);

                lvwItemcPr = new ListViewItem("Processor Type");
                lvwItemcPr.SubItems.Add(strPSending);

                lvwItemcPrId = new ListViewItem("Processor Identifier");
                lvwItemcPrId.SubItems.Add(strPIden);

                lvwItemcPrSp = new ListViewItem("Processor Speed");
                lvwItemcPrSp.SubItems.Add(strspeed);

                lvwItemcId = new ListViewItem("Vendor Identifier");
                lvwItemcId.SubItems.Add(strVendIden);

                lvwItemcBIOS = new ListViewItem("BIOS Version");
                lvwItemcBIOS.SubItems.Add(strBios);

                lvwItemcBIOSD = new ListViewItem("BIOS Date");
                lvwItemcBIOSD.SubItems.Add(strVersion);

                lvwItemAPM = new ListViewItem("Total Page File Size");
                lvwItemAPM.SubItems.Add(strPTotalPgFileSize);

                lvwItemTVM = new ListViewItem("Available Page File Size");
                lvwItemTVM.SubItems.Add(strPageFileSize);

                lvwItemPTM = new ListViewItem("Total Physical Memory");
                lvwItemPTM.SubItems.Add(strTotalPhMem);

                lvwItemAVM = new ListViewItem("Available Physical Memory");
                lvwItemAVM.SubItems.Add(strAvPhMem);

                lvwItemcPS = new ListViewItem("Total Virtual Memory");
                lvwItemcPS.SubItems.Add(strTotVM);

                lvwItemcTPS = new ListViewItem("Available Virtual Memory");
                lvwItemcTPS.SubItems.Add(strAvVM);

                lvwItemMP = new ListViewItem("Memory Load");
                lvwItemMP.SubItems.Add(strMem);

                lvwItemSD = new ListViewItem("Windows Directory");
                lvwItemSD.SubItems.Add(strWinDir);

                lvwItemWD = new ListViewItem("System Directory");
                lvwItemWD.SubItems.Add(strSysDir);


                lvwItemIP = new ListViewItem("IP Address");
                lvwItemIP.SubItems.Add(strIP);

                // Rows are added in display order, which is not token order; the IP address, token
                // 23, is shown second.
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemCN);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemIP);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemUN);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemOS);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemNA);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemPr);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemcPr);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemcPrId);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemcPrSp);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemcId);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemcBIOS);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemcBIOSD);

                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemPTM);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemAVM);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemcPS);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemcTPS);

                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemAPM);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemTVM);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemMP);

                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemSD);
                config.g_frmGetSystemInfo.lvwGSI.Items.Add(lvwItemWD);

                // getGSI runs on a socket callback thread, so the dialog is shown by invoking
                // config.g_showGSIdel on the active form's thread. When no form of the application
                // is active, Form.ActiveForm is null and the dialog is not shown.
                if (Form.ActiveForm != null)
                {
                    Form frmCur;
                    frmCur = Form.ActiveForm;
                    frmCur.Invoke(config.g_showGSIdel, config.g_frmGetSystemInfo);
                }
            }
            catch (Exception err)
            {
                // Errors are logged and not rethrown, so doData returns normally and the receive
                // loop goes on to post its next receive.
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
            }
            finally
            {
                lvwItemCN = null;
                lvwItemUN = null;
                lvwItemOS = null;
                lvwItemNA = null;
                lvwItemPr = null;
                lvwItemcPr = null;
                lvwItemcPrId = null;
                lvwItemcPrSp = null;
                lvwItemcId = null;
                lvwItemcBIOS = null;
                lvwItemcBIOSD = null;
                lvwItemcPS = null;
                lvwItemcTPS = null;
                lvwItemAPM = null;
                lvwItemAVM = null;
                lvwItemTVM = null;
                lvwItemIP = null;
                lvwItemPTM = null;
                lvwItemMP = null;
                lvwItemWD = null;
                lvwItemSD = null;
            }
        }
        #endregion

        #region Show Forms
        /// <summary>
        /// This method shows the About form.
        /// </summary>
        public static void getAbout()
        {
            try
            {
                config.g_frmAbt = new frmAbout();
                config.g_frmAbt.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This method gets the operator settings.
        /// </summary>
        /// <param name="intOpearatorId">Operator ID.</param>
        public static void getOperatorSettings(int intOpearatorId)
        {
            FbDataReader rsDetails=null;
            int lngWinState;
            bool blnAdvMenuAvailable = false;

            try
            {
                // The operator ID is stored in config.g_INTOPERATOR before the rows are read, so
                // the permission lookup further down uses it.
                rsDetails=config.g_objOptions.getOpSettings(intOpearatorId);

                config.g_INTOPERATOR = intOpearatorId;

                // Get Appearence Values
                while (rsDetails.Read() == true)
                {
                    // The operator name is appended to the current caption; every call adds
                    // another suffix.
                    config.g_frmBC.Text = config.g_frmBC.Text + " - " + rsDetails["OPERATOR_NAME"];

                    // A stored window bound is applied only when its column is not DBNull, checked
                    // through the value's type name; a null column keeps the form's current value.
                    if (rsDetails["WINDOW_LEFT"].GetType().ToString().ToUpper() != "SYSTEM.DBNULL")
                    {
                        config.g_frmBC.Left = System.Convert.ToInt32(rsDetails["WINDOW_LEFT"]);
                    }
                    if (rsDetails["WINDOW_TOP"].GetType().ToString().ToUpper() != "SYSTEM.DBNULL")
                    {
                        config.g_frmBC.Top = System.Convert.ToInt32(rsDetails["WINDOW_TOP"]);
                    }
                    if (rsDetails["WINDOW_WIDTH"].GetType().ToString().ToUpper() != "SYSTEM.DBNULL")
                    {
                        config.g_frmBC.Width = System.Convert.ToInt32(rsDetails["WINDOW_WIDTH"]);
                    }
                    if (rsDetails["WINDOW_HEIGHT"].GetType().ToString().ToUpper() != "SYSTEM.DBNULL")
                    {
                        config.g_frmBC.Height = System.Convert.ToInt32(rsDetails["WINDOW_HEIGHT"]);
                        // The height is also kept in config.g_intBCformHeight.
                        config.g_intBCformHeight = config.g_frmBC.Height;
                    }

                    // LAST_WINDOW_STATE is cast straight to FormWindowState: 0 Normal, 1
                    // Minimized, 2 Maximized. A Normal window uses the Windows default location,
                    // and the other states are centred on screen.
                    lngWinState = System.Convert.ToInt32(rsDetails["LAST_WINDOW_STATE"]);
                    config.g_frmBC.WindowState = (System.Windows.Forms.FormWindowState)lngWinState;

                    if (lngWinState == 0)
                    {
                        config.g_frmBC.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation;
                    }
                    else
                    {
                        config.g_frmBC.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
                    }

                    // A stored width of 0 means no width was saved, so the designer width stays;
                    // the same rule applies to each list column below.
                    if (System.Convert.ToInt32(rsDetails["TREEVIEW_WIDTH"]) != 0)
                    {
                        config.g_frmBC.tvwBC.Width = System.Convert.ToInt32(rsDetails["TREEVIEW_WIDTH"]);
                    }

                    if (System.Convert.ToInt32(rsDetails["ALIAS_WIDTH"]) != 0)
                    {
                        config.g_frmBC.lvwBC.Columns[0].Width = System.Convert.ToInt32(rsDetails["ALIAS_WIDTH"]);
                    }

                    if (System.Convert.ToInt32(rsDetails["COMPUTER_WIDTH"]) != 0)
                    {
                        config.g_frmBC.lvwBC.Columns[1].Width = System.Convert.ToInt32(rsDetails["COMPUTER_WIDTH"]);
                    }

                    if (System.Convert.ToInt32(rsDetails["GROUP_WIDTH"]) != 0)
                    {
                        config.g_frmBC.lvwBC.Columns[2].Width = System.Convert.ToInt32(rsDetails["GROUP_WIDTH"]);
                    }

                    if (System.Convert.ToInt32(rsDetails["IP_WIDTH"]) != 0)
                    {
                        config.g_frmBC.lvwBC.Columns[3].Width = System.Convert.ToInt32(rsDetails["IP_WIDTH"]);
                    }

                    if (System.Convert.ToInt32(rsDetails["CONNECTION_WIDTH"]) != 0)
                    {
                        config.g_frmBC.lvwBC.Columns[4].Width = System.Convert.ToInt32(rsDetails["CONNECTION_WIDTH"]);
                    }

                    if (System.Convert.ToInt32(rsDetails["STATUS_WIDTH"]) != 0)
                    {
                        config.g_frmBC.lvwBC.Columns[5].Width = System.Convert.ToInt32(rsDetails["STATUS_WIDTH"]);
                    }

                    // Any non-zero OPERATOR_PERMISSIONS hides the Users menu; for role 1 the
                    // permission checks further down set it again.
                    if (System.Convert.ToInt32(rsDetails["OPERATOR_PERMISSIONS"]) != 0)
                    {
                        config.g_frmBC.mnuAdvUsers.Enabled = false;
                        config.g_frmBC.mnuAdvUsers.Visible = false;
                    }

                    // TREE_SORT feeds blnTreeSort, as a boolean, and LIST_SORT (the list's sort
                    // column) intListSort, as a number.
                    config.g_frmBC.blnTreeSort = System.Convert.ToBoolean(rsDetails["TREE_SORT"]);
                    config.g_frmBC.intListSort = System.Convert.ToInt16(rsDetails["LIST_SORT"]);

                    // Import is offered only in mode 1; for role 1 the gIMPORT permission decides
                    // it again further down.
                    if (config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                    {
                        config.g_frmBC.mnuToolsImport.Enabled = true;
                        config.g_frmBC.mnuToolsImport.Visible = true;
                        config.g_frmBC.toolStripSeparator18.Visible = true;
                    }
                    else
                    {
                        config.g_frmBC.mnuToolsImport.Enabled = false;
                        config.g_frmBC.mnuToolsImport.Visible = false;
                        config.g_frmBC.toolStripSeparator18.Visible = false;
                    }

                    //To get User operations
                    operations optOperations;
                    String strOperations;

                    // A role 1 operator gets each menu enabled or hidden according to a permission
                    // string; other roles keep every menu, and only the import item depends on the
                    // mode.
                    if (config.g_INTUSERROLE == (int)cls.operations.USERROLE.SUPERVISOR)
                    {
                        optOperations = new operations();
                        
                        optOperations = new operations();
                        // One permission string is fetched and then tested for each operation ID.
                        // The Internet scheduler and the Timer both depend on gSCHEDULER.
                        strOperations = optOperations.getUserOperations(config.g_INTOPERATOR);
                        
                        //if Allowed then enable the menu.
                        config.g_frmBC.mnuFileAddNew.Enabled = optOperations.allowedOperation(ref strOperations, (int)operationid.gADDCLIENT);
                        config.g_frmBC.mnuTreeAddNew.Enabled = optOperations.allowedOperation(ref strOperations, (int)operationid.gADDCLIENT);

                        //Tools Internet Scheduler
                        config.g_frmBC.mnuToolsInternetSch.Enabled = optOperations.allowedOperation(ref strOperations, (int)operationid.gSCHEDULER);

                        //Tools Timer
                        config.g_frmBC.mnuToolsTimer.Enabled = optOperations.allowedOperation(ref strOperations, (int)operationid.gSCHEDULER);

                        //Forbidden URL
                        config.g_frmBC.mnuToolsURLfilter.Enabled = optOperations.allowedOperation(ref strOperations, (int)operationid.gFORBIDDENURL);

                        //Application Blocker
                        config.g_frmBC.mnuToolsApp.Enabled = optOperations.allowedOperation(ref strOperations, (int)operationid.gAPPBLOCKER);

                        //Application Scheduler
                        config.g_frmBC.mnuToolsAppSCH.Enabled = optOperations.allowedOperation(ref strOperations, (int)operationid.gAPSCHEDULER);

                        //Settings
                        config.g_frmBC.mnuToolsGroupSettings.Enabled = optOperations.allowedOperation(ref strOperations, (int)operationid.gSETTINGS);

                        //Copy Settings
                        config.g_frmBC.mnuToolsCopy.Enabled = optOperations.allowedOperation(ref strOperations, (int)operationid.gCOPYSETTINGS);

                        //Client Settings
                        config.g_frmBC.mnuToolsClientSettings.Enabled = optOperations.allowedOperation(ref strOperations, (int)operationid.gCLIENTSETTINGS);


                        //To Manage Advanced Operations
                        //Advanced Users Menu
                        if (optOperations.allowedOperation(ref strOperations, (int)operationid.gOPERATORS) == false)
                        {
                            // blnAdvMenuAvailable records whether an earlier advanced item is
                            // visible, and the separator before a later item is shown only if one
                            // is. Example: Users allowed, Remote denied and Console allowed leaves
                            // separator14 hidden and separator42 shown; with Users denied and
                            // Remote allowed, separator14 is hidden as well.
                            config.g_frmBC.mnuAdvUsers.Enabled = false;
                            config.g_frmBC.mnuAdvUsers.Visible = false;
                            config.g_frmBC.toolStripSeparator14.Visible = false;
                        }
                        else
                        {
                            config.g_frmBC.mnuAdvUsers.Enabled = true;
                            config.g_frmBC.mnuAdvUsers.Visible = true;
                            blnAdvMenuAvailable = true;
                        }

                        //Advanced Favorites Menu
                        if (optOperations.allowedOperation(ref strOperations, (int)operationid.gADVFAVORITES) == false)
                        {
                            config.g_frmBC.mnuAdvRemote.Enabled = false;
                            config.g_frmBC.mnuAdvRemote.Visible = false;
                            // Denying Remote hides separator14 even when Users is visible.
                            config.g_frmBC.toolStripSeparator14.Visible = false;
                        }
                        else
                        {
                            if (blnAdvMenuAvailable == true)
                            {
                                config.g_frmBC.toolStripSeparator14.Visible = true;
                            }
                            else
                            {
                                config.g_frmBC.toolStripSeparator14.Visible = false;
                            }

                            config.g_frmBC.mnuAdvRemote.Enabled = true;
                            config.g_frmBC.mnuAdvRemote.Visible = true;
                            blnAdvMenuAvailable = true;
                        }

                        //Advanced Console Settings Menu
                        if (optOperations.allowedOperation(ref strOperations, (int)operationid.gCONSOLESETTINGS) == false)
                        {
                            config.g_frmBC.mnuGetClients.Enabled = false;
                            config.g_frmBC.mnuGetClients.Visible = false;
                            config.g_frmBC.toolStripSeparator42.Visible = false;
                        }
                        else
                        {
                            if (blnAdvMenuAvailable == true)
                            {
                                config.g_frmBC.toolStripSeparator42.Visible = true;
                            }
                            else
                            {
                                config.g_frmBC.toolStripSeparator42.Visible = false;
                            }

                            config.g_frmBC.mnuGetClients.Enabled = true;
                            config.g_frmBC.mnuGetClients.Visible = true;

                            blnAdvMenuAvailable = true;
                        }
                        //If Import Option available to operator
                        if (optOperations.allowedOperation(ref strOperations, (int)operationid.gIMPORT) == false)
                        {
                            // Import needs both the gIMPORT permission and mode 1; without either,
                            // the item and its separator are hidden.
                            config.g_frmBC.mnuToolsImport.Visible = false;
                            config.g_frmBC.toolStripSeparator18.Visible = false;
                        }
                        else if (config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                        {
                            if (blnAdvMenuAvailable == true)
                            {
                                config.g_frmBC.toolStripSeparator18.Visible = true;
                            }
                            else
                            {
                                config.g_frmBC.toolStripSeparator18.Visible = false;
                            }

                            config.g_frmBC.mnuToolsImport.Visible = true;

                            blnAdvMenuAvailable = true;
                        }
                        else
                        {
                            config.g_frmBC.mnuToolsImport.Visible = false;
                            config.g_frmBC.toolStripSeparator18.Visible = false;
                        }

                        //If allowed then option available to operator
                        if (optOperations.allowedOperation(ref strOperations, (int)operationid.gREGISTRATION) == false)
                        {
                            config.g_frmBC.mnuHelpReg.Visible = false;
                        }
                        else
                        {
                            config.g_frmBC.mnuHelpReg.Visible = true;
                        }

                        optOperations = null;
                    }
                    else
                    {
                        // Without role 1, only the mode decides whether import and its separator
                        // are shown.
                        if (config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                        {
                            config.g_frmBC.toolStripSeparator18.Visible = true;
                            config.g_frmBC.mnuToolsImport.Visible = true;
                        }
                        else
                        {
                            config.g_frmBC.toolStripSeparator18.Visible = false;
                            config.g_frmBC.mnuToolsImport.Visible = false;
                        }
                    }

                    //if the form is started with TreeView
                    config.g_frmBC.lvwBC.View = (View)rsDetails["LISTVIEW_VIEW_TYPE"];
                    EventArgs e=new EventArgs();
                    
                    // The stored view is a View value (0 LargeIcon, 1 Details, 2 SmallIcon, 3
                    // List), and the matching View menu handler is run so the menu follows the
                    // view. Value 4 (Tile) has no case, so it only sets the View property.
                    switch ((int)config.g_frmBC.lvwBC.View)
                    {
                        case 0:
                            config.g_frmBC.mnuViewLarge_Click(config.g_frmBC, e);
                            break;
                        case 1:
                            config.g_frmBC.mnuViewDetails_Click(config.g_frmBC, e);
                            break;
                        case 2:
                            config.g_frmBC.mnuViewSmall_Click(config.g_frmBC, e);
                            break;
                        case 3:
                            config.g_frmBC.mnuViewList_Click(config.g_frmBC, e);
                            break;
                    }
                }

                // The reader is closed after the loop; on error the catch closes it before logging
                // and rethrowing.
                rsDetails.Close();
                rsDetails = null;
            }
            catch (Exception err)
            {
                if (rsDetails != null)
                {
                    if (!rsDetails.IsClosed)
                    {
                        rsDetails.Close();
                    }
                }

                rsDetails = null;

                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }


        /// <summary>
        /// This method gets the default operator settings.
        /// </summary>
        public static void GetDefaultOperatorSettings()
        {
            try
            {
                // Fixed defaults: a maximized window, fixed tree and column widths, the Users menu
                // shown, logout disabled and the Details view.
                config.g_frmBC.WindowState = FormWindowState.Maximized;

                config.g_frmBC.tvwBC.Width = 175;

                config.g_frmBC.lvwBC.Columns[0].Width = 100;
                config.g_frmBC.lvwBC.Columns[1].Width = 100;
                config.g_frmBC.lvwBC.Columns[2].Width = 100;
                config.g_frmBC.lvwBC.Columns[3].Width = 100;
                config.g_frmBC.lvwBC.Columns[4].Width = 100;
                config.g_frmBC.lvwBC.Columns[5].Width = 150;

                config.g_frmBC.mnuAdvUsers.Visible = true;
                config.g_frmBC.mnuAdvUsers.Enabled = true;

                if (config.g_INTBCMODE == (int)cls.dataProcess.bcMode.bcUserMode)
                {
                    config.g_frmBC.mnuToolsImport.Enabled = true;
                    config.g_frmBC.toolStripSeparator18.Visible = true;
                    config.g_frmBC.mnuToolsImport.Visible = true;
                }
                else
                {
                    config.g_frmBC.mnuToolsImport.Enabled = false;
                    config.g_frmBC.toolStripSeparator18.Visible = false;
                    config.g_frmBC.mnuToolsImport.Visible = false;
                }

                config.g_frmBC.mnuFileLogout.Enabled = false;

                config.g_frmBC.toolLogout.Enabled = false;

                config.g_frmBC.lvwBC.View = System.Windows.Forms.View.Details;
                // The Details menu handler is run so the menu follows the view, as
                // getOperatorSettings does for a stored view.
                config.g_frmBC.mnuViewDetails_Click(config.g_frmBC, new EventArgs());
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This method disables the forms.
        /// </summary>
        private static void disableForms()
        {
            if (config.g_frmBC != null)
            {
                // Runs on the UI thread through disableDelegate; every form held in config is
                // disabled, and null references are skipped.
                config.g_frmBC.Enabled = false;
            }

            if (config.g_frmLog != null)
            {
                config.g_frmLog.Enabled = false;
            }

            if (config.g_frmProp != null)
            {
                config.g_frmProp.Enabled = false;
            }

            if (config.g_frmURL != null)
            {
                config.g_frmURL.Enabled = false;
            }

            if (config.g_frmApp != null)
            {
                config.g_frmApp.Enabled = false;
            }

            if (config.g_frmSched != null)
            {
                config.g_frmSched.Enabled = false;
            }

            if (config.g_frmUser != null)
            {
                config.g_frmUser.Enabled = false;
            }

            if (config.g_frmSett != null)
            {
                config.g_frmSett.Enabled = false;
            }

            if (config.g_frmTimer != null)
            {
                config.g_frmTimer.Enabled = false;
            }

            if (config.g_frmOption != null)
            {
                config.g_frmOption.Enabled = false;
            }

            if (config.g_frmReg != null)
            {
                config.g_frmReg.Enabled = false;
            }

            if (config.g_frmAbt != null)
            {
                config.g_frmAbt.Enabled = false;
            }

            if (config.g_frmVesrion != null)
            {
                config.g_frmVesrion.Enabled = false;
            }

        }

        /// <summary>
        /// This method shows the license form.
        /// </summary>
        /// <param name="blnRegAgain">Registration again or during first time registration.</param>
        public static void showLicense(bool blnRegAgain)
        {
            try
            {
                // Same steps as getLicense(bool): the form is stored in config.g_frmReg, given the
                // flag, and shown modally.
                config.g_frmReg = new frmRegistration();
                config.g_frmReg.m_blnRegAgain = blnRegAgain;
                config.g_frmReg.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This method shows the GSI form.
        /// </summary>
        /// <param name="frmCur">The GSI Form</param>
        public static void showGSI(ref Form frmCur)
        {
            try
            {
                frmCur.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                // Unlike the other dialog helpers, an error here is shown to the user in a message
                // box and not rethrown.
                MessageBox.Show(Marshal.GetHRForException(err).ToString() + ": " + err.Message.ToString(), config.g_cSTRMSGTITLE, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void checkConnect()
        {
        }

        /// <summary>
        /// Overload for a single group or system with no list selection; it passes a null list, so
        /// no computers are added.
        /// </summary>
        public static void showTimer(string strGrpID,string strGrpName,string strSysID,string strSysName)
        {
            ListView lvwComputer=null;
            showTimer(strGrpID, strGrpName, strSysID, strSysName, ref lvwComputer);
        }
        /// <summary>
        /// This mehod shows the Timer form.
        /// </summary>
        /// <param name="strGrpID">Group ID</param>
        /// <param name="strGrpName">Group Name</param>
        /// <param name="strSysID">System ID</param>
        /// <param name="strSysName">System Name</param>
        public static void showTimer(string strGrpID, string strGrpName, string strSysID, string strSysName, ref ListView lvwComputer)
        {
            try
            {
                config.g_frmTimer = new frmTimer();
                config.g_frmTimer.txtGroupName.Text = strGrpName;
                config.g_frmTimer.m_intTimerGroup = Convert.ToInt32(strGrpID);

                // A system ID above 0 means the timer targets one computer, so its label and name
                // box are shown; 0 or less leaves them hidden.
                if (Convert.ToInt32(strSysID) > 0)
                {
                    config.g_frmTimer.lblSys.Visible = true;
                    config.g_frmTimer.txtSystemName.Visible = true;
                }

                config.g_frmTimer.m_intTimerSystem = Convert.ToInt32(strSysID);
                config.g_frmTimer.txtSystemName.Text = strSysName;

                
                if (lvwComputer != null)
                {
                    // Each selected list item is added keyed by its Tag text; an item without a
                    // Tag throws, and the error is logged and rethrown.
                    foreach (ListViewItem lvwItem in lvwComputer.SelectedItems)
                    {
                        config.g_frmTimer.m_computerCollection.Add(lvwItem, lvwItem.Tag.ToString());
                    }
                }

                config.g_frmTimer.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This method shows the URL filter form.
        /// </summary>
        /// <param name="ID"></param>
        /// <param name="Name"></param>
        /// <param name="blnCustom"></param>
        /// <param name="intCustomId"></param>
        /// <param name="blnChange"></param>
        public static void showURLfilter(string ID, string Name, bool blnCustom, int intCustomId, ref bool blnChange)
        {
            try
            {
                config.g_frmURL = new frmURLfilter();
                config.g_frmURL.txtGroupName.Text = Name;
                config.g_frmURL.m_intURLGroup = Convert.ToInt32(ID.Trim());
                config.g_frmURL.blnCustom = blnCustom;
                config.g_frmURL.m_intCustomSCHid = intCustomId;

                config.g_frmURL.ShowDialog();
                // ShowDialog blocks until the form closes, so blnChange is read afterwards to tell
                // the caller whether anything changed. It can only turn the caller's flag on, so
                // edits the caller already had pending stay pending.
                blnChange = blnChange || config.g_frmURL.blnChange;
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
            finally
            {
                // Clearing the reference once the dialog has closed means disableForms does not
                // reach a closed form.
                config.g_frmURL = null;
            }
        }

        /// <summary>
        /// This method shows the scheduler form.
        /// </summary>
        /// <param name="intID"></param>
        /// <param name="strName"></param>
        /// <param name="intschType"></param>
        public static void showScheduler(int intID, string strName,short intschType)
        {
            try
            {
                config.g_frmSched = new frmScheduler();
                // Type 1 opens the application blocker schedule (m_intSchFor 2); any other value
                // opens the Internet schedule (m_intSchFor 1).
                if (intschType == 1)
                {
                    config.g_frmSched.Text = "App Blocker Scheduler";
                    config.g_frmSched.m_intSchFor = 2;
                    config.g_frmSched.PBScheduler.Visible = false;
                    config.g_frmSched.PBAppScheduler.Visible = true;

                    config.g_frmSched.lblScheduler.Text="Blocked applications will be available only during the below listed schedules.";
                }
                else
                {
                    config.g_frmSched.Text = "Internet Scheduler";
                    config.g_frmSched.m_intSchFor = 1;
                    config.g_frmSched.PBScheduler.Visible = true;
                    config.g_frmSched.PBAppScheduler.Visible = false;
            
                    config.g_frmSched.lblScheduler.Text="Daily, Weekly and Monthly Schedules.";
                }

                config.g_frmSched.txtGroupName.Text = strName;
                config.g_frmSched.m_intSchGroup = intID;
                config.g_frmSched.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This method shows the SHort schedulaer form.
        /// </summary>
        /// <param name="intID">Group ID</param>
        /// <param name="strName">Group Name</param>
        public static void showShtScheduler(int intID, string strName)
        {
            try
            {
                config.g_frmShtSched = new frmShtSch();
                config.g_frmShtSched.txtGroupName.Text = strName;
                config.g_frmShtSched.m_intSchGroup = intID;
                config.g_frmShtSched.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This method shows the Settings form.
        /// </summary>
        /// <param name="intID">Group ID</param>
        /// <param name="Name">Group Name</param>
        public static void showSettings(int intID, string Name)
        {
            try
            {
                config.g_frmSett = new frmSettings();
                config.g_frmSett.txtGroupName.Text = Name;
                config.g_frmSett.m_intGroupID = intID;

                config.g_frmSett.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This method shows the Copy Settings form.
        /// </summary>
        /// <param name="intSource">Source Group ID</param>
        public static void showCopy(int intSource)
        {
            try
            {
                config.g_frmC = new frmCopy();
                // A source of 0 or less leaves m_intSourceGroup at the form's default.
                if (intSource > 0)
                {
                    config.g_frmC.m_intSourceGroup = intSource;
                }
                config.g_frmC.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        public static void showUpdate()
        {
        }

        /// <summary>
        /// This method shows the Help form.
        /// </summary>
        /// <param name="intX"></param>
        /// <param name="intY"></param>
        /// <param name="frmParent">The parent form</param>
        public static void showHelp(int intX, int intY, Form frmParent)
        {
            try
            {
                config.g_frmHelpform = new frmHelp();
                // The form is placed 100 pixels above the given point, and Owner ties it to the
                // parent form.
                config.g_frmHelpform.Location = new System.Drawing.Point(intX, intY - 100);
                config.g_frmHelpform.Owner = frmParent;
                config.g_frmHelpform.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This method shows the Client Settings.
        /// </summary>
        /// <param name="ID">Group ID</param>
        /// <param name="Name">Group Name</param>
        public static void showClientSettings(string ID, string Name)
        {
            try
            {
                config.g_frmClientSettings = new frmClient();
                config.g_frmClientSettings.txtGroupName.Text = Name;
                // ID is trimmed before conversion; non-numeric text throws, and the error is
                // logged and rethrown.
                config.g_frmClientSettings.m_intGroupID = Convert.ToInt32(ID.Trim());
                config.g_frmClientSettings.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }

        /// <summary>
        /// This methos shows the Application Blocker.
        /// </summary>
        /// <param name="ID">Group ID</param>
        /// <param name="Name">Group Name</param>
        public static void showAppBlocker(string ID, string Name)
        {
            try
            {
                config.g_frmApp = new frmAppBlocker();
                // ID is trimmed and converted before the form is shown; a non-numeric ID throws,
                // and the error is logged and rethrown.
                config.g_frmApp.m_intAppGroup = Convert.ToInt32(ID.Trim());
                config.g_frmApp.txtGroupName.Text = Name;
                config.g_frmApp.ShowDialog();
            }
            catch (Exception err)
            {
                clsLogToFile.WriteFile((Marshal.GetHRForException(err) + ": " + err.Message + Environment.NewLine + err.StackTrace), clsLogToFile.LOGTYPE.bcLogError, true);
                throw err;
            }
        }
        #endregion

        public static string getLoginCode()
        {
            string strLCode;
            strLCode = "LOGIN_CODE_PLACEHOLDER";

            return strLCode;
        }
    }
}
