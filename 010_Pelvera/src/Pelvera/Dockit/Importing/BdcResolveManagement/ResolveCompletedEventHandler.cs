using System.CodeDom.Compiler;

namespace Pelvera.Dockit.Importing.BdcResolveManagement
{
	[GeneratedCode("System.Web.Services", "4.7.2053.0")]
	public delegate void ResolveCompletedEventHandler(object sender, ResolveCompletedEventArgs e);
}
