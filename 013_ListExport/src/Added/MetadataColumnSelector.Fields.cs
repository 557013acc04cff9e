// The other half of ListExport.MetadataColumnSelector (missing from the first commit): the list it selects from,
// the selected columns in their order and the columns by name (null for a named column the list lacks).
using System.Collections.Generic;

namespace ListExport
{
    internal partial class MetadataColumnSelector
    {
        private __n9571a7e38acef1757c493517.ExportContext fo4tZ;
        private List<__n9571a7e38acef1757c493517.ColumnDefinition> uu;
        private Dictionary<string, __n9571a7e38acef1757c493517.ColumnDefinition> ut;
    }
}
