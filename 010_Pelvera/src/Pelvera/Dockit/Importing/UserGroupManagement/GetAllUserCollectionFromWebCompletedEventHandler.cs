using System.CodeDom.Compiler;

namespace Pelvera.Dockit.Importing.UserGroupManagement
{
	[GeneratedCode("System.Web.Services", "4.7.2053.0")]
	public delegate void GetAllUserCollectionFromWebCompletedEventHandler(object sender, GetAllUserCollectionFromWebCompletedEventArgs e);
}
