// Stand-in for SharePoint's /_vti_bin/Forms.asmx.
// Called operation: GetFormCollection (the Forms proxy FormsSoapClient, from SPList.GetFormPages and
// SoapRequestManager.GetFormPages on sites before SharePoint 2010): the list's display, edit and new forms, with
// web-relative URLs (a library's forms are in its Forms folder, its new form is the upload page).
using System.Text;

namespace SharePointServer
{
    public static class FormsService
    {
        public static SoapReply Invoke(SoapCall call)
        {
            if (call.Operation != "GetFormCollection") return null;
            var web = call.Request.ServiceWeb ?? throw new SoapFaultException("The Web site does not exist.", "There is no Web at " + call.Request.Path + ".");
            var list = StoreAccess.ListOrFault(web, call.Text("listName"));
            string folder = list.RootUrl.Substring(web.ServerRelativeUrl.TrimEnd('/').Length).TrimStart('/') + (list.IsLibrary ? "/Forms/" : "/");
            var sb = new StringBuilder("<Forms xmlns=\"http://schemas.microsoft.com/sharepoint/soap/\">");
            sb.Append("<Form").Append(Soap.Attr("Type", "DisplayForm")).Append(Soap.Attr("Url", folder + "DispForm.aspx")).Append(" />");
            sb.Append("<Form").Append(Soap.Attr("Type", "EditForm")).Append(Soap.Attr("Url", folder + "EditForm.aspx")).Append(" />");
            sb.Append("<Form").Append(Soap.Attr("Type", "NewForm")).Append(Soap.Attr("Url", folder + (list.IsLibrary ? "Upload.aspx" : "NewForm.aspx"))).Append(" />");
            return SoapReply.Markup("GetFormCollectionResult", sb.Append("</Forms>").ToString());
        }
    }
}
