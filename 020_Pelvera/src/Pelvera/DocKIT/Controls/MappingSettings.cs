#region Import Directives

using System;
using System.Xml.Serialization;
using System.Xml;
using System.IO;
using System.Data;
using DocumentTools;

using Pelvera.Windows.Application.Logging;
using System.Collections.Generic;

#endregion

namespace Pelvera.DocKIT.Controls
{
    [Serializable]
    [XmlType("MappingSettings", Namespace = @"http://schemas.product.example/DocKIT2010/mappingsettings/")]
    public partial class MappingSettings : MappingBase
    {
        [XmlIgnore]
        public MappingColumns MappingColumns = new MappingColumns();

        [XmlElement]
        public ColumnMapping ColumnMapping = new ColumnMapping();

        [XmlElement]
        public MetadataSettings MetadataSettings = new MetadataSettings();

        public MappingSettings()
            : base("")
        { }

        internal MappingSettings(string templateName)
            : base(templateName)
        {
        }

        #region Methods

        /// <summary>
        /// Creates Or Loads A Profile Wth Specified Name
        /// </summary>
        /// <param name="templateName">A Unique Profile Name.</param>
        /// <returns><typeparamref name="MappingSettings"/></returns>
        public static MappingSettings LoadTemplate(string templateName)
        {
            MappingSettings mappingSettings;

            // A blank name or a missing template folder yields a new, unsaved settings object
            // carrying that name, so a caller cannot tell a loaded template from a fresh one by
            // the result alone.
            if ((templateName != "") && TemplateExists(templateName))
            {
                mappingSettings = Pelvera.Windows.Application.Data.XmlSerializationManager<MappingSettings>.Deserialize(MappingBase.GetTemplateFile(templateName));
            }
            else
            {
                mappingSettings = new MappingSettings(templateName);
            }
            return mappingSettings;
        }

        /// <summary>
        /// Saves Mapping Settings.
        /// </summary>
        /// <param name="dataSet">DataSet To Be Save.</param>
        public void SaveData(DataSet dataSet)
        {
            // Accepting changes first makes WriteXml write the current values as plain data,
            // without pending row states.
            dataSet.AcceptChanges();

            XmlTextWriter xtw = null;

            try
            {
                // The function file is overwritten as UTF-16; if the template folder does not
                // exist the writer throws and the error is only logged.
                xtw = new XmlTextWriter(MappingBase.GetFunctionFile(TemplateName), System.Text.Encoding.Unicode);

                dataSet.WriteXml(xtw);
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MappingSettings", "SaveFunction", ex.Message);
            }
            finally
            {
                if (xtw != null)
                {
                    xtw.Flush();
                    xtw.Close(); xtw = null;
                }
            }
        }

        /// <summary>
        /// Gets Mapping Settings.
        /// </summary>
        /// <returns><typeparamref name="DataSet"/></returns>
        public DataSet LoadData()
        {
            DataSet dataSet = new DataSet();

            // A blank template name or absent function file returns an empty DataSet rather than
            // null.
            if (!string.IsNullOrEmpty(TemplateName) && File.Exists(MappingBase.GetFunctionFile(TemplateName)))
            {
                dataSet.ReadXml(MappingBase.GetFunctionFile(TemplateName));
            }

            return dataSet;
        }

        /// <summary>
        /// Saves Column Mapping.
        /// </summary>
        public void Save()
        {
            Pelvera.Windows.Application.Data.XmlSerializationManager<MappingSettings>.Serialize(this, MappingSettingsFile);
        }

        /// <summary>
        /// Deletes Mapping Profile With Specified Profile.
        /// </summary>
        /// <param name="templateName">Unique Profile Name.</param>
        /// <returns>Boolean.</returns>
        public bool DeleteTemplate(string templateName)
        {
            bool deleted = false;

            try
            {
                if (TemplateExists(templateName))
                {
                    // The whole template folder is deleted recursively, taking the function file
                    // and any other files in it.
                    Directory.Delete(Path.Combine(AppStorage.DataFolderPath + "\\ColumnMappingTemplates", templateName), true);
                    deleted = true;
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MappingBase", "DeleteTemplateName", new object[] { templateName, ex.Message });
            }

            return deleted;
        }

        /// <summary>
        /// Deletes The Function File Of The Specified Template.
        /// </summary>
        /// <param name="templateName">Unique Profile Name.</param>
        public void DeleteFunction(string templateName)
        {
            try
            {
                if (FunctionExists(templateName))
                {
                    File.Delete(Path.Combine(AppStorage.DataFolderPath + "\\ColumnMappingTemplates", templateName + "\\function.XML"));
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MappingBase", "DeleteFunction", new object[] { templateName, ex.Message });
            }
        }

        /// <summary>
        /// Returns True If The Specified Template Folder Exists.
        /// </summary>
        /// <param name="templateName">Unique Profile Name.</param>
        /// <returns>Boolean.</returns>
        public static bool TemplateExists(string templateName)
        {
            return Directory.Exists(MappingBase.GetTemplateFolder(templateName));
        }

        /// <summary>
        /// Returns True If The Function File Of The Specified Template Exists.
        /// </summary>
        /// <param name="templateName">Unique Profile Name.</param>
        /// <returns>Boolean.</returns>
        public static bool FunctionExists(string templateName)
        {
            return File.Exists(MappingBase.GetFunctionFile(templateName));
        }
        #endregion
    }

    /// <summary>
    /// Represents A Class For Column Mapping.
    /// </summary>
    [XmlType("ColumnMapping", Namespace = @"http://schemas.product.example/DocKIT2010/columnmapping/")]
    public class ColumnMapping
    {
        [XmlAttribute]
        private DataTable m_MappingTable;

        /// <summary>
        /// Gets Or Sets Mapping Columns.
        /// </summary>
        [XmlArrayItem("MappingColumn"), XmlArray("MappingColumns")]
        public List<MappingColumns> Columns = new List<MappingColumns>();


        #region Constructor(s)
        internal ColumnMapping()
        {
            m_MappingTable = new DataTable("MappingTable");
            m_MappingTable.Columns.Add(new DataColumn("SNo", typeof(double), "", MappingType.Hidden));
            m_MappingTable.Columns.Add(new DataColumn("Destination", typeof(string)));
            m_MappingTable.Columns.Add(new DataColumn("Type", typeof(string)));
            m_MappingTable.Columns.Add(new DataColumn("Source", typeof(string)));
            m_MappingTable.Columns.Add(new DataColumn("Default", typeof(string)));

            // Destination alone is the key, so adding a second mapping for the same destination
            // throws a constraint exception.
            m_MappingTable.PrimaryKey = new DataColumn[] { m_MappingTable.Columns["Destination"] };

            // SNo numbers rows as they are added and is hidden from XML output, so it is not
            // persisted.
            m_MappingTable.Columns["SNo"].AutoIncrement = true;
        }
        #endregion

        /// <summary>
        /// Gets Or Sets Mapping Table.
        /// </summary>
        [XmlIgnore]
        public DataTable MappingTable
        {
            get { return m_MappingTable; }
            set { m_MappingTable = value; }
        }

        /// <summary>
        /// Adds A New Mapping Column.
        /// </summary>
        /// <param name="type">Column Type.</param>
        /// <param name="source">Source Column.</param>
        /// <param name="defaultValue">Default Value.</param>
        /// <param name="destination">Existing Destination Column.</param>
        public void AddMapping(string type, string source, string defaultValue, string destination)
        {
            DataRow row = m_MappingTable.NewRow();
            row["Type"] = type;
            row["Source"] = source;
            row["Destination"] = destination;
            row["Default"] = defaultValue;
            m_MappingTable.Rows.Add(row);
        }

        /// <summary>
        /// Removes The Specified Mapped Column.
        /// </summary>
        /// <param name="existingColumn">Existing Destination Column In SharePoint</param>
        /// <param name="type">Column Type.</param>
        public void RemoveMapping(string existingColumn, string type)
        {
            // Destination alone is the key, so the row is found by the existing column only.
            DataRow foundRow = m_MappingTable.Rows.Find(existingColumn);

            if (foundRow != null)
            {
                // Delete only marks an added-then-accepted row as deleted; a row never accepted is
                // removed at once.
                foundRow.Delete();
            }
        }
    }

    /// <summary>
    /// Represent A Column Mapping.
    /// </summary>
    [XmlType("MappingColumns", Namespace = @"http://schemas.product.example/DocKIT2010/MappingColumns/")]
    public partial class MappingColumns
    {
        public MappingColumns()
        {
            Destination = "";
            type = "";
            Source = "";
            DefaultValue = "";
        }

        public MappingColumns(string destination, string type, string sourceColumn, string defaultValue)
        {
            this.Destination = destination;
            this.type = type;
            this.Source = sourceColumn;
            this.DefaultValue = defaultValue;
        }

        /// <summary>
        /// Gets Or Sest Destination Column Mapping Type.
        /// </summary>
        [XmlAttribute()]
        public AlternatevlaueType DefaultType;

        /// <summary>
        /// Gets Or Sets Destination Column.
        /// </summary>
        [XmlAttribute()]
        public string Destination = "";

        [XmlAttribute()]
        public string dataType = "";

        /// <summary>
        /// Gets Or Sets Mapping Type.
        /// </summary>
        [XmlAttribute()]
        public string type = "";

        /// <summary>
        /// Gets Or Sets Source Column.
        /// </summary>
        [XmlAttribute()]
        public string Source = "";

        /// <summary>
        /// Gets oR Sets Default Value.
        /// </summary>
        [XmlAttribute()]
        public string DefaultValue = "";
    }
}
