/*
 * Base class for the template settings types. It holds the template name and the MapDependents
 * flag, both serialized as XML attributes, and builds the path of each kind of settings file.
 * Instance path properties use this object's TemplateName and create the Templates folder and the
 * kind's folder before returning. The static Get…SettingsFile methods take a name and kind, set
 * the global TaskManagerBase.IsO365Template to that kind and return the path without creating
 * folders. Because they change that shared flag, later path reads follow the last kind assigned.
 */
using System;
using System.IO;
using System.Xml.Serialization;

namespace Pelvera.XPlica
{
    [Serializable]
    [XmlType("MappingBase")]
    public partial class MappingBase
    {
        /// <summary>
        /// Private fields are not serialized. Their values are persisted through the public
        /// properties below.
        /// </summary>
        [XmlIgnore]
        private string _templateName;
        [XmlIgnore]
        private bool _mapDependents;

        /// <summary>
        /// Also forms the file name. Example: "Finance" gives "&lt;folder&gt;\Finance.xml"; an
        /// empty name gives "&lt;folder&gt;\.xml".
        /// </summary>
        [XmlAttribute]
        public string TemplateName
        {
            get
            {
                return _templateName;
            }
            set
            {
                _templateName = value;
            }
        }

        [XmlAttribute]
        public bool MapDependents
        {
            get
            {
                return _mapDependents;
            }
            set
            {
                _mapDependents = value;
            }
        }

        /// <summary>
        /// Sets only the name; MapDependents stays false until assigned.
        /// </summary>
        public MappingBase(string templateName)
        {
            _templateName = templateName;
        }

        /// <summary>
        /// Builds ConfigFolderPath plus "\Templates". The existence check just avoids a
        /// CreateDirectory call that would otherwise do nothing.
        /// </summary>
        private static void EnsureTemplatesFolder()
        {
            string templatesFolder = TaskManagerBase.ConfigFolderPath + "\\Templates";
            if (!Directory.Exists(templatesFolder))
                Directory.CreateDirectory(templatesFolder);
        }

        /// <summary>
        /// Creates the Templates folder and the user-mapping folder, including any missing parents,
        /// then appends TemplateName. This path and the domain path use an upper-case ".XML"; the
        /// others use ".xml".
        /// </summary>
        [XmlIgnore]
        public string UsersMappingSettingsFile
        {
            get
            {
                EnsureTemplatesFolder();
                Directory.CreateDirectory(TaskManagerBase.UserMappingFolderpath);
                return TaskManagerBase.UserMappingFolderpath + "\\" + TemplateName + ".XML";
            }
        }

        [XmlIgnore]
        public string DomainMappingSettingsFile
        {
            get
            {
                EnsureTemplatesFolder();
                Directory.CreateDirectory(TaskManagerBase.DomainMappingFolderPath);
                return TaskManagerBase.DomainMappingFolderPath + "\\" + TemplateName + ".XML";
            }
        }

        [XmlIgnore]
        public string ColumnMappingSettingsFile
        {
            get
            {
                EnsureTemplatesFolder();
                Directory.CreateDirectory(TaskManagerBase.ColumnMappingFolderPath);
                return TaskManagerBase.ColumnMappingFolderPath + "\\" + TemplateName + ".xml";
            }
        }

        [XmlIgnore]
        public string ColumnCreationOptionsSettingsFile
        {
            get
            {
                EnsureTemplatesFolder();
                Directory.CreateDirectory(TaskManagerBase.ColumnCreationOptionsFolderPath);
                return TaskManagerBase.ColumnCreationOptionsFolderPath + "\\" + TemplateName + ".xml";
            }
        }

        [XmlIgnore]
        public string ListCreationOptionsSettingsFile
        {
            get
            {
                EnsureTemplatesFolder();
                Directory.CreateDirectory(TaskManagerBase.ListCreationOptionFolderPath);
                return TaskManagerBase.ListCreationOptionFolderPath + "\\" + TemplateName + ".xml";
            }
        }

        [XmlIgnore]
        public string PermissionMappingSettingsFile
        {
            get
            {
                EnsureTemplatesFolder();
                Directory.CreateDirectory(TaskManagerBase.PermissionMappingFolderPath);
                return TaskManagerBase.PermissionMappingFolderPath + "\\" + TemplateName + ".xml";
            }
        }

        /// <summary>
        /// Each static getter assigns the global flag before reading the folder path. The flag
        /// stays set for any later lookup, and no folder is created here.
        /// </summary>
        public static string GetUsersMappingSettingsFile(string templateName, bool isO365Template)
        {
            TaskManagerBase.IsO365Template = isO365Template;
            return TaskManagerBase.UserMappingFolderpath + "\\" + templateName + ".XML";
        }

        public static string GetDomainMappingSettingsFile(string templateName, bool isO365Template)
        {
            TaskManagerBase.IsO365Template = isO365Template;
            return TaskManagerBase.DomainMappingFolderPath + "\\" + templateName + ".XML";
        }

        public static string GetColumnMappingSettingsFile(string templateName, bool isO365Template)
        {
            TaskManagerBase.IsO365Template = isO365Template;
            return TaskManagerBase.ColumnMappingFolderPath + "\\" + templateName + ".xml";
        }

        public static string GetColumnCreationOptionsSettingsFile(string templateName, bool isO365Template)
        {
            TaskManagerBase.IsO365Template = isO365Template;
            return TaskManagerBase.ColumnCreationOptionsFolderPath + "\\" + templateName + ".xml";
        }

        public static string GetListCreationOptionsSettingsFile(string templateName, bool isO365Template)
        {
            TaskManagerBase.IsO365Template = isO365Template;
            return TaskManagerBase.ListCreationOptionFolderPath + "\\" + templateName + ".xml";
        }

        public static string GetPermissionMappingSettingsFile(string templateName, bool isO365Template)
        {
            TaskManagerBase.IsO365Template = isO365Template;
            return TaskManagerBase.PermissionMappingFolderPath + "\\" + templateName + ".xml";
        }
    }
}
