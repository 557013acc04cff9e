// Stand-in for SharePoint's /_vti_bin/Views.asmx.
// Called operations: GetViewCollection (SoapRequestManager.CollectViews), GetView (SPView, list collectors).
using System.Linq;
using System.Text;
using Newtonsoft.Json.Linq;

namespace SharePointServer
{
    public static class ViewsService
    {
        public static SoapReply Invoke(SoapCall call)
        {
            var req = call.Request;
            var web = req.ServiceWeb ?? throw new SoapFaultException("The Web site does not exist.", "There is no Web at " + req.Path + ".");
            var list = StoreAccess.ListOrFault(web, call.Text("listName"));
            switch (call.Operation)
            {
                case "GetViewCollection":
                {
                    var sb = new StringBuilder("<Views xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\">");
                    foreach (var v in list.Views.OfType<JObject>()) sb.Append(Rows.ViewElement(list, v, false));
                    return SoapReply.Markup("GetViewCollectionResult", sb.Append("</Views>").ToString());
                }
                case "GetView":
                {
                    var view = Rows.FindView(list, call.Text("viewName"))
                        ?? throw new SoapFaultException("Exception of type 'Microsoft.SharePoint.SoapServer.SoapServerException' was thrown.", "The specified view is invalid.");
                    return SoapReply.Markup("GetViewResult", Rows.ViewElement(list, view, true).Replace("<View ", "<View xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\" "));
                }
            }
            return null;
        }
    }
}
