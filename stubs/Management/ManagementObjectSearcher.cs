// Part of the stand-in for System.Management (see ManagementScope.cs): WQL queries of the form
// SELECT * | <properties> FROM <class> [WHERE <property> = '<value>'] on the classes that the remote install
// reads. Win32_OperatingSystem is the Windows of the computer as directory.txt gives it; Win32_LogicalDisk is
// its drive C:, whose free space is that of the disk holding the computer's folder.
using System.Collections;
using System.Collections.Generic;
using System.DirectoryServices;
using System.IO;
using System.Text.RegularExpressions;

namespace System.Management
{
    /// <summary>
    /// Matches the query with one regular expression and builds the single instance of the named
    /// class for the scope's computer. That instance is dropped when the WHERE value differs in its
    /// string form, compared regardless of case; otherwise its properties are trimmed to those
    /// selected.
    /// </summary>
    public class ObjectQuery
    {
        internal readonly string QueryString;

        public ObjectQuery(string query)
        {
            QueryString = query;
        }
    }

    public class ManagementObjectSearcher
    {
        private readonly ManagementScope m_scope;
        private readonly ObjectQuery m_query;

        public ManagementObjectSearcher(ManagementScope scope, ObjectQuery query)
        {
            m_scope = scope;
            m_query = query;
        }

        public ManagementObjectCollection Get()
        {
            Match mtcQuery = Regex.Match(m_query.QueryString, @"^\s*select\s+(.+?)\s+from\s+(\w+)(?:\s+where\s+(\w+)\s*=\s*'([^']*)')?\s*$", RegexOptions.IgnoreCase);
            if (!mtcQuery.Success)
                throw new ManagementException("Invalid query ");
            List<string> lstSelect = new List<string>(mtcQuery.Groups[1].Value.Split(','));
            lstSelect = lstSelect.ConvertAll(s => s.Trim());

            List<ManagementObject> lstFound = new List<ManagementObject>();
            foreach (ManagementObject obj in instances(mtcQuery.Groups[2].Value))
            {
                if (mtcQuery.Groups[3].Success && !string.Equals(Convert.ToString(obj[mtcQuery.Groups[3].Value]), mtcQuery.Groups[4].Value, StringComparison.OrdinalIgnoreCase))
                    continue;
                if (lstSelect[0] != "*")
                    obj.Properties.Items.RemoveAll(p => !lstSelect.Exists(s => string.Equals(s, p.Name, StringComparison.OrdinalIgnoreCase)));
                lstFound.Add(obj);
            }
            return new ManagementObjectCollection(lstFound);
        }

        private List<ManagementObject> instances(string strClass)
        {
            StubComputer comp = m_scope.Computer;
            List<ManagementObject> lstObjects = new List<ManagementObject>();
            ManagementObject obj = new ManagementObject();
            switch (strClass.ToLower())
            {
                case "win32_operatingsystem":
                    obj.Properties.add("CSName", comp.Name);
                    obj.Properties.add("Version", comp.Version);
                    obj.Properties.add("WindowsDirectory", @"C:\Windows");
                    break;
                // Only drive C: is listed, whereas Windows lists every logical disk of the
                // computer.
                case "win32_logicaldisk":
                    obj.Properties.add("Name", "C:");
                    obj.Properties.add("FreeSpace", freeSpace(m_scope.Folder));
                    break;
                default:
                    throw new ManagementException("Invalid class ");
            }
            lstObjects.Add(obj);
            return lstObjects;
        }

        // The free bytes of the mounted disk whose root is the longest that holds the folder.
        private static ulong freeSpace(string strFolder)
        {
            char chrSep = Path.DirectorySeparatorChar;
            string strFull = Path.GetFullPath(strFolder).TrimEnd(chrSep) + chrSep;
            StringComparison cmp = chrSep == '/' ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
            DriveInfo best = null;
            int intBest = 0;
            foreach (DriveInfo drive in DriveInfo.GetDrives())
            {
                string strRoot = drive.RootDirectory.FullName.TrimEnd(chrSep) + chrSep;
                if (strFull.StartsWith(strRoot, cmp) && strRoot.Length > intBest && drive.IsReady)
                {
                    best = drive;
                    intBest = strRoot.Length;
                }
            }
            return best == null ? 0 : (ulong)best.AvailableFreeSpace;
        }
    }

    public class ManagementObjectCollection : IEnumerable
    {
        private readonly List<ManagementObject> m_lstObjects;

        internal ManagementObjectCollection(List<ManagementObject> lstObjects)
        {
            m_lstObjects = lstObjects;
        }

        public IEnumerator GetEnumerator()
        {
            return m_lstObjects.GetEnumerator();
        }
    }
}
