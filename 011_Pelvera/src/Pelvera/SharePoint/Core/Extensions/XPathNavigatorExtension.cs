/*
 * Null-tolerant helpers for XPath lookups: a missing node reads as an empty string, or becomes an
 * ArgumentNullException, with the navigator returned so calls chain.
 */
using System;
using System.Xml;

namespace Pelvera.SharePoint.Core.Extensions
{
    public static partial class XPathNavigatorExtension
    {
        internal static string GetNodeValueOrEmpty(this System.Xml.XPath.XPathNavigator navigator)
        {
            return navigator == null ? string.Empty : navigator.Value;
        }

        internal static System.Xml.XPath.XPathNavigator
          EnsureAvailability(this System.Xml.XPath.XPathNavigator navigator, string name)
        {
            if (navigator == null ) throw new ArgumentNullException(name, @"");
            return navigator;
        }
    }
}
