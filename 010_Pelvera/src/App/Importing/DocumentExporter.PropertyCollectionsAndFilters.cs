/*
 * These nested partial types present locally held document metadata through the DSOFile summary
 * and custom property interfaces, and supply small predicates that match cache fields, cache keys,
 * metrics and servers against a value held in each filter. BuiltInProperties only returns its
 * stored fields, and its string setters write a read-only entry to the error log instead of
 * storing anything. CustomPropertyCollection keeps CustomPropertyItem entries in one dictionary
 * keyed by name without regard to case, and both indexed lookup and enumeration read from that
 * dictionary. Some filters compare names ignoring case under the invariant culture, while others
 * compare exactly.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace App.Importing {
    using Pelvera.Windows.Application.Logging;

using Export.Data;

using DSOFile;

using Caching;

public partial class DocumentExporter: EncryptedRequestBase
        , IDocumentSource
        , Contracts.IImportStatus
        , IFolderImporter
    {
        private partial class BuiltInProperties : SummaryProperties
        {
            string SummaryProperties.ApplicationName { get { return applicationName; } }

            /// <summary>
            /// The setter does not throw. It logs the read-only caption, the property's label and a
            /// message, and the stored author stays unchanged, so callers that assign through the
            /// interface get no error back. The other string setters below behave the same way,
            /// each with its own label.
            /// </summary>
            string SummaryProperties.Author { get { return author; } set {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ReadOnlyPropertyCaption(), ImportMessages.AuthorLabel(), ImportMessages.ReadOnlyPropertyMessage());
            } }

            /// <summary>
            /// Count and date members have no setter on the interface, so they can only be read
            /// here.
            /// </summary>
            int SummaryProperties.ByteCount { get { return byteCount; } }

            string SummaryProperties.Category { get { return category; } set {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ReadOnlyPropertyCaption(), ImportMessages.CategoryLabel(), ImportMessages.ReadOnlyPropertyMessage());
            } }

            int SummaryProperties.CharacterCount { get { return characterCount; } }

            int SummaryProperties.CharacterCountWithSpaces { get { return characterCountWithSpaces; } }

            string SummaryProperties.Comments { get { return comments; } set {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ReadOnlyPropertyCaption(), ImportMessages.CommentsLabel(), ImportMessages.ReadOnlyPropertyMessage());
            } }

            string SummaryProperties.Company { get { return company; } set {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ReadOnlyPropertyCaption(), ImportMessages.CompanyLabel(), ImportMessages.ReadOnlyPropertyMessage());
            } }

            object SummaryProperties.DateCreated { get { return dateCreated; } }

            object SummaryProperties.DateLastPrinted { get { return dateLastPrinted; } }

            object SummaryProperties.DateLastSaved { get { return dateLastSaved; } }

            object SummaryProperties.DigitalSignature { get { return digitalSignature; } }

            int SummaryProperties.DocumentSecurity { get { return documentSecurity; } }

            int SummaryProperties.HiddenSlideCount { get { return hiddenSlideCount; } }

            string SummaryProperties.Keywords { get { return keywords; } set {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ReadOnlyPropertyCaption(), ImportMessages.KeywordsLabel(), ImportMessages.ReadOnlyPropertyMessage());
            } }

            string SummaryProperties.LastSavedBy { get { return lastSavedBy; } set {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ReadOnlyPropertyCaption(), ImportMessages.LastSavedByLabel(), ImportMessages.ReadOnlyPropertyMessage());
            } }

            int SummaryProperties.LineCount { get { return lineCount; } }

            string SummaryProperties.Manager { get { return manager; } set {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ReadOnlyPropertyCaption(), ImportMessages.ManagerLabel(), ImportMessages.ReadOnlyPropertyMessage());
            } }

            int SummaryProperties.MultimediaClipCount { get { return multimediaClipCount; } }

            int SummaryProperties.NoteCount { get { return noteCount; } }

            int SummaryProperties.PageCount { get { return pageCount; } }

            int SummaryProperties.ParagraphCount { get { return paragraphCount; } }

            string SummaryProperties.PresentationFormat { get { return presentationFormat; } }

            string SummaryProperties.RevisionNumber { get { return revisionNumber; } }

            bool SummaryProperties.SharedDocument { get { return sharedDocument; } }

            int SummaryProperties.SlideCount { get { return slideCount; } }

            string SummaryProperties.Subject { get { return subject; } set {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ReadOnlyPropertyCaption(), ImportMessages.SubjectLabel(), ImportMessages.ReadOnlyPropertyMessage());
            } }

            string SummaryProperties.Template { get { return template; } }

            object SummaryProperties.Thumbnail { get { return thumbnail; } }

            string SummaryProperties.Title { get { return title; } set {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ReadOnlyPropertyCaption(), ImportMessages.TitleLabel(), ImportMessages.ReadOnlyPropertyMessage());
            } }

            int SummaryProperties.TotalEditTime { get { return totalEditTime; } }

            string SummaryProperties.Version { get { return version; } }

            int SummaryProperties.WordCount { get { return wordCount; } }

            /// <summary>
            /// Only manager is given a value here, an empty string, so reading Manager on a new
            /// instance returns "" rather than null.
            /// </summary>
            public BuiltInProperties() {
                manager = String.Empty;
            }
        }

        private partial class CustomPropertyCollection : CustomProperties, IEnumerable
        {
            /// <summary>
            /// Adding through the interface always throws a general Exception with the
            /// not-supported message. Entries can only get into the collection through code that
            /// writes the properties dictionary directly.
            /// </summary>
            CustomProperty CustomProperties.Add( string sPropName, ref object Value )
            {
                throw new Exception( ImportMessages.OperationNotSupported() );
            }

            int CustomProperties.Count { get { return properties.Count; } }

            /// <summary>
            /// This yields the CustomPropertyItem values rather than key-value pairs, in the
            /// dictionary's own order; the non-generic enumerator below returns the same sequence.
            /// </summary>
            IEnumerator CustomProperties.GetEnumerator()
            {
                return properties.Values.GetEnumerator();
            }

            CustomProperty CustomProperties.this[ object Index ]
            {
                // The index is cast to string, so a non-string index throws InvalidCastException,
                // and a null index makes ContainsKey throw ArgumentNullException. A name not in
                // the dictionary raises ApplicationException with the name in its message. Because
                // the comparer ignores case, "author" finds an entry stored as "Author".
                get { string sPropName = ( string )Index;
                            if ( properties.ContainsKey( sPropName ) ) return properties[ sPropName ];

                            throw new ApplicationException( String.Format( ImportMessages.PropertyNotFound(), sPropName ) );
                        }
            }

            IEnumerator IEnumerable.GetEnumerator()
            {
                return properties.Values.GetEnumerator();
            }

            public CustomPropertyCollection()
            {
                // With this comparer, names that differ only in case share one key, so a second
                // entry named "TITLE" replaces or clashes with "Title" rather than sitting beside
                // it.
                properties = new Dictionary<string, CustomPropertyItem>( new CaseInsensitiveComparer() );
            }
            #region CaseInsensitiveComparer
            internal class CaseInsensitiveComparer : IEqualityComparer<string>
            {
                bool IEqualityComparer<string>.Equals(string x, string y)
                {
                    // Equality ignores case under the invariant culture, so "Subject" and
                    // "SUBJECT" compare equal.
                    return string.Equals(x, y, StringComparison.InvariantCultureIgnoreCase);
                }

                int IEqualityComparer<string>.GetHashCode(string obj)
                {
                    // The hash is taken from the lowercased name, so strings that Equals treats as
                    // equal, such as "Title" and "TITLE", produce the same hash and land in the
                    // same bucket.
                    return obj.ToString().ToLower().GetHashCode();
                }

            }

            #endregion
        }

        private partial class CustomPropertyItem : CustomProperty
        {
            internal CustomPropertyItem( string sName, string sValue )
            {
                // Both name and value are kept as strings, which matches the string type that Type
                // reports.
                name= sName;
                value = sValue;
            }
            string CustomProperty.Name
            {
                get { return name; }
            }

            void CustomProperty.Remove()
            {
                // Removing an item through the interface is refused with the same not-supported
                // exception that Add uses.
                throw new Exception(ImportMessages.OperationNotSupported());
            }

            /// <summary>
            /// Every item reports the string property type, whatever text it holds.
            /// </summary>
            dsoFilePropertyType CustomProperty.Type { get { return dsoFilePropertyType.dsoPropertyTypeString; } }

            object CustomProperty.get_Value()
            {
                return value;
            }

	    void CustomProperty.set_Value(ref object pvValue)
	    {
	        // The cast accepts a string or a null reference. Any other boxed value, such as an
	        // int, throws InvalidCastException and leaves the old value in place.
	        value = ( string ) pvValue;
	    }
        }

        private sealed partial class ColumnFilter
        {
            public bool MatchesName(CacheField field)
            {
                // This compares internal names ordinally with case. For example, "Col_A" does not
                // match "col_a", while two null names do match.
                return string.Equals(field.InternalName, columnSource.GetInternalName());
            }
        }

        private sealed partial class CaseInsensitiveNameFilter
        {
            public bool MatchesNameIgnoreCase(CacheField field)
            {
                // The field's display Name is compared, not its internal name, and case is
                // ignored, so "Amount" matches "AMOUNT".
                return string.Equals(field.Name, nameSource.GetName(), StringComparison.InvariantCultureIgnoreCase);
            }
        }

        private sealed partial class ExpectedValueFilter
        {
            public bool MatchesExpectedName(CacheKey key)
            {
                // MatchesNameTarget below performs exactly the same test on a key's name, so the
                // two methods can be used interchangeably.
                return string.Equals(key.GetName(), expectedName, StringComparison.InvariantCultureIgnoreCase);
            }

            public bool MatchesExpectedValue(CacheField field)
            {
                // Despite its name, this checks the field's Name against expectedName; it does not
                // look at any value the field holds.
                return string.Equals(field.Name, expectedName, StringComparison.InvariantCultureIgnoreCase);
            }

            public bool MatchesNameTarget(CacheKey key)
            {
                return string.Equals(key.GetName(), expectedName, StringComparison.InvariantCultureIgnoreCase);
            }
        }

        private sealed partial class LabelFilter
        {
            public bool MatchesLabel(Metrics metrics)
            {
                // A metric matches when its Caption equals the label, ignoring case under the
                // invariant culture.
                return string.Equals(metrics.Caption, label, StringComparison.InvariantCultureIgnoreCase);
            }
        }

        private sealed partial class LabelValueFilter
        {
            public bool MatchesLabelValue(Metrics metrics)
            {
                // The test is the same as MatchesLabel, but it is made against the labelValue
                // field.
                return string.Equals(metrics.Caption, labelValue, StringComparison.InvariantCultureIgnoreCase);
            }
        }

        private sealed partial class KeyFilter
        {
            public bool MatchesKey(ServerInfo server)
            {
                // Host names are compared exactly, with case, so "Server1" does not match
                // "server1".
                return string.Equals(server.Host, key);
            }
        }

        private sealed partial class ItemFilter
        {
            public bool MatchesKeyValue(ServerInfo server)
            {
                // The test is the same as MatchesKey, but it is made against keyValue instead of
                // key.
                return string.Equals(server.Host, keyValue);
            }
        }
    }
}
