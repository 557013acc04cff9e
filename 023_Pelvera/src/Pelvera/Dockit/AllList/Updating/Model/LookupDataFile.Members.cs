using System.Data;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    /// <summary>
    /// The names under which the wizard pages of 022 read the lookup file (those of the other version in
    /// LookupDataFile.cs): they stand for this class's own file, sheet and table.
    /// </summary>
    public partial class LookupDataFile
    {
        [XmlIgnore]
        public string FileName
        {
            get { return Lookupfile; }
            set { Lookupfile = value; }
        }

        [XmlIgnore]
        public string SheetName
        {
            get { return LookupfileSheetName; }
            set { LookupfileSheetName = value; }
        }

        [XmlIgnore]
        public DataTable ContentTable
        {
            get { return Table; }
            set { Table = value; }
        }

        public bool IsValidMetadataTable(string metadataFile, string sheetName, out long recordCount)
        {
            return ReadData(metadataFile, sheetName, out recordCount);
        }

        public bool IsValidMetadataTable(string metadataFile, string sheetName)
        {
            return ReadData(metadataFile, sheetName);
        }

        /// <summary>ReadData under the names of the metadata import and lookup pages.</summary>
        public bool LoadFromFile(string lookupFile, string sheetName, out long rowCount)
        {
            return ReadData(lookupFile, sheetName, out rowCount);
        }

        public bool ExtractMetadata(string lookupFile, string sheetName, out long rowCount)
        {
            return ReadData(lookupFile, sheetName, out rowCount);
        }

        public bool LoadLookupReader(string lookupFile, string sheetName, out long rowCount)
        {
            return ReadData(lookupFile, sheetName, out rowCount);
        }
    }
}
