// Part of the stand-in for System.Management (see ManagementScope.cs): WMI objects with their properties, and
// the methods that the remote install calls. A method takes the in-parameters that Windows defines for it;
// the call is written to remote-pc.log and does its work on the computer's folder (see perform).
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace System.Management
{
    /// <summary>
    /// Gives WMI objects a flat list of named properties, looked up without regard to case.
    /// InvokeMethod checks the class and method against the table of in-parameters, logs the call
    /// through the scope with each non-null parameter, then lets perform change the computer's
    /// folder and returns that code as ReturnValue. GetMethodParameters builds its in-parameters
    /// from the same table, each null until set.
    /// </summary>
    public class ManagementBaseObject
    {
        private readonly PropertyDataCollection m_props = new PropertyDataCollection();

        internal ManagementBaseObject()
        {
        }

        public PropertyDataCollection Properties
        {
            get { return m_props; }
        }

        public object this[string propertyName]
        {
            get { return m_props[propertyName].Value; }
            set { m_props[propertyName].Value = value; }
        }
    }

    public class PropertyDataCollection
    {
        internal readonly List<PropertyData> Items = new List<PropertyData>();

        internal PropertyDataCollection()
        {
        }

        public PropertyData this[string propertyName]
        {
            get
            {
                PropertyData data = Items.Find(p => string.Equals(p.Name, propertyName, StringComparison.OrdinalIgnoreCase));
                if (data == null)
                    throw new ManagementException("Not found ");
                return data;
            }
        }

        internal void add(string strName, object objValue)
        {
            Items.Add(new PropertyData(strName, objValue));
        }
    }

    public class PropertyData
    {
        internal readonly string Name;

        internal PropertyData(string strName, object objValue)
        {
            Name = strName;
            Value = objValue;
        }

        public object Value { get; set; }
    }

    public class ManagementObject : ManagementBaseObject
    {
        // The in-parameters of each method that the stand-in answers.
        private static readonly Dictionary<string, string[]> s_dicMethods = new Dictionary<string, string[]>(StringComparer.OrdinalIgnoreCase)
        {
            { "Win32_Process.Create", new[] { "CommandLine", "CurrentDirectory", "ProcessStartupInformation" } },
            { "Win32_Share.Create", new[] { "Access", "Description", "MaximumAllowed", "Name", "Password", "Path", "Type" } },
            { "Win32_Share.Delete", new string[0] },
            { "Win32_Product.Install", new[] { "AllUsers", "Options", "PackageLocation" } }
        };

        private readonly ManagementScope m_scope;
        private readonly ManagementPath m_path;

        internal ManagementObject()
        {
        }

        public ManagementObject(ManagementScope scope, ManagementPath path, ObjectGetOptions options)
        {
            m_scope = scope;
            m_path = path;
        }

        public ManagementBaseObject InvokeMethod(string methodName, ManagementBaseObject inParameters, InvokeMethodOptions options)
        {
            string strMethod = m_path.ClassName + "." + methodName;
            methodParameters(strMethod);
            StringBuilder sbParams = new StringBuilder();
            if (m_path.Key != null)
                sbParams.Append(" " + m_path.Key);
            if (inParameters != null)
            {
                foreach (PropertyData data in inParameters.Properties.Items)
                {
                    if (data.Value != null)
                        sbParams.Append(" " + data.Name + "=" + data.Value);
                }
            }
            m_scope.log(strMethod, sbParams.ToString());

            ManagementBaseObject outParams = new ManagementBaseObject();
            // The out-parameters hold only ReturnValue; Windows also gives Win32_Process.Create a
            // ProcessId, which this stub never sets.
            outParams.Properties.add("ReturnValue", perform(strMethod, inParameters));
            return outParams;
        }

        private static readonly Regex s_rgxDirCommand = new Regex(@"^cmd\.exe\s+/c\s+(md|rd)\s+(.+)$", RegexOptions.IgnoreCase);

        // What the method does to the computer's folder: md and rd commands make and remove the folder (rd only an
        // empty one, as without /s), a share is a link to its folder in net/NAME (see ManagementScope), and an
        // install reads the package and keeps it in Windows\Installer as Windows Installer does (1619 when it
        // cannot be opened). Other work is none.
        private uint perform(string strMethod, ManagementBaseObject inParameters)
        {
            switch (strMethod.ToLower())
            {
                case "win32_process.create":
                    // Only cmd.exe /c md or rd command lines have an effect; any other command
                    // line starts nothing and still returns 0, whereas Windows would start the
                    // process.
                    Match mtcCommand = s_rgxDirCommand.Match(Convert.ToString(inParameters["CommandLine"]).Trim());
                    string strFolder = mtcCommand.Success ? m_scope.LocalPath(mtcCommand.Groups[2].Value) : null;
                    if (strFolder != null && mtcCommand.Groups[1].Value.ToLower() == "md")
                        Directory.CreateDirectory(strFolder);
                    else if (strFolder != null && Directory.Exists(strFolder) && Directory.GetFileSystemEntries(strFolder).Length == 0)
                        Directory.Delete(strFolder);
                    return 0;
                case "win32_share.create":
                    // Always returns 0 here, whatever the name or path, whereas Windows reports a
                    // failure such as a name already shared with a nonzero code.
                    m_scope.share(Convert.ToString(inParameters["Name"]), Convert.ToString(inParameters["Path"]));
                    return 0;
                case "win32_share.delete":
                    m_scope.share(m_path.Key.Substring(m_path.Key.IndexOf('=') + 1).Trim('\'', '"'), null);
                    return 0;
                case "win32_product.install":
                    string strPackage = Convert.ToString(inParameters["PackageLocation"]);
                    string strCache = m_scope.LocalPath(@"C:\Windows\Installer");
                    try
                    {
                        Directory.CreateDirectory(strCache);
                        File.Copy(strPackage, Path.Combine(strCache, strPackage.Substring(strPackage.LastIndexOf('\\') + 1)), true);
                    }
                    catch (IOException)
                    {
                        return 1619;
                    }
                    return 0;
            }
            return 0;
        }

        internal static string[] methodParameters(string strMethod)
        {
            string[] strNames;
            if (!s_dicMethods.TryGetValue(strMethod, out strNames))
                throw new ManagementException("Method not found ");
            return strNames;
        }

        internal ManagementPath ClassPath
        {
            get { return m_path; }
        }
    }

    public class ManagementClass : ManagementObject
    {
        public ManagementClass(ManagementScope scope, ManagementPath path, ObjectGetOptions options) : base(scope, path, options)
        {
        }

        public ManagementBaseObject GetMethodParameters(string methodName)
        {
            ManagementBaseObject inParams = new ManagementBaseObject();
            foreach (string strName in methodParameters(ClassPath.ClassName + "." + methodName))
                inParams.Properties.add(strName, null);
            return inParams;
        }
    }
}
