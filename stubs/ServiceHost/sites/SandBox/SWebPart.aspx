<%@ Page Language="C#" %>
<%@ Register TagPrefix="Pelvera" Namespace="Pelvera.SandBox.SWebPart" Assembly="Pelvera.SandBox" %>
<%-- Stand-in page of the sandbox web part: a POST's body is the request that SWebPart reads. Mono cannot render a
     WebPart (WebPart.Direction is not implemented), so the page builds the part's controls, shows its status label
     and leaves the part itself unrendered. --%>
<script runat="server">
    protected override void OnPreRender(EventArgs e)
    {
        base.OnPreRender(e);
        var status = (Label)SWebPart.FindControl("Status");
        Status.Text = status == null ? "" : status.Text;
        SWebPart.Visible = false;
    }
</script>
<html><body><form id="form1" runat="server"><Pelvera:SWebPart ID="SWebPart" runat="server" /><asp:Label ID="Status" runat="server" /></form></body></html>
