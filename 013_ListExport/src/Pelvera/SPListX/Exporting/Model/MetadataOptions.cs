using System;


using System.Xml.Serialization;

using System.Collections.Generic;



using System.Windows.Forms;



namespace Pelvera.SPListX.Exporting.Model

{
    /// <summary>
    /// Serialized as XML attributes under this namespace, so renaming a field or changing the
    /// namespace stops saved settings from loading.
    /// </summary>
    [XmlTypeAttribute("MetadataOptions", Namespace = "http://schemas.pelvera.com/SPListX/metadatasettings/")]

    public partial class MetadataOptions

    {

        [XmlAttributeAttribute]

        public int Metadata_ID = 0;



        [XmlAttributeAttribute]

        public bool AppendMetadataFile = false;



        [XmlAttributeAttribute]

        public bool ExportFieldDefinitionXmlFile = false;



        [XmlAttributeAttribute]

        public bool UseListPathForMetadata = false;



        [XmlAttributeAttribute]

        public bool LateMetadateFileCreation = false;



        [XmlAttributeAttribute]

        public bool CreateMetadataForEachFile = false;



        /// <summary>
        /// Stored by enum name, so renaming a member breaks files that already hold the old name.
        /// </summary>
        [XmlAttributeAttribute]

        public ExportMetadataType MetadataType = ExportMetadataType.Column;



        /// <summary>
        /// The list is written as a SharePointColumns element with one SharePointColumn child per
        /// entry; an empty list still gives an empty element.
        /// </summary>
        [XmlArrayAttribute("SharePointColumns")]

        [XmlArrayItemAttribute("SharePointColumn")]

        public List<String> MetadataColumns = new List<string>();



        [XmlAttributeAttribute]

        public String MetadataFileExportPath = "";



        [XmlAttributeAttribute]

        public String MetadataFileName = "";



        [XmlAttributeAttribute]

        public bool OverwriteMetadataFile = true;



        [XmlAttributeAttribute]

        public MetadataFileNameConventions MetadataFileNameMaskSelection = MetadataFileNameConventions.UseFileNameMask;



        [XmlAttributeAttribute]

        public String MetadataFileNameMask = "";



        [XmlAttributeAttribute]

        public bool UseDifferentPathForMetadata = true;



        [XmlAttributeAttribute]

        public MetadataFileType MetadataFileFormat = MetadataFileType.XLSX;



        [XmlAttributeAttribute]

        public ExportMetadataColumnsOptions ExportMetadataColumns = ExportMetadataColumnsOptions.ExportAllUserDefined;



        [XmlAttributeAttribute]

        public bool CreateMetadataFile = true;



        [XmlAttributeAttribute]

        public bool CreateUnavailableFolder = true;



        /// <summary>
        /// The item attribute sets no name, so each entry is written under the type's own element
        /// name.
        /// </summary>
        [XmlArrayItemAttribute]

        public List<MetadataFormats> MetadataCustomFormats = new List<MetadataFormats>();



        public enum ExportMetadataType

        {

            Column,

            View,

            // Metadata kinds of 014's exporter: per folder, and one metadata file per version file.
            Folderdata,

            MaintainEachVersionFiles,

            ColumnBased = Column,

            ViewBased = View,
            // 015's task report: the list's columns, a list view's columns.
            List = Column,
            ListView = View,
            // 015's activity report: a list view's columns.
            ViewColumns = View,

            Metadata = Column

        }



        public enum ExportMetadataColumnsOptions

        {

            DoNotExport,

            ExportAll,

            ExportAllUserDefined,

            ExportSelected,

            AllColumns = ExportAll,

            All = ExportAll,

            ExportAllColumns = ExportAll,

            ExportUserDefinedColumns = ExportAllUserDefined,

            AllUserDefinedColumns = ExportAllUserDefined,

            ExportAllUserDefinedColumns = ExportAllUserDefined,

            ExportSelectedColumns = ExportSelected,

            Specified = ExportSelected,

            // 014's names: None; non-hidden columns; custom and standard columns; columns named in
            // MetadataColumns; and every column by name (a kind of its own).
            None = DoNotExport,

            AllDefaultColumn = ExportAll,

            VisibleColumns = ExportAll,

            AllAvailableColumns = ExportAllUserDefined,

            CustomColumns = ExportAllUserDefined,

            CustomDefinedMetadataColumns = ExportSelected,

            SelectedColumns = ExportSelected,

            DefaultColumnsExceptPermission = 4,
            // 015's task report: writable columns only, the selected columns of the default or the browser view
            // (kinds of their own).
            IncludeWritableColumnsOnly = 5,
            SelectedColumnsInDefaultView = 6,
            SelectedColumnsInBrowserView = 7,
            // 015's wizard page resets the columns to this default (the field's initial value).
            ListFormsOnly = ExportAllUserDefined,
            // 015's column renaming: the renamed columns are picked from the selected ones.
            WithNewColumnNames = ExportSelected

        }



        /// <summary>
        /// XLSX and XLS share the value 3, so they cannot be told apart once loaded, and a saved
        /// value may come back under either name.
        /// </summary>
        public enum MetadataFileType

        {

            CSV = 1,

            MDB = 2,

            XLSX = 3,

            XLS = 3,

            XML = 4,

            XMLDTD = 5,

            TSV = 6,

            Tab = TSV,

            Csv = CSV,

            Mdb = MDB,

            Excel = XLSX,
            // 015's task report names the workbook kinds so.
            Excel2007 = XLSX,
            ExcelPre2007 = XLS,

            Xml = XML,

            // 015's metadata page reads this other version's Excel XML kind (shown as the XML option).
            Excel_XML = 7,

            // 015's other metadata page (MetadataExportPages/MetadataExportPage) offers an HTML file; no writer of this
            // engine has a case for it (Pelvera/SPListX/Exporting/ListExporter.TaskRun.cs:761, ListExporter.MetadataWriterSetup.cs:23): a run gets no metadata writer, hence no file.
            HTML = 8

        }



        /// <summary>
        /// Numbering starts at 1, so a default of zero matches no member; fields of this type need
        /// an explicit initial value.
        /// </summary>
        public enum MetadataFileNameConventions

        {

            Libraryname = 1,

            Site_Libraryname = 2,

            Libraryname_Timestamp = 3,

            Site_Libraryname_Timestamp = 4,

            AbsolutePath = 5,

            AbsolutePath_Timestamp = 6,

            UseFileNameMask = 7,

            UseFileNameMaskWithView = 8,

            Default = UseFileNameMaskWithView,

            NameOnly = UseFileNameMask,
            // 015's metadata page: Other is a mask of the user's own, None no selection; the page's
            // presets of the other version that have no convention here keep values of their own.
            Other = UseFileNameMask,
            None = 0,
            ListName = Libraryname,
            ListName_Timestamp = Libraryname_Timestamp,
            DocumentName = 9,
            SiteName = 10,
            ListName_DateTime = 11,
            Metadata = 12,

        }

    }

}
