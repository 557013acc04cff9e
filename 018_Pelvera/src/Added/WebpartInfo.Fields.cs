// The field behind WebpartInfo.WebPart (ProcessManagement/WebpartInfo.cs holds the class without it: missing from the
// first commit). WebpartInfo is a web part queued on a page URL for a second try once the whole web is migrated
// (TaskRunnerCore._webPartsToRetry: .ExportProcess makes the list, .EnumerateList processes it on the destination web); the web part is 032's SPWebPart.
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class WebpartInfo
    {
        private SPWebPart _webPart;
    }
}
