// Stand-in for System.DirectoryServices, which the console (002) builds against instead of the framework's:
// a Windows domain is a host that is not here, and Mono's version reaches neither a domain nor the WinNT:
// provider. It holds only the members that 002 calls (DirectoryEntry, DirectorySearcher, SearchResult and
// what they hand back) and serves the domains, computers and user accounts written in directory.txt in the
// program folder (see StubDirectory.cs).
//   WinNT:             the domains (SchemaClassName "Domain"), without credentials, as for a domain member.
//   WinNT://DOMAIN     that domain's computers ("Computer") and user accounts ("User").
//   LDAP://domain      the domain (NetBIOS or DNS name) bound with an account of it and its password; its
//                      user accounts and computers carry samAccountName, objectClass and objectCategory as in
//                      Active Directory. An unknown domain fails with HRESULT 0x8007203A (the server is not
//                      operational), a wrong account or password with 0x8007052E, when the entry is first used.
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace System.DirectoryServices
{
    public class DirectoryEntry : IDisposable
    {
        private string m_strPath = "";
        private string m_strUser;
        private string m_strPassword;
        private bool m_blnBound;
        private string m_strName;
        private string m_strClass;
        private PropertyCollection m_props;
        private List<DirectoryEntry> m_lstChildren;

        public DirectoryEntry()
        {
        }

        // Nothing is held open: the entries come from directory.txt.
        public void Dispose()
        {
        }

        public DirectoryEntry(string path, string username, string password)
        {
            m_strPath = path;
            m_strUser = username;
            m_strPassword = password;
        }

        // An entry of the directory itself, already bound.
        internal DirectoryEntry(string strPath, string strName, string strClass, PropertyCollection props, List<DirectoryEntry> lstChildren)
        {
            m_strPath = strPath;
            m_strName = strName;
            m_strClass = strClass;
            m_props = props ?? new PropertyCollection();
            m_lstChildren = lstChildren ?? new List<DirectoryEntry>();
            m_blnBound = true;
        }

        public string Path
        {
            get { return m_strPath; }
            set
            {
                m_strPath = value;
                m_blnBound = false;
            }
        }

        public string Name
        {
            get { bind(); return m_strName; }
        }

        public string SchemaClassName
        {
            get { bind(); return m_strClass; }
        }

        public PropertyCollection Properties
        {
            get { bind(); return m_props; }
        }

        public DirectoryEntries Children
        {
            get { return new DirectoryEntries(this); }
        }

        internal List<DirectoryEntry> ChildList
        {
            get { bind(); return m_lstChildren; }
        }

        internal void bind()
        {
            if (m_blnBound)
                return;
            StubDirectory dir = StubDirectory.Load();
            string strPath = m_strPath ?? "";
            DirectoryEntry found;
            if (strPath.StartsWith("WinNT:", StringComparison.OrdinalIgnoreCase))
                found = bindWinNT(dir, strPath.Substring(6).TrimStart('/').TrimEnd('/'));
            else if (strPath.StartsWith("LDAP://", StringComparison.OrdinalIgnoreCase))
                found = bindLdap(dir, strPath.Substring(7).TrimEnd('/'));
            else
                throw new COMException("Unknown error (0x80005000)", unchecked((int)0x80005000));
            m_strName = found.m_strName;
            m_strClass = found.m_strClass;
            m_props = found.m_props;
            m_lstChildren = found.m_lstChildren;
            m_blnBound = true;
        }

        private static DirectoryEntry bindWinNT(StubDirectory dir, string strRest)
        {
            List<DirectoryEntry> lstDomains = new List<DirectoryEntry>();
            foreach (StubDomain dom in dir.Domains)
            {
                List<DirectoryEntry> lstMembers = new List<DirectoryEntry>();
                foreach (StubComputer comp in dom.Computers)
                    lstMembers.Add(new DirectoryEntry("WinNT://" + dom.Name + "/" + comp.Name, comp.Name, "Computer", null, null));
                foreach (string strUser in dom.Users.Keys)
                    lstMembers.Add(new DirectoryEntry("WinNT://" + dom.Name + "/" + strUser, strUser, "User", null, null));
                lstDomains.Add(new DirectoryEntry("WinNT://" + dom.Name, dom.Name, "Domain", null, lstMembers));
            }
            DirectoryEntry entry = new DirectoryEntry("WinNT:", "WinNT:", "Namespace", null, lstDomains);
            if (strRest == "")
                return entry;
            string[] strPart = strRest.Split('/');
            for (int i = 0; i < strPart.Length; i++)
            {
                entry = entry.m_lstChildren.Find(e => string.Equals(e.m_strName, strPart[i], StringComparison.OrdinalIgnoreCase));
                if (entry == null && i == 0)
                    throw new COMException("The specified domain either does not exist or could not be contacted.", unchecked((int)0x8007054B));
                if (entry == null)
                    throw new COMException("The network path was not found.", unchecked((int)0x80070035));
            }
            return entry;
        }

        private DirectoryEntry bindLdap(StubDirectory dir, string strDomain)
        {
            StubDomain dom = dir.FindDomain(strDomain);
            if (dom == null)
                throw new COMException("The server is not operational.", unchecked((int)0x8007203A));
            if (!dom.Authenticate(m_strUser, m_strPassword))
                throw new COMException("The user name or password is incorrect.", unchecked((int)0x8007052E));

            string strBase = "DC=" + string.Join(",DC=", dom.DnsName.Split('.'));
            List<DirectoryEntry> lstObjects = new List<DirectoryEntry>();
            foreach (string strUser in dom.Users.Keys)
                lstObjects.Add(ldapObject(strDomain, strUser, strUser, "CN=Users," + strBase, "Person", "top", "person", "organizationalPerson", "user"));
            foreach (StubComputer comp in dom.Computers)
                lstObjects.Add(ldapObject(strDomain, comp.Name, comp.Name + "$", "CN=Computers," + strBase, "Computer", "top", "person", "organizationalPerson", "user", "computer"));

            PropertyCollection props = new PropertyCollection();
            props.add("distinguishedName", strBase);
            props.add("name", dom.DnsName.Split('.')[0]);
            props.add("objectClass", "top", "domain", "domainDNS");
            return new DirectoryEntry("LDAP://" + strDomain, "DC=" + dom.DnsName.Split('.')[0], "domainDNS", props, lstObjects);
        }

        private static DirectoryEntry ldapObject(string strDomain, string strName, string strAccount, string strContainer, string strCategory, params string[] strClasses)
        {
            string strDN = "CN=" + strName + "," + strContainer;
            PropertyCollection props = new PropertyCollection();
            props.add("distinguishedName", strDN);
            props.add("name", strName);
            props.add("samAccountName", strAccount);
            props.add("objectCategory", strCategory);
            props.add("objectClass", strClasses);
            return new DirectoryEntry("LDAP://" + strDomain + "/" + strDN, "CN=" + strName, strClasses[strClasses.Length - 1], props, null);
        }
    }

    public class DirectoryEntries : IEnumerable
    {
        private readonly DirectoryEntry m_parent;

        internal DirectoryEntries(DirectoryEntry parent)
        {
            m_parent = parent;
        }

        public IEnumerator GetEnumerator()
        {
            return m_parent.ChildList.GetEnumerator();
        }
    }

    public class PropertyCollection
    {
        private readonly Dictionary<string, PropertyValueCollection> m_dicValues = new Dictionary<string, PropertyValueCollection>(StringComparer.OrdinalIgnoreCase);

        internal PropertyCollection()
        {
        }

        // A property the entry lacks comes back empty, its Value null.
        public PropertyValueCollection this[string propertyName]
        {
            get
            {
                PropertyValueCollection values;
                return m_dicValues.TryGetValue(propertyName, out values) ? values : new PropertyValueCollection();
            }
        }

        internal void add(string strName, params object[] objValues)
        {
            PropertyValueCollection values = new PropertyValueCollection();
            values.Values.AddRange(objValues);
            m_dicValues[strName] = values;
        }
    }

    public class PropertyValueCollection
    {
        internal readonly List<object> Values = new List<object>();

        internal PropertyValueCollection()
        {
        }

        // One value as itself, several as an array, none as null.
        public object Value
        {
            get
            {
                if (Values.Count == 0)
                    return null;
                return Values.Count == 1 ? Values[0] : Values.ToArray();
            }
        }
    }
}
