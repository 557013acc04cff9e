using System;
using System.CodeDom.Compiler;
using System.Xml.Serialization;

namespace Pelvera.Dockit.Importing.PeopleManagement
{
	[GeneratedCode("System.Xml", "4.7.2102.0")]
	[Flags]
	[Serializable]
	[XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
	public enum SPPrincipalType
	{
		None = 1,
		User = 2,
		DistributionList = 4,
		SecurityGroup = 8,
		SharePointGroup = 16,
		All = 32
	}
}
