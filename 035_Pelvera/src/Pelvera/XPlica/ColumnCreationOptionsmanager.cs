using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica
{
    /// <summary>
    /// Settings for how source columns are created on the target, persisted as one XML file per
    /// template through the MappingBase file path.
    /// </summary>
    [Serializable]
    [XmlType("ColumnCreationOptionManager", Namespace = @"http://schemas.pelvera.com/XPlica2010/columnmapping/")]
    public partial class ColumnCreationOptionsmanager : MappingBase
    {
        public ColumnCreationOptionsmanager() :
            base("")
        {

        }
        public ColumnCreationOptionsmanager(string templateName)
            : base(templateName)
        {
           
        }

        public ColumnOptions columnOptions = new ColumnOptions();
        public ColumnOption columnOption = new ColumnOption();

        private bool? loadedIsO365Template;

        /// <summary>
        /// An empty name, or a template with no file yet, yields a fresh object carrying that name
        /// instead of reading from disk.
        /// </summary>
        public static ColumnCreationOptionsmanager CreateInstance(string templateName, bool isO365Template)
        {
            ColumnCreationOptionsmanager settings = null;

            if (templateName != "" && IsTemplateExists(templateName, isO365Template))
            {
                // Deserialization errors are not caught here, so a corrupt template file surfaces
                // to the caller.
                settings = XmlSerializationManager<ColumnCreationOptionsmanager>.Deserialize(MappingBase.GetColumnCreationOptionsSettingsFile(templateName, isO365Template));
            }
            else
            {
                settings = new ColumnCreationOptionsmanager(templateName);
            }
            if (settings != null)
                settings.loadedIsO365Template = isO365Template;
            return settings;
        }

        /// <summary>
        /// Writes to ColumnCreationOptionsSettingsFile from the base, which is resolved from the
        /// template name passed at construction.
        /// </summary>
        public void Save()
        {
            if (loadedIsO365Template.HasValue)
                TaskManagerBase.IsO365Template = loadedIsO365Template.Value;
            XmlSerializationManager<ColumnCreationOptionsmanager>.Serialize(this, ColumnCreationOptionsSettingsFile);
        }

        /// <summary>
        /// Returns false both when the template file is absent and when deletion throws; only the
        /// throwing case is logged.
        /// </summary>
        public bool DeleteTemplate(string templateName, bool isO365Template)
        {
            bool val = false;
            try
            {
                if (IsTemplateExists(templateName, isO365Template))
                {
                    File.Delete(MappingBase.GetColumnCreationOptionsSettingsFile(templateName, isO365Template));
                    val = true;
                }
            }
            catch (Exception exception)
            {
                val = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MappingSettings", "DeleteTemplateName", templateName, exception.Message);
            }
            return val;
        }

        public static bool IsTemplateExists(string templateName, bool isO365Template)
        {
            return File.Exists(MappingBase.GetColumnCreationOptionsSettingsFile(templateName, isO365Template));
        }
    }

    /// <summary>
    /// Holds the list of per-column options; the XML names the array ColumnOptions and each item
    /// ColumnOption, the reverse of the class names.
    /// </summary>
    [XmlType("ColumnOption", Namespace = @"http://schemas.pelvera.com/XPlica2010/columnmapping/")]
    public class ColumnOption
    {
        public ColumnOption()
        {

        }
        [XmlArrayItem("ColumnOption")]
        [XmlArray("ColumnOptions")]
        public List<ColumnOptions> columns = new List<ColumnOptions>();

    }

    /// <summary>
    /// One source column's creation choice; unused target fields are always set to empty strings so
    /// every attribute serializes.
    /// </summary>
    [XmlType("ColumnOptions", Namespace = @"http://schemas.pelvera.com/XPlica2010/columnmapping/")]
    public class ColumnOptions
    {
        [XmlAttribute]
        public string SourceListUrl = String.Empty;

        [XmlAttribute]
        public string sourceColumn = String.Empty;

        [XmlAttribute]
        public string sourceType = String.Empty;

        [XmlAttribute]
        public string TargetValue = String.Empty;

        [XmlAttribute]
        public string TargetLookupList = String.Empty;

        [XmlAttribute]
        public string TargetTermStoreName = String.Empty;

        [XmlAttribute]
        public string TargetTermGroup = String.Empty;

        [XmlAttribute]
        public string TargetExternalContentType = String.Empty;

        public ColumnOptions()
        {
            this.SourceListUrl = "";
            this.sourceColumn = "";
            this.sourceType = "";
            this.TargetValue = "";
            this.TargetLookupList = "";
            this.TargetExternalContentType = "";
            this.TargetTermGroup = "";
            this.TargetTermStoreName = "";
        }
        /// <summary>
        /// Overload for managed metadata columns: term store and group are kept, lookup list and
        /// external content type are blanked.
        /// </summary>
        public ColumnOptions(string sourceList, string sourceColumn, string sourcetype,string termstoreName, string termGroup,  string targetValue)
        {
            this.SourceListUrl = sourceList;
            this.sourceColumn = sourceColumn;
            this.sourceType = sourcetype;
            this.TargetValue = targetValue;
            this.TargetLookupList = "";
            this.TargetExternalContentType = "";
            this.TargetTermGroup = termGroup;
            this.TargetTermStoreName = termstoreName;
        }
        /// <summary>
        /// Overload for lookup columns: only the lookup list is kept among the target extras.
        /// </summary>
        public ColumnOptions(string sourceList, string sourceColumn, string sourcetype, string targetValue, string lookupList)
        {
            this.SourceListUrl = sourceList;
            this.sourceColumn = sourceColumn;
            this.sourceType = sourcetype;
            this.TargetValue = targetValue;
            this.TargetLookupList = lookupList;
            this.TargetExternalContentType = "";
            this.TargetTermGroup = "";
            this.TargetTermStoreName = "";
        }
        /// <summary>
        /// Overload for external content type columns; the bool only tells this signature apart
        /// from the lookup overload and its value is never read.
        /// </summary>
        public ColumnOptions(string sourceList, string sourceColumn, string sourcetype, string targetValue, string targetContentType,bool type)
        {
            this.SourceListUrl = sourceList;
            this.sourceColumn = sourceColumn;
            this.sourceType = sourcetype;
            this.TargetValue = targetValue;
            this.TargetLookupList = "";
            this.TargetExternalContentType = targetContentType;
            this.TargetTermGroup = "";
            this.TargetTermStoreName = "";
        }
    }
}
