using System.CodeDom.Compiler;

namespace Pelvera.Dockit.Importing.AuthenticationManagement
{
	[GeneratedCode("System.Web.Services", "4.7.2053.0")]
	public delegate void ModeCompletedEventHandler(object sender, ModeCompletedEventArgs e);
}
