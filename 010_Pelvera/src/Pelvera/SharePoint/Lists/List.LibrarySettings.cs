// What the task's target library settings file records of a library and its fields (missing from the first commit),
// written from its caller TaskLibrariesManager.Add (the project file names the library TargetList and its field
// TargetField there; TaskRunner.ConstructorsAndPhases hands it each ListDetailsCache of the run): the library's title, URLs, id, default
// content type and that content type's fields, and of each field its id, its definition and whether the task maps a
// source value to it. Also whether the library publishes what is imported at once (TaskRunner.ReviewApprovalSettings
// picks its forced approval message by it). Over SharePoint's client library (in this build the stand-in in
// stubs/Microsoft.SharePoint.Client).
using System;
using System.Collections.Generic;
using System.Xml;
using Pelvera.Dockit.Importing.ProcessManagement;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Lists
{
    public partial class List
    {
        public string ListTitle => Name;

        /// <summary>The library's full URL.</summary>
        public string ListUrl => GetUrl();

        public Guid ListGuid => Id;

        /// <summary>The server-relative URL of the library's root folder.</summary>
        public string RootUrl => RootFolderServerRelativeUrl;

        /// <summary>The name of the library's default content type (null when it has none).</summary>
        public string ContentTypeName => DefaultContentType?.Name;

        /// <summary>The fields of the library's default content type, as the library's own fields (empty when it has no
        /// content type).</summary>
        public IList<ListField> ContentTypeFields
        {
            get
            {
                var contentTypeFields = new System.Collections.Generic.List<ListField>();
                SP.ContentType contentType = DefaultContentType;
                if (contentType == null)
                    return contentTypeFields;
                SP.FieldCollection fields = contentType.Fields;
                _list.Context.Load(fields);
                _list.Context.ExecuteQuery();
                foreach (SP.Field contentTypeField in fields)
                {
                    foreach (ListField listField in Fields)
                    {
                        if (listField.Id == contentTypeField.Id)
                        {
                            contentTypeFields.Add(listField);
                            break;
                        }
                    }
                }
                return contentTypeFields;
            }
        }

        /// <summary>The run's details of this library (ListDetailsCache sets it when it reads the library): the fields
        /// the task maps values to.</summary>
        internal ListDetailsCache DetailsCache { get; set; }

        /// <summary>Whether an imported file is published at once as a major version (the library keeps no drafts).</summary>
        public bool TitlePublished()
        {
            return !_list.EnableMinorVersions;
        }
    }

    public partial class ListField
    {
        public Guid Id => _field.Id;

        /// <summary>Whether the task maps a source value to the field (it is one of the valid fields of the run's details
        /// of its library).</summary>
        public bool IsMapped => _parentList?.DetailsCache != null && _parentList.DetailsCache.ValidFields.Contains(this);

        /// <summary>The field's definition (its schema XML).</summary>
        public XmlElement FieldElement()
        {
            var document = new XmlDocument();
            document.LoadXml(_field.SchemaXml);
            return document.DocumentElement;
        }
    }
}
