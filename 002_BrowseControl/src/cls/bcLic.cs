/*
 * The console names the licence check cls.bcLic; the check itself is BCServer.bcLic in the
 * 003_BCServer library. This class joins the two names and adds nothing.
 */
namespace BrowseControl.cls
{
    public class bcLic : BCServer.bcLic
    {
    }
}
