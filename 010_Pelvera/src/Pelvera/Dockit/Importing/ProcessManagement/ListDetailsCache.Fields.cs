using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using Pelvera.SharePoint.Lists;
using Pelvera.DMS.Controls;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    // The fields of ListDetailsCache that its constructor fills and its properties hand out (the half of the class that
    // the first commit does not hold), typed from those uses.
    public partial class ListDetailsCache
    {
        List _library;

        // The library whose details these are; set by the constructor, it tells the library's fields which of them the
        // task maps (ListField.IsMapped, which TaskLibrariesManager records).
        List _list
        {
            get { return _library; }
            set
            {
                _library = value;
                if (value != null)
                    value.DetailsCache = this;
            }
        }
        Dictionary<DataColumn, ListField> _validExternalColumns;
        Dictionary<MappingColumns, ListField> _validSpecificColumns;
        Dictionary<MappingColumns, ListField> _validMetadataColumns;
        Dictionary<MappingColumns, ListField> _validFunctionlColumns;
        Dictionary<MappingColumns, ListField> _validFilePropertyColumns;
        List<ListField> _validColumns;
        Dictionary<ListField, StringCollection> _choiceFields;
        List<ListField> _skippedFields;
        Dictionary<ListField, ListField> _localCachingFields;
        List<ListField> _unMappedRequiredFields;
        ListField _contentTypeField;
        ListField _contentTypeIDField;
        ListField _managedKeywordsField;
    }
}
