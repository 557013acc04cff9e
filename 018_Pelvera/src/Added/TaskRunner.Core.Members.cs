// What TaskRunner.Core.cs (another version's partial of TaskRunnerCore: managed metadata values, attachments as files or
// items) reads of the one model under its own names. Missing from the first commit; each member hands on to what 032's
// field, list, file, folder and item, and the runner's own members, already do.
#if MAIN_TASKRUNNERCORE
using System;
using System.Collections.Generic;
using System.IO;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>A term of a managed metadata column: its label, id and label path (what 032's TermDetails holds; its
    /// constructor is 032's own, so the run takes the values over).</summary>
    internal sealed class TermReference
    {
        public TermReference(string label, string termGuid, string termPath)
        {
            Label = label;
            TermGuid = termGuid;
            TermPath = termPath;
        }

        internal static TermReference From(SPField.TaxonomyServiceConsumer.TermDetails term) => term == null ? null : new TermReference(term.TermLabel, term.TermGuid, term.TermPath);

        public string Label { get; }
        public string TermGuid { get; }
        public string TermPath { get; }
    }

    /// <summary>A term path that holds characters a term name can't (CreateUnavailableTermUsingRom).</summary>
    internal sealed class UnknownTermPathException : Exception
    {
        public UnknownTermPathException(string termPath) : base(termPath) { }
    }

    /// <summary>The column types RepairValue joins like lookups and users (no file holds the class): placeholders.</summary>
    internal static class EnumDataTypes
    {
        public const string News = nameof(News);
        public const string Description = nameof(Description);
    }

    /// <summary>The server family a list's web runs (SPList.SharePointVersion) compared with the 2010 family.</summary>
    internal static class SharePointVersion
    {
        public const SPVersionFamily SPFoundation2010 = SPVersionFamily.SharePoint2010;
    }

    /// <summary>The taxonomy side of a managed metadata column: its web, language and term store, and the keywords
    /// column's term lookup (the column itself: 032's field reads its own term set).</summary>
    internal sealed class FieldTaxonomy
    {
        private readonly SPField _field;

        internal FieldTaxonomy(SPField field)
        {
            _field = field;
        }

        public SPWeb Web => _field.ParentList.ParentWeb;
        public string WebURL => Web.Url;
        /// <summary>The language of the column's list (every value of a column is read through it first); the program's where
        /// the column stands in no list.</summary>
        public int SourceSiteDefaultLanguage => _field.ParentList != null ? _field.ParentList.Locale : System.Globalization.CultureInfo.CurrentCulture.LCID;
        public string TaxonomySiteId => _field.TaxonomySspID;
        public FieldTaxonomy KeywordTaxonomyList => this;
        public SPField TaxonomyField => _field;
    }

    internal static class TaskRunnerCoreModelMembers
    {
        extension(SPField spField)
        {
            public string DestinationInternalName => spField.InternalName;
            public bool IsRequired => spField.Required;
            public string DefaultValueGuidsTerm => spField.DefaultValue;
            public bool AllowFillIn => spField.AllowTaxonomyFillInChoice;
            /// <summary>The hidden note field that holds the column's term labels and ids.</summary>
            public SPField RelativeField => spField.ParentList.Fields[spField.TaxonomyHiddenFieldID];
            public FieldTaxonomy TaxonomyCore => new FieldTaxonomy(spField);
            public FieldTaxonomy TaxonomySettings => new FieldTaxonomy(spField);
            public TermReference AvailableTerm(string value) => TermReference.From(spField.GetTermDetails(value));
            public TermReference CreateTerm(string parentTermGuid, string termHierarchy) => TermReference.From(spField.AddTerm(parentTermGuid, termHierarchy));
            public TermReference GetAvailableKeyword(string webUrl, string value, Guid termStoreId) => TermReference.From(spField.GetTermDetails(value));
        }

        extension(SPList list)
        {
            public SPVersionFamily SharePointVersion => list.ParentWeb.Version.Family;
            public int TemplateId => list.ServerTemplate;
        }

        extension(SPFile file)
        {
            public string FileName => file.Name;
            public string SetValue(string internalName, string value) => file.SetFieldValue(internalName, value);
        }

        extension(SPContentType contentType)
        {
            /// <summary>The columns a reference template names on the content type: 032's content types hold no
            /// reference template, so none.</summary>
            public List<string> ReferenceTemplateColumnNames => new List<string>();
        }

        extension(SPWeb web)
        {
            /// <summary>The id the 2010 server service looks terms up under (the web's: 032 keeps no web application id).</summary>
            public Guid ApplicationGuid => web.ID;
        }

        extension(SPFileVersion version)
        {
            public SPFile GetFile() => version.File;
        }

        extension(SPFolder folder)
        {
            public string SetValue(string internalName, string value) => folder.SetFieldValue(internalName, value);
            public object GetItemFromReference(string query, ref RemoteObjectType type, SPViewScope viewScope) => folder.ItemExists(query, ref type, viewScope);
        }

        extension(SPListItem item)
        {
            /// <summary>Whether the item found by reference stands on the server (so its values can be set).</summary>
            public bool CanSetValue() => item.Exists;
            /// <summary>032's items of a list that holds no documents have no check-out: nothing to do.</summary>
            public void CheckOutItem() { }
            public Stream GetAttachmentContentStream(string attachmentUrl) => item._GetAttachment(attachmentUrl);
            /// <summary>The item's list as the run holds it.</summary>
            public IXPlicaList ListItemInfo => item.ContainingList;
        }

        extension(IXPlicaList list)
        {
            public int TemplateId => list.TemplateID;
        }

        public static SPFile AddItemFile(this IXPlicaList list, string fileName, string serverRelativeUrl, bool isNew) => list.UploadFile(fileName, serverRelativeUrl, isNew);
        /// <summary>Hands a request handler to the request manager, as _EndProcessing does.</summary>
        public static void CompleteRequest(this HttpRequestManager requestManager, RequestType requestType, object handler, bool usingResumedRequest) => requestManager._EndProcessing(requestType, handler, usingResumedRequest, string.Empty);
    }
}
#endif
