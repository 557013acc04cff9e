using System;
using System.CodeDom.Compiler;
using System.Xml.Serialization;

namespace Pelvera.Dockit.Importing.BdcResolveManagement
{
	[GeneratedCode("System.Xml", "4.7.2102.0")]
	[Serializable]
	[XmlType(Namespace = "http://microsoft.com/webservices/SharePointPortalServer/BDCClientWS/")]
	public enum ResolveStatus
	{
		NoMatch,
		MultipleMatch,
		UniqueMatch,
		InvalidData
	}
}
