// The other half of App.Importing's MappingSet (missing from the first commit): the fields its constructor fills and
// its properties return (the library, its fields by source column, by mapping type, mapped, unmapped and system ones),
// and the two pairs its column and mapping queries select.
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using Export.Data;
using Pelvera.DocKIT.Controls;

namespace App.Importing
{
    public partial class MappingSet
    {
        private FileIdentity libraryIdentity;
        private ColumnMappingSettings columnMappingSettings;
        private Dictionary<CacheKey, string> itemLabels;
        private Dictionary<DataColumn, CacheKey> columnItems;
        private Dictionary<MappingColumns, CacheKey> textMappings, dateMappings, userMappings, numberMappings, choiceMappings, lookupMappings;
        private List<CacheKey> mappedItems, systemMetadataFields, unmappedItems;
        private Dictionary<string, CacheKey> itemsByName, itemsByAlias;
        private Dictionary<CacheKey, StringCollection> itemValueLists;
        private Dictionary<CacheKey, CacheKey> itemLinks;
        private CacheKey titleItem, secondaryItem, categoryItem;
    }

    /// <summary>A source column and the library field it matches.</summary>
    public class ColumnPair<TColumn, TField>
    {
        public readonly TColumn column;
        public readonly TField @field;

        public ColumnPair(TColumn column, TField field)
        {
            this.column = column;
            this.@field = field;
        }
    }

    /// <summary>A user mapping and the library field it targets.</summary>
    public class MappingPair<TMapping, TField>
    {
        public readonly TMapping mapping;
        public readonly TField @field;

        public MappingPair(TMapping mapping, TField field)
        {
            this.mapping = mapping;
            this.@field = field;
        }
    }
}
