// Part of the stand-in for System.DirectoryServices (see DirectoryEntry.cs): reads the small Windows domain
// that the stand-in serves from directory.txt in the program folder (AppDomain base directory), where the
// build copies it from stubs/DirectoryServices. The stand-in for System.Management (stubs/Management) reads
// the computers, accounts and the folder of the computers' disks through this class too. The file is read
// on each use, so an edit takes effect at the next search or connection.
using System.Collections.Generic;
using System.IO;

namespace System.DirectoryServices
{
    /// <summary>
    /// Parses directory.txt line by line: domain lines build the domains first, and computer and
    /// user lines are held back and attached afterwards by NetBIOS or DNS name, so they may come
    /// before their domain; a user line keeps the rest of its line as the password, and a computer
    /// line keeps it as the Windows version, 6.1.7601 when absent.
    /// </summary>
    internal class StubDomain
    {
        public string Name;
        public string DnsName;
        public List<StubComputer> Computers = new List<StubComputer>();
        public Dictionary<string, string> Users = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public bool IsNamed(string strName)
        {
            return string.Equals(strName, Name, StringComparison.OrdinalIgnoreCase) || string.Equals(strName, DnsName, StringComparison.OrdinalIgnoreCase);
        }

        // Accepts "account", "DOMAIN\account" and "account@dns.name", as Windows does.
        public bool Authenticate(string strUser, string strPassword)
        {
            string strAccount = strUser ?? "";
            string strPrefix = null;
            int intAt = strAccount.IndexOf('@');
            int intSlash = strAccount.IndexOf('\\');
            if (intSlash >= 0)
            {
                strPrefix = strAccount.Substring(0, intSlash);
                strAccount = strAccount.Substring(intSlash + 1);
            }
            else if (intAt >= 0)
            {
                strPrefix = strAccount.Substring(intAt + 1);
                strAccount = strAccount.Substring(0, intAt);
            }
            if (strPrefix != null && !IsNamed(strPrefix))
                return false;
            string strKnown;
            return Users.TryGetValue(strAccount, out strKnown) && strKnown == (strPassword ?? "");
        }
    }

    internal class StubComputer
    {
        public string Name;
        public string Version;
        public StubDomain Domain;
    }

    internal class StubDirectory
    {
        public const string FileName = "directory.txt";

        public List<StubDomain> Domains = new List<StubDomain>();
        // Folder that holds one folder per computer, standing for that computer's C: drive.
        public string PcFolder;

        public static string FilePath
        {
            get { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, FileName); }
        }

        public static StubDirectory Load()
        {
            StubDirectory dir = new StubDirectory();
            dir.PcFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "pcs");
            List<string[]> lstLater = new List<string[]>();
            foreach (string strLine in File.ReadAllLines(FilePath))
            {
                string[] strField = strLine.Trim().Split(new char[] { ' ', '\t' }, 4, StringSplitOptions.RemoveEmptyEntries);
                if (strField.Length == 0 || strField[0].StartsWith("#"))
                    continue;
                switch (strField[0].ToLower())
                {
                    case "pcs":
                        dir.PcFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strLine.Trim().Substring(3).Trim());
                        break;
                    case "domain":
                        StubDomain dom = new StubDomain();
                        dom.Name = strField[1];
                        dom.DnsName = strField.Length > 2 ? strField[2] : strField[1];
                        dir.Domains.Add(dom);
                        break;
                    case "computer":
                    case "user":
                        lstLater.Add(strField);
                        break;
                    default:
                        throw new FormatException(FilePath + ": unknown entry '" + strLine + "'.");
                }
            }
            foreach (string[] strField in lstLater)
            {
                StubDomain dom = dir.FindDomain(strField[1]);
                if (dom == null || strField.Length < 3)
                    throw new FormatException(FilePath + ": no domain or name in '" + string.Join(" ", strField) + "'.");
                if (strField[0].ToLower() == "user")
                {
                    dom.Users[strField[2]] = strField.Length > 3 ? strField[3].Trim() : "";
                }
                else
                {
                    StubComputer comp = new StubComputer();
                    comp.Name = strField[2];
                    comp.Version = strField.Length > 3 ? strField[3].Trim() : "6.1.7601";
                    comp.Domain = dom;
                    dom.Computers.Add(comp);
                }
            }
            return dir;
        }

        public StubDomain FindDomain(string strName)
        {
            return Domains.Find(d => d.IsNamed(strName));
        }

        public StubComputer FindComputer(string strName)
        {
            foreach (StubDomain dom in Domains)
            {
                StubComputer comp = dom.Computers.Find(c => string.Equals(c.Name, strName, StringComparison.OrdinalIgnoreCase));
                if (comp != null)
                    return comp;
            }
            return null;
        }
    }
}
