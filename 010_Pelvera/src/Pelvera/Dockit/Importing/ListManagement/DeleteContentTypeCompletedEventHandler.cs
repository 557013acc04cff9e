using System.CodeDom.Compiler;

namespace Pelvera.Dockit.Importing.ListManagement
{
	[GeneratedCode("System.Web.Services", "4.7.2053.0")]
	public delegate void DeleteContentTypeCompletedEventHandler(object sender, DeleteContentTypeCompletedEventArgs e);
}
