using System.CodeDom.Compiler;

namespace Pelvera.Dockit.Importing.PeopleManagement
{
	[GeneratedCode("System.Web.Services", "4.7.2053.0")]
	public delegate void ResolvePrincipalsCompletedEventHandler(object sender, ResolvePrincipalsCompletedEventArgs e);
}
