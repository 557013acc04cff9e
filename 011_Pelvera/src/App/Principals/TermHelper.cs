/*
 * Two immutable data holders for taxonomy terms. TermDetails keeps a term's label, id and path as
 * strings, and TermKey pairs a term id with its term store id as Guids. Values are set only
 * through the constructors. Neither class overrides Equals or GetHashCode, so two instances with
 * the same ids compare as different objects.
 */
using Diagnostics2;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using System;
using System.Xml.XPath;

namespace App.Principals
{
    public sealed class TermDetails
    {
        /// <summary>
        /// Term label
        /// </summary>
        public string TermLabel { get; private set; }

        /// <summary>
        /// Term Guid
        /// </summary>
        public string TermGuid { get; private set; }

        /// <summary>
        /// Term Path
        /// </summary>
        public string TermPath { get; private set; }

        public TermDetails(string termLabel, string termGuid, string termPath)
        {
            TermLabel = termLabel;
            TermGuid = termGuid;
            TermPath = termPath;
        }
    }

    public sealed class TermKey
    {
        /// <summary>
        /// Term Id
        /// </summary>
        public Guid Id { get; private set; }

        /// <summary>
        /// Term Store Id
        /// </summary>
        public Guid TermStoreId { get; private set; }

        public TermKey(Guid id, Guid termStoreId)
        {
            Id = id;
            TermStoreId = termStoreId;
        }
    }
}
