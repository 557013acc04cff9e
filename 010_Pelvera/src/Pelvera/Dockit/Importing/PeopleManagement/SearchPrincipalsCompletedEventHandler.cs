using System.CodeDom.Compiler;

namespace Pelvera.Dockit.Importing.PeopleManagement
{
	[GeneratedCode("System.Web.Services", "4.7.2053.0")]
	public delegate void SearchPrincipalsCompletedEventHandler(object sender, SearchPrincipalsCompletedEventArgs e);
}
