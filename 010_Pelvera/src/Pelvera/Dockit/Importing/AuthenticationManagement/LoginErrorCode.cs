using System;
using System.CodeDom.Compiler;
using System.Xml.Serialization;

namespace Pelvera.Dockit.Importing.AuthenticationManagement
{
	[GeneratedCode("System.Xml", "4.7.2102.0")]
	[Serializable]
	[XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
	public enum LoginErrorCode
	{
		NoError,
		NotInFormsAuthenticationMode,
		PasswordNotMatch
	}
}
