// Stand-in for System.ServiceProcess.ServiceController, whose Mono version throws NotImplementedException
// on Linux. It holds only the members that the server manager (001) and the database updater (004) call.
// A service named N is "installed" when the program N.exe is found: in the folder named by the environment
// variable STUB_SERVICES_DIR, else beside the calling program, else in the repository's build output
// stubs/N/bin/<Debug|Release>/net48 above the calling program. Start runs it with mono in the background
// and writes its process id to N.pid beside it; Stop asks it to end by creating N.stop there (the program
// watches for that file, ends and removes both files). Status is Running while that process lives.
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;
using Microsoft.Win32.SafeHandles;

namespace System.ServiceProcess
{
    public enum ServiceControllerStatus
    {
        Stopped = 1,
        StartPending = 2,
        StopPending = 3,
        Running = 4
    }

    public class ServiceController : IDisposable
    {
        private readonly string m_strName;
        private readonly string m_strProgram;

        public ServiceController(string name)
        {
            m_strName = name;
            m_strProgram = findProgram(name);
        }

        public string ServiceName
        {
            get { checkInstalled(); return m_strName; }
        }

        public SafeHandle ServiceHandle
        {
            get { checkInstalled(); return new SafeWaitHandle(IntPtr.Zero, false); }
        }

        public ServiceControllerStatus Status
        {
            get
            {
                checkInstalled();
                if (!isAlive(readPid()))
                    return ServiceControllerStatus.Stopped;
                return File.Exists(filePath(".stop")) ? ServiceControllerStatus.StopPending : ServiceControllerStatus.Running;
            }
        }

        public void Start()
        {
            if (Status != ServiceControllerStatus.Stopped)
                throw new InvalidOperationException("Cannot start service " + m_strName + ": it is not stopped.");
            File.Delete(filePath(".stop"));
            ProcessStartInfo psi = new ProcessStartInfo("mono", "\"" + m_strProgram + "\"");
            psi.UseShellExecute = false;
            psi.WorkingDirectory = Path.GetDirectoryName(m_strProgram);
            using (Process proc = Process.Start(psi))
                File.WriteAllText(filePath(".pid"), proc.Id.ToString());
        }

        public void Stop()
        {
            if (Status != ServiceControllerStatus.Running)
                throw new InvalidOperationException("Cannot stop service " + m_strName + ": it is not running.");
            File.WriteAllText(filePath(".stop"), "");
        }

        public void Refresh()
        {
            checkInstalled();
        }

        public void WaitForStatus(ServiceControllerStatus desiredStatus, TimeSpan timeout)
        {
            DateTime dtmEnd = DateTime.Now + timeout;
            while (Status != desiredStatus)
            {
                if (DateTime.Now > dtmEnd)
                    throw new TimeoutException("Time out has expired and the operation has not been completed.");
                Thread.Sleep(100);
            }
        }

        public void Close()
        {
        }

        public void Dispose()
        {
        }

        private void checkInstalled()
        {
            if (m_strProgram == null)
                throw new InvalidOperationException("Service " + m_strName + " was not found on computer '.'.");
        }

        private string filePath(string strExtension)
        {
            return Path.Combine(Path.GetDirectoryName(m_strProgram), m_strName + strExtension);
        }

        private int readPid()
        {
            int intPid;
            try
            {
                return int.TryParse(File.ReadAllText(filePath(".pid")).Trim(), out intPid) ? intPid : 0;
            }
            catch (IOException)
            {
                return 0;
            }
        }

        // A process that has ended but not been reaped (a zombie) has an empty command line.
        private bool isAlive(int intPid)
        {
            try
            {
                return intPid > 0 && File.ReadAllText("/proc/" + intPid + "/cmdline").Contains(m_strName + ".exe");
            }
            catch (IOException)
            {
                return false;
            }
        }

        private static string findProgram(string strName)
        {
            string strFile = strName + ".exe";
            string strDir = Environment.GetEnvironmentVariable("STUB_SERVICES_DIR");
            if (!string.IsNullOrEmpty(strDir))
                return File.Exists(Path.Combine(strDir, strFile)) ? Path.GetFullPath(Path.Combine(strDir, strFile)) : null;
            DirectoryInfo dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            if (File.Exists(Path.Combine(dir.FullName, strFile)))
                return Path.Combine(dir.FullName, strFile);
            for (; dir != null; dir = dir.Parent)
            {
                foreach (string strConfig in new[] { "Release", "Debug" })
                {
                    string strPath = Path.Combine(dir.FullName, "stubs", strName, "bin", strConfig, "net48", strFile);
                    if (File.Exists(strPath))
                        return strPath;
                }
            }
            return null;
        }
    }
}
