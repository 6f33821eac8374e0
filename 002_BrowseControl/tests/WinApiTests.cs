/*
 * The console's calls into the Windows DLLs, served under Mono by the stand-in libwinapi.so
 * (stubs/winapi): message compression through ZLIB1.DLL, a message put on the server socket,
 * and the checksum that the app blocker takes of a program through imagehlp.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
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
