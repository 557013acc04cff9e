using System;
using System.Xml.XPath;
using System.Xml.Xsl;

namespace Pelvera.SharePoint.Core.Xslt
{
	/// <summary>
	/// XSLT function comparing two strings using the invariant culture, ignoring case.
	/// </summary>
	internal class StringComparisonFunction : XsltContextFunctionBase
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="T:Pelvera.SharePoint.Core.Xslt.StringComparisonFunction"/> class.
		/// </summary>
		/// <param name="name">Function name.</param>
		public StringComparisonFunction(string name)
		{
			New(name, 2, 2, new XPathResultType[2]
			{
				XPathResultType.String,
				XPathResultType.String
			}, XPathResultType.Boolean);
		}

		/// <summary>
		/// Evaluates the function.
		/// </summary>
		/// <param name="xsltContext">The XSLT context.</param>
		/// <param name="args">The arguments.</param>
		/// <param name="docContext">The document context navigator.</param>
		/// <returns>
		/// <see cref="T:System.Object"/>.
		/// </returns>
		public override object Invoke(XsltContext xsltContext, object[] args, XPathNavigator docContext)
		{
			switch (functionName)
			{
			case "string-equals-invariant-ignorecase":
			{
				string first = ToStringValue(args[0]);
				string second = ToStringValue(args[1]);
				return string.Equals(first, second, StringComparison.InvariantCultureIgnoreCase);
			}
			case "string-startswith-invariant-ignorecase":
			{
				string value = ToStringValue(args[0]);
				string value2 = ToStringValue(args[1]);
				return value.StartsWith(value2, StringComparison.InvariantCultureIgnoreCase);
			}
			default:
				return null;
			}
		}
	}
}
