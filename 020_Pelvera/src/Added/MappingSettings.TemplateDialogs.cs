// The template stores as 027's template dialogs (SaveTemplateDialog, CopyTemplateDialog) call them: CreateInstance
// and IsTemplateExists are the names the other version gives LoadTemplate/Load and TemplateExists.
namespace Pelvera.DocKIT.Controls
{
    public partial class MappingSettings
    {
        /// <summary>The saved template of that name, or a new one; the O365 flag chooses no other store here.</summary>
        public static MappingSettings CreateInstance(string templateName, bool isO365Template)
        {
            IsSavedExistingTemplate = templateName != "" && TemplateExists(templateName);
            return LoadTemplate(templateName);
        }

        public static bool IsTemplateExists(string templateName, bool isO365Template)
        {
            return TemplateExists(templateName);
        }

        // The names 027's destination-name dialog gives LoadTemplate and TemplateExists.
        public static MappingSettings GetDefaultFile(string templateName)
        {
            return LoadTemplate(templateName);
        }

        public static bool Exists(string templateName)
        {
            return TemplateExists(templateName);
        }

        // The name 027's DestinationNameForm gives LoadTemplate.
        public static MappingSettings Create(string templateName)
        {
            return LoadTemplate(templateName);
        }
    }

    public partial class PermissionsMappingSettings
    {
        public static PermissionsMappingSettings CreateInstance(string templateName, bool userMapping, bool domainMapping, bool isO365Template)
        {
            return Load(templateName, userMapping, domainMapping);
        }

        public static bool IsTemplateExists(string templateName, bool userMapping, bool domainMapping, bool isO365Template)
        {
            return TemplateExists(templateName, userMapping, domainMapping);
        }

        // The names 027's DestinationNameForm gives Load and TemplateExists.
        public static PermissionsMappingSettings Create(string templateName, bool userMapping, bool domainMapping)
        {
            return Load(templateName, userMapping, domainMapping);
        }

        public static bool Exists(string templateName, bool userMapping, bool domainMapping)
        {
            return TemplateExists(templateName, userMapping, domainMapping);
        }
    }
}

namespace Pelvera.DocKIT.Controls
{
    // The two settings 027's ImportConditionDialog gives its field list (designer and code): the name of the bound
    // items' member that holds each item's group, and the item shown highlighted.
    public partial class GroupingCombobox
    {
        public string GroupMember { get; set; }

        public int HighlightIndex { get; set; }
    }
}

namespace Pelvera.DocKIT
{
    // The metadata file that 027's dialogs read through the fetcher (BrowseFavouriteColumnsDialog, ShowMetadataForm):
    // the file and sheet they set, read a page at a time through the same OLE DB connection GetSheetNames uses.
    public static partial class FileInfoFetcher
    {
        private static System.Data.DataTable _extractedMetadataTable = new System.Data.DataTable();

        public static string MetadataFile { get; set; }

        public static string MetaddataSheetName { get; set; }

        /// <summary>The rows of the metadata file, set by IsValidMetadataTable.</summary>
        public static long TotalReordCount { get; private set; }

        /// <summary>The page last read by ReadMetadataFileAsPage (or IsValidMetadataTable).</summary>
        public static System.Data.DataTable ExtractedMetadataTable()
        {
            return _extractedMetadataTable;
        }

        /// <summary>Reads count rows of the metadata file from startIndex (0 is the first row after the header).</summary>
        public static void ReadMetadataFileAsPage(int startIndex, int count)
        {
            System.Data.DataTable table = new System.Data.DataTable();
            string sheetName = MetaddataSheetName ?? string.Empty;
            using (System.Data.OleDb.OleDbConnection connection = new System.Data.OleDb.OleDbConnection(GenerateConnectionString(MetadataFile, ref sheetName)))
            using (System.Data.OleDb.OleDbDataAdapter adapter = new System.Data.OleDb.OleDbDataAdapter("SELECT * FROM [" + sheetName + "]", connection))
            {
                adapter.Fill(startIndex, count, table);
            }
            _extractedMetadataTable = table;
        }

        /// <summary>True when the metadata file reads as a table with columns; counts its rows.</summary>
        public static bool IsValidMetadataTable()
        {
            System.Data.DataTable table = new System.Data.DataTable();
            string sheetName = MetaddataSheetName ?? string.Empty;
            using (System.Data.OleDb.OleDbConnection connection = new System.Data.OleDb.OleDbConnection(GenerateConnectionString(MetadataFile, ref sheetName)))
            using (System.Data.OleDb.OleDbDataAdapter adapter = new System.Data.OleDb.OleDbDataAdapter("SELECT * FROM [" + sheetName + "]", connection))
            {
                adapter.Fill(table);
            }
            _extractedMetadataTable = table;
            TotalReordCount = table.Rows.Count;
            return table.Columns.Count > 0;
        }

        /// <summary>The same check on the given file and sheet (027's LoadFromFileDialog), which become the fetcher's file.</summary>
        public static bool IsValidMetadataTable(string metadataFile, string sheetName, bool isMetadataFile)
        {
            MetadataFile = metadataFile;
            MetaddataSheetName = sheetName;
            return IsValidMetadataTable();
        }
    }
}

namespace DocumentTools
{
    // 027's ReimportFilterPage reads the navigator's wizard session as Wizard (ApplicationPath); it is set as Options.
    public abstract partial class WizardNavigator
    {
        public ITaskWizard Wizard
        {
            get { return Options; }
        }
    }
}

// The formula editor under the names 027's FunctionBuilder calls it by (its designer names the control RTBTextControl).
namespace ActivityViews
{
    public partial class FormulaEditor
    {
        /// <summary>PositionCaret: after a bare "=", else inside the last opening bracket.</summary>
        public void SetCursorPosition()
        {
            PositionCaret();
        }

        /// <summary>InsertFunction: "Name()" at the caret, the caret between the brackets.</summary>
        public void SetFunctionValue(string functionText)
        {
            InsertFunction(functionText);
        }
    }
}
