// The rest of BdcFields' column mapper (namespace d; missing from the first commit): it is the client of the program's
// own server service, which the migrator library (018) holds as SPMetadataRemoteUpdater, so each call hands on to it.
// The types BdcFields reads the answers by (DocKITListManagement12/14) are that service's 2010 edition, which the
// mapper connects to. FieldResolution is the service's external-data record (LobSystemDetails), LookupEntry one of its
// secondary fields (SecondaryBdcDetails).
using System;
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.Dockit.Importing.ProcessManagement;
using LobSystemDetails = Pelvera.XPlica.Exporting.XPlicaListManagement12.LobSystemDetails;
using SecondaryBdcDetails = Pelvera.XPlica.Exporting.XPlicaListManagement12.SecondaryBdcDetails;

namespace d
{
    public partial class ColumnMapper : IDisposable
    {
        private SPMetadataRemoteUpdater updater;

        private SPMetadataRemoteUpdater Updater
        {
            get
            {
                if (updater == null)
                {
                    updater = new SPMetadataRemoteUpdater(siteUrl, siteUrl, null, SPVersionFamily.SharePoint2010);
                }
                return updater;
            }
        }

        /// <summary>The service answered on the site.</summary>
        internal bool dbn
        {
            get { return Updater.CanUpdateSystemMetadata; }
        }

        /// <summary>The site takes the system values through the client object model without the service.</summary>
        internal bool dbo
        {
            get { return Updater.CanUpdateSystemMetadataByCsom; }
        }

        /// <summary>The external-data record of the list's column for the entity instance and value; null, with the
        /// reason in message, when there is none.</summary>
        internal FieldResolution GetPropertyID(string webUrl, string listId, string fieldName, string instanceId, string value, out string message)
        {
            LobSystemDetails details = Updater.GetPropertyID(webUrl, listId, fieldName, instanceId, value, out message);
            return details == null ? null : new FieldResolution(details);
        }

        /// <summary>The identifier of an external-data value as the service encodes it.</summary>
        internal string GetEncodedPropertyID(string value)
        {
            return Updater.GetEncodedPropertyID(value);
        }

        /// <summary>The terms of the list's column with the label, at most limit of them.</summary>
        internal Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails[] GetTermsByLabel(Guid listId, string fieldName, string label, int limit)
        {
            return ToImporterTerms(Updater.GetTermsByLabel(listId, fieldName, label, limit));
        }

        /// <summary>Creates the terms of the path below the parent term.</summary>
        internal Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails AddTerms(Guid listId, string fieldName, Guid parentId, string path, out string message)
        {
            message = string.Empty;
            Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails[] created = { Updater.AddTerms(listId, fieldName, parentId, path) };
            return ToImporterTerms(created)[0];
        }

        /// <summary>The directory path of an account (LDAP://…).</summary>
        internal string GetADsPath(string accountName)
        {
            return Updater.GetADsPath(accountName);
        }

        /// <summary>The site's global audiences.</summary>
        internal Pelvera.Dockit.Importing.DocKITListManagement12.SPGlobalAudience[] LoadGlobalAudience()
        {
            Pelvera.XPlica.Exporting.XPlicaListManagement12.SPGlobalAudience[] audiences = Updater.LoadGlobalAudience();
            if (audiences == null)
            {
                return new Pelvera.Dockit.Importing.DocKITListManagement12.SPGlobalAudience[0];
            }
            Pelvera.Dockit.Importing.DocKITListManagement12.SPGlobalAudience[] result = new Pelvera.Dockit.Importing.DocKITListManagement12.SPGlobalAudience[audiences.Length];
            for (int i = 0; i < audiences.Length; i++)
            {
                result[i] = new Pelvera.Dockit.Importing.DocKITListManagement12.SPGlobalAudience();
                result[i].AudienceName = audiences[i].AudienceName;
                result[i].AudienceID = audiences[i].AudienceID;
            }
            return result;
        }

        private static Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails[] ToImporterTerms(Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails[] terms)
        {
            if (terms == null)
            {
                return null;
            }
            Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails[] result = new Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails[terms.Length];
            for (int i = 0; i < terms.Length; i++)
            {
                if (terms[i] != null)
                {
                    result[i] = new Pelvera.Dockit.Importing.DocKITListManagement14.TermDetails();
                    result[i].TermGUID = terms[i].TermGUID;
                    result[i].TermLabel = terms[i].TermLabel;
                    result[i].TermPath = terms[i].TermPath;
                    result[i].TermWssID = terms[i].TermWssID;
                }
            }
            return result;
        }

        public void Dispose()
        {
            if (updater != null)
            {
                updater.Dispose();
                updater = null;
            }
        }

        public partial class FieldResolution
        {
            private readonly LobSystemDetails details;

            internal FieldResolution(LobSystemDetails details)
            {
                this.details = details;
            }

            /// <summary>The record's field name.</summary>
            internal string PropertyFieldName
            {
                get { return details.PropertyFieldName; }
            }

            /// <summary>The record's key.</summary>
            internal string PropertyFieldKey
            {
                get { return details.PropertyFieldKey; }
            }

            /// <summary>The record's encoded key (the value the column stores).</summary>
            internal string EncodedPropertyFieldKey
            {
                get { return details.EncodedPropertyFieldKey; }
            }

            /// <summary>The record's secondary fields and values.</summary>
            internal List<LookupEntry> SecondaryBdcValues
            {
                get
                {
                    List<LookupEntry> entries = new List<LookupEntry>();
                    if (details.SecondaryBdcValues != null)
                    {
                        foreach (SecondaryBdcDetails secondary in details.SecondaryBdcValues)
                        {
                            entries.Add(new LookupEntry(secondary));
                        }
                    }
                    return entries;
                }
            }
        }

        public partial class LookupEntry
        {
            private readonly SecondaryBdcDetails details;

            internal LookupEntry(SecondaryBdcDetails details)
            {
                this.details = details;
            }

            /// <summary>The secondary field's name.</summary>
            internal string SecondaryFieldName
            {
                get { return details.SecondaryBdcFieldName; }
            }

            /// <summary>The secondary field's value.</summary>
            internal string SecondaryFieldValue
            {
                get { return details.SecondaryBdcFieldValue; }
            }
        }
    }
}
