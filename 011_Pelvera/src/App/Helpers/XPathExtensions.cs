/*
 * Null-tolerant XPathNavigator helpers: one reads a missing node as empty, the other throws
 * ArgumentNullException naming the caller's parameter.
 */
using System;
using System.Xml.XPath;

namespace App.Helpers
{
    public static class XPathExtensions
    {
        internal static string GetValueOrEmpty(this XPathNavigator navigator)
        {
            return navigator == null ? String.Empty : navigator.Value;
        }

        internal static XPathNavigator RequireNavigator(this XPathNavigator navigator, string paramName)
        {
            if (navigator == null)
                throw new ArgumentNullException(paramName, ResourceStrings.fqp());
            return navigator;
        }
    }
}
