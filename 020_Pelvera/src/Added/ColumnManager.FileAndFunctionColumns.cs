// What 027's mapping wizard (MappingWizard.SetValueForm; its MappingWizardForm and Wizard/Pages/ColumnMappingPage read
// the same) keeps in the column manager settings beside the stored columns: the file property columns and the function
// columns (formulas) the user adds as mapping sources, saved with the other columns; and the names it gives LoadOrCreate
// and Save.
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Controls
{
    public partial class ColumnManager
    {
        [XmlArray("StoredFilePropertyColumns"), XmlArrayItem("FilePropertyColumns")]
        public List<string> FilePropertyColumns = new List<string>();
        [XmlArray("StoredFunctionColumns"), XmlArrayItem("FunctionColumns")]
        public List<string> FunctionColumns = new List<string>();
    }

    public partial class ColumnManagerSettings
    {
        public static ColumnManagerSettings __n7c6805c69d6f2747d1d935f8()
        {
            return LoadOrCreate();
        }

        public void Persist()
        {
            Save();
        }
    }
}
