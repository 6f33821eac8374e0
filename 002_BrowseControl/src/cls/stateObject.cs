/*
 * Keeps a socket, a 2048-byte buffer with its size, and a StringBuilder together in one object for
 * socket reads.
 */
using System.Net.Sockets;

namespace BrowseControl.cls
{
	public class stateObject {
		public Socket m_sktServerSocket;
		public int m_cINTBUFFERSIZE = 2048;
		public byte[] m_buffer = new byte[2048];

		public System.Text.StringBuilder m_SB = new System.Text.StringBuilder();
	}
}
