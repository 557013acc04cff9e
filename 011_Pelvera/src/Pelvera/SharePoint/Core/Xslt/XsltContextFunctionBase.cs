using System;
using System.Globalization;
using System.Xml.XPath;
using System.Xml.Xsl;

namespace Pelvera.SharePoint.Core.Xslt
{
	/// <summary>
	/// IXsltContextFunction implementation, base class for all the below contributed XSLT functions.
	/// </summary>
	internal class XsltContextFunctionBase : IXsltContextFunction
	{
		protected XPathResultType[] argTypes;

		protected XPathResultType returnType;

		protected string functionName;

		protected int minArgs;

		protected int maxArgs;

		/// <summary>
		/// Gets the minimum number of arguments.
		/// </summary>
		/// <value>The minimum number of arguments.</value>
		public int Minargs
		{
			get
			{
				return minArgs;
			}
		}

		/// <summary>
		/// Gets the maximum number of arguments.
		/// </summary>
		/// <value>The maximum number of arguments.</value>
		public int Maxargs
		{
			get
			{
				return maxArgs;
			}
		}

		/// <summary>
		/// Gets the argument types, see <see cref="T:System.Xml.XPath.XPathResultType"/>.
		/// </summary>
		/// <value>The argument types.</value>
		public XPathResultType[] ArgTypes
		{
			get
			{
				return argTypes;
			}
		}

		/// <summary>
		/// Gets the type of the return, see <see cref="T:System.Xml.XPath.XPathResultType"/>.
		/// </summary>
		/// <value>The type of the return.</value>
		public XPathResultType ReturnType
		{
			get
			{
				return returnType;
			}
		}

		/// <summary>
		/// Initializes this instance.
		/// </summary>
		/// <param name="name">The name.</param>
		/// <param name="minArgs">The minimum args.</param>
		/// <param name="maxArgs">The maximum args.</param>
		/// <param name="argTypes">The arg types.</param>
		/// <param name="returnType">The type of the return.</param>
		public void New(string name, int minArgs, int maxArgs, XPathResultType[] argTypes, XPathResultType returnType)
		{
			functionName = name;
			this.minArgs = minArgs;
			this.maxArgs = maxArgs;
			this.argTypes = argTypes;
			this.returnType = returnType;
		}

		/// <summary>
		/// Evaluates the function.
		/// </summary>
		/// <param name="xsltContext">The XSLT context.</param>
		/// <param name="args">The arguments.</param>
		/// <param name="docContext">The document context navigator.</param>
		/// <returns><see cref="T:System.Object"/>.</returns>
		public virtual object Invoke(XsltContext xsltContext, object[] args, XPathNavigator docContext)
		{
			return null;
		}

		/// <summary>
		/// Returns a string value matching the kind of the specified argument.
		/// </summary>
		/// <param name="e">The argument.</param>
		/// <returns>
		///   <see cref="T:System.String"/> matching the argument kind.
		/// </returns>
		protected internal static string ToStringValue(object e)
		{
			XPathNodeIterator xPathNodeIterator = e as XPathNodeIterator;
			if (xPathNodeIterator != null)
			{
				return IteratorToString(xPathNodeIterator);
			}
			return ObjectToString(e);
		}

		/// <summary>
		/// Returns a string value for an iterator.
		/// </summary>
		/// <param name="e">The iterator.</param>
		/// <returns>
		///   <see cref="T:System.String"/> value of the first node, or an empty string.
		/// </returns>
		protected internal static string IteratorToString(XPathNodeIterator e)
		{
			if (e.MoveNext())
			{
				return e.Current.Value;
			}
			return string.Empty;
		}

		/// <summary>
		/// Returns a string value for the specified argument.
		/// </summary>
		/// <param name="e">The argument.</param>
		/// <returns>
		///   <see cref="T:System.String"/> matching this object kind.
		/// </returns>
		protected internal static string ObjectToString(object e)
		{
			string result = e as string;
			if (result != null)
			{
				return result;
			}
			if (e.GetType().Equals(typeof(double)))
			{
				return Convert.ToDouble(e).ToString("R", NumberFormatInfo.InvariantInfo);
			}
			if (e.GetType().Equals(typeof(bool)))
			{
				return Convert.ToBoolean(e).ToString();
			}
			return Convert.ToString(e, NumberFormatInfo.InvariantInfo);
		}
	}
}
