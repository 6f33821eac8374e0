/*
 * The console's calls into the Windows DLLs, served under Mono by the stand-in libwinapi.so
 * (stubs/winapi): message compression through ZLIB1.DLL, a message put on the server socket and
 * messages taken off it, and the checksum that the app blocker takes of a program through imagehlp.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using BrowseControl;
using BrowseControl.cls;
using BrowseControl.comn;
using Xunit;

namespace BrowseControl.Tests
{
    public class WinApiTests
    {
        public WinApiTests()
        {
            config.g_cLOCALCULTURE = Application.CurrentCulture;
            func.getCultureInfo();
        }

        [Fact]
        public void CompressedMessageDecompressesToItself()
        {
            var sb = new StringBuilder();
            for (int i = 0; i < 300; i++)
                sb.Append("GROUP").Append(i).Append(config.g_Chr).Append("Ämter & Geräte ");
            string message = sb.ToString(), compressed = "", back = "";

            Assert.True(compDecomp.ZCompressString(message, ref compressed));
            Assert.True(compressed.Length < message.Length);
            Assert.True(compDecomp.ZDecompressString(compressed, ref back));
            Assert.Equal(message, back);
        }

        [Fact]
        public void SendPutsTheTextOnTheSocket()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            using (var client = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp))
            {
                client.Connect((IPEndPoint)listener.LocalEndpoint);
                using (Socket server = listener.AcceptSocket())
                {
                    string text = "GETGROUPS" + config.g_Chr + "admin" + config.g_Chr;
                    func.Send(client, text);

                    // An 8-digit hex count of UTF-16 characters, then the compressed text.
                    string frame = Receive(server, 8);
                    int length = Convert.ToInt32(frame, 16);
                    string data = Receive(server, length), plain = "";
                    Assert.True(compDecomp.ZDecompressString(data, ref plain));
                    Assert.StartsWith(text, plain);
                    Assert.EndsWith(config.g_Chr, plain);
                }
            }
            listener.Stop();
        }

        [Fact]
        public void ReceivingJoinsAMessageSplitAcrossReadsAndGoesOnAfterOneFails()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            Socket console = config.g_sktConsole;
            var client = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
            client.Connect((IPEndPoint)listener.LocalEndpoint);
            try
            {
                using (Socket server = listener.AcceptSocket())
                {
                    config.g_sktConsole = client;
                    config.g_blnData = true;
                    func.Receive();

                    // A status message whose second half comes in a later read.
                    byte[] frame = Frame("sta", "5", "On");
                    server.Send(frame, 0, frame.Length / 2, SocketFlags.None);
                    Thread.Sleep(300);
                    server.Send(frame, frame.Length / 2, frame.Length - frame.Length / 2, SocketFlags.None);
                    Assert.True(Handled("sta", "5", "On"));

                    // The main window made but not yet shown cannot take a status: that message is dropped, the next one is read.
                    config.g_frmBC = new frmBrowseControl();
                    server.Send(Frame("sta", "5", "Off"));
                    Assert.True(Handled("sta", "5", "Off"));
                    Thread.Sleep(300);
                    server.Send(Frame("CON", "", "5"));
                    Assert.True(Handled("CON", "", "5"));
                }
            }
            finally
            {
                config.g_frmBC = null;
                config.g_sktConsole = console;
                client.Close();
                listener.Stop();
            }
        }

        /// <summary>A message as the server frames it: the fields between separators, compressed, after an 8-digit hex count of characters.</summary>
        private static byte[] Frame(params string[] fields)
        {
            string compressed = "";
            Assert.True(compDecomp.ZCompressString(config.g_Chr + string.Join(config.g_Chr, fields) + config.g_Chr, ref compressed));
            return Encoding.Unicode.GetBytes(compressed.Length.ToString("X8") + compressed);
        }

        /// <summary>Waits up to 5 s for the console to take the message in whole.</summary>
        private static bool Handled(params string[] fields)
        {
            for (int i = 0; i < 50; i++, Thread.Sleep(100))
                if (config.g_strResponse == config.g_Chr + string.Join(config.g_Chr, fields) + config.g_Chr)
                    return true;
            return false;
        }

        [Fact]
        public void AppBlockerChecksumIsTheHeaderChecksum()
        {
            // A small assembly built with the checksum in its PE header, at 0x58 past the signature.
            string file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "System.Runtime.CompilerServices.Unsafe.dll");
            byte[] bytes = File.ReadAllBytes(file);
            uint header = BitConverter.ToUInt32(bytes, BitConverter.ToInt32(bytes, 0x3c) + 0x58);
            Assert.NotEqual(0u, header);

            using (var form = new frmAppBlocker())
            {
                MethodInfo getCheckSum = typeof(frmAppBlocker).GetMethod("getCheckSum", BindingFlags.Instance | BindingFlags.NonPublic);
                Assert.Equal(header.ToString(), getCheckSum.Invoke(form, new object[] { file }));
                Assert.Equal("", getCheckSum.Invoke(form, new object[] { file + ".missing" }));
            }
        }

        private static string Receive(Socket socket, int chars)
        {
            byte[] buffer = new byte[chars * 2];
            int got = 0;
            socket.ReceiveTimeout = 10000;
            while (got < buffer.Length)
            {
                int n = socket.Receive(buffer, got, buffer.Length - got, SocketFlags.None);
                Assert.True(n > 0);
                got += n;
            }
            return Encoding.Unicode.GetString(buffer);
        }
    }
}
