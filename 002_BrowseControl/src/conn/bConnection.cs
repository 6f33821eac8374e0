/*
 * Builds the shared Firebird connection string on first read and caches it in a static field.
 */
namespace BrowseControl.conn
{
    public class bConnection
    {
        public static string strPconnection = "";

        public static string connectionString
        {
            get
            {
                // An empty string means not yet built; resetting the public field to empty forces
                // a rebuild, and a null server name is replaced by a single space.
                if (strPconnection == "")
                {
                    string connectHost = registry.serverName;
                    if (connectHost == null) { connectHost = " "; }

                    strPconnection = "User=IBA80C03UR;Password=" + BrowseControl.comn.func.getLoginCode() + ";Database=CWBCFBDB;DataSource=" + connectHost + ";Port=" + BrowseControl.comn.config.g_cINTDEFAULTDATABASEPORT.ToString() + ";Dialect=3;Charset=NONE;Role=;Connection lifetime=15;Pooling=true;MinPoolSize=3;MaxPoolSize=100;Packet Size=8192;ServerType=0";
                }
                return strPconnection;
            }
        }

    }
}
