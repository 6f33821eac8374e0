// Stand-in for System.Management (WMI), which the console (002) builds against instead of the framework's:
// the PCs that the remote install reaches are hosts that are not here, and Mono's version reaches none. It
// holds only the members that 002 calls (frmInstLast) and answers for the computers of the directory
// stand-in (directory.txt in the program folder, see stubs/DirectoryServices), with their domain's accounts:
//   connect      \\NAME\root\cimv2 with an account of NAME's domain ("account", "DOMAIN\account" or
//                "account@dns.name") and its password; a wrong one is refused with UnauthorizedAccessException
//                (HRESULT 0x80070005, access denied), an unknown computer with COMException 0x800706BA (the
//                RPC server is unavailable).
//   disk         the folder <pcs>/NAME, made at the first connection, stands for NAME's drive C: (<pcs> is
//                set in directory.txt, by default "pcs" in the program folder).
//   queries      Win32_OperatingSystem answers the Version written in directory.txt and C:\Windows;
//                Win32_LogicalDisk answers drive C: with the free space of the disk that holds NAME's folder.
//   shares       net/NAME in the program folder holds one link per share of NAME to the folder that it shares:
//                C$ and Admin$ from the first connection, others from Win32_Share.Create. The share-connection
//                stand-in (stubs/winapi) makes \\NAME\<share> lead there.
//   methods      each call of Win32_Process.Create, Win32_Share.Create/Delete and Win32_Product.Install is
//                written with its parameters to remote-pc.log in the program folder (the log of the
//                share-connection stand-in) and answers ReturnValue 0. Only "cmd.exe /c md|rd <folder>" runs
//                (on NAME's folder), a share is made or removed, and an install opens the package and keeps it
//                in C:\Windows\Installer as Windows Installer does, answering 1619 when it cannot.
using System.DirectoryServices;
using System.IO;
using System.Runtime.InteropServices;

namespace System.Management
{
    public class ConnectionOptions
    {
        public bool EnablePrivileges { get; set; }

        public string Username { get; set; }

        public string Password { internal get; set; }
    }

    public class ManagementScope
    {
        private static readonly object s_objLogLock = new object();

        private readonly string m_strPath;
        private readonly ConnectionOptions m_options;
        private StubComputer m_comp;
        private string m_strFolder;

        public ManagementScope(string path, ConnectionOptions options)
        {
            m_strPath = path;
            m_options = options ?? new ConnectionOptions();
        }

        public void Connect()
        {
            string strPath = m_strPath ?? "";
            string strComputer = ".";
            if (strPath.StartsWith(@"\\"))
            {
                int intSlash = strPath.IndexOf('\\', 2);
                strComputer = intSlash < 0 ? strPath.Substring(2) : strPath.Substring(2, intSlash - 2);
                strPath = intSlash < 0 ? "" : strPath.Substring(intSlash + 1);
            }
            if (!string.Equals(strPath, @"root\cimv2", StringComparison.OrdinalIgnoreCase))
                throw new ManagementException("Invalid namespace ");

            StubDirectory dir = StubDirectory.Load();
            StubComputer comp = dir.FindComputer(strComputer);
            if (comp == null)
                throw new COMException("The RPC server is unavailable. (Exception from HRESULT: 0x800706BA)", unchecked((int)0x800706BA));
            if (!comp.Domain.Authenticate(m_options.Username, m_options.Password))
                throw new UnauthorizedAccessException("Access is denied. (Exception from HRESULT: 0x80070005 (E_ACCESSDENIED))");
            m_strFolder = Path.Combine(dir.PcFolder, comp.Name);
            Directory.CreateDirectory(m_strFolder);
            m_comp = comp;
            share("C$", @"C:\");
            share("Admin$", @"C:\Windows");
        }

        // The folder that stands for a path of drive C: on the computer.
        internal string LocalPath(string strWindowsPath)
        {
            string strRest = strWindowsPath.Trim().Trim('"');
            if (strRest.Length >= 2 && strRest[1] == ':')
                strRest = strRest.Substring(2);
            return Path.Combine(Folder, strRest.Replace('\\', Path.DirectorySeparatorChar).TrimStart(Path.DirectorySeparatorChar));
        }

        [DllImport("libc", SetLastError = true)]
        private static extern int symlink(string oldpath, string newpath);

        // The computer's shares are links in net/NAME in the program folder, one per share, to the folder that it
        // shares (a path of drive C:); the share-connection stand-in (stubs/winapi) makes \\NAME lead there.
        // A null path removes the share.
        internal void share(string strName, string strWindowsPath)
        {
            string strNet = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "net", Computer.Name);
            string strLink = Path.Combine(strNet, strName);
            Directory.CreateDirectory(strNet);
            File.Delete(strLink);
            if (strWindowsPath != null)
                symlink(Path.GetFullPath(LocalPath(strWindowsPath)), strLink);
        }

        // The computer, connecting first where the caller has not, as WMI does.
        internal StubComputer Computer
        {
            get
            {
                if (m_comp == null)
                    Connect();
                return m_comp;
            }
        }

        internal string Folder
        {
            get { return Computer == null ? null : m_strFolder; }
        }

        internal void log(string strMethod, string strParameters)
        {
            string strLine = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + " " + strMethod + " computer=" + Computer.Name + " user=" + m_options.Username + strParameters;
            lock (s_objLogLock)
                File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "remote-pc.log"), strLine + Environment.NewLine);
        }
    }

    public class ManagementPath
    {
        // "Win32_Process" names a class, "Win32_Share.Name='cwTemp$'" one of its instances.
        internal readonly string ClassName;
        internal readonly string Key;

        public ManagementPath(string path)
        {
            int intDot = path.IndexOf('.');
            ClassName = intDot < 0 ? path : path.Substring(0, intDot);
            Key = intDot < 0 ? null : path.Substring(intDot + 1);
        }
    }

    public class ObjectGetOptions
    {
    }

    public class InvokeMethodOptions
    {
    }

    public class ManagementException : SystemException
    {
        internal ManagementException(string message) : base(message)
        {
        }
    }
}
