/*
 * Persists one named template's list-template pairs as XML in the list-creation-options folder.
 * The folder is picked through the global TaskManagerBase.IsO365Template flag. CreateInstance
 * loads an existing file or builds an empty manager, and remembers the requested kind so Save can
 * restore the flag before it computes the path. DeleteTemplate and IsTemplateExists work from a
 * name and kind alone. MappedListTemplates and TemplatePair form the serialized tree of
 * source/target pairs.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using Pelvera.Windows.Application.Logging;

namespace Pelvera.XPlica
{
    [Serializable]
    [XmlType("ListTemplateOptionsManager", Namespace = "http://schemas.pelvera.example/XPlica2010/listcreationtemplates/")]
    public partial class ListTemplateOptionsManager : MappingBase
    {
        /// <summary>
        /// Marked XmlIgnore, so this working pair is never saved. Only Templates is written.
        /// </summary>
        [XmlIgnore]
        public TemplatePair TemplatePair = new TemplatePair();
        public MappedListTemplates Templates = new MappedListTemplates();

        /// <summary>
        /// Stays null for an instance built directly by a constructor. In that case Save uses the
        /// flag as it currently stands.
        /// </summary>
        private bool? loadedIsO365Template;

        public ListTemplateOptionsManager()
            : base("")
        {
        }

        public ListTemplateOptionsManager(string templateName)
            : base(templateName)
        {
        }

        /// <summary>
        /// An empty name skips the file lookup and yields an unsaved manager with that name. Each
        /// path lookup also sets the global flag to isO365Template. If deserialization yields null,
        /// null is returned.
        /// </summary>
        public static ListTemplateOptionsManager CreateInstance(string templateName, bool isO365Template)
        {
            ListTemplateOptionsManager manager = null;
            if (templateName != "" && IsTemplateExists(templateName, isO365Template))
                manager = XmlSerializationManager<ListTemplateOptionsManager>.Deserialize(GetListCreationOptionsSettingsFile(templateName, isO365Template));
            else
                manager = new ListTemplateOptionsManager(templateName);
            if (manager != null)
                manager.loadedIsO365Template = isO365Template;
            return manager;
        }

        /// <summary>
        /// Writes to the folder of the kind given to CreateInstance; otherwise to the folder selected
        /// by the current TaskManagerBase.IsO365Template, which the last static getter may have changed.
        /// </summary>
        public void Save()
        {
            if (loadedIsO365Template.HasValue)
                TaskManagerBase.IsO365Template = loadedIsO365Template.Value;
            // The path property creates the Templates and list-creation folders before returning,
            // so the serializer writes into an existing directory.
            XmlSerializationManager<ListTemplateOptionsManager>.Serialize(this, ListCreationOptionsSettingsFile);
        }

        /// <summary>
        /// Works from its parameters, not this instance's TemplateName. Returns false when the file
        /// is absent or the delete throws; the exception is logged with the template name and is
        /// not rethrown. The global flag is left set to isO365Template.
        /// </summary>
        public bool DeleteTemplate(string templateName, bool isO365Template)
        {
            bool isDeleted = false;
            try
            {
                if (IsTemplateExists(templateName, isO365Template))
                {
                    File.Delete(GetListCreationOptionsSettingsFile(templateName, isO365Template));
                    isDeleted = true;
                }
            }
            catch (Exception ex)
            {
                isDeleted = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ListTemplateOptionsManager", "DeleteTemplateName", new object[] { templateName, ex.Message });
            }
            return isDeleted;
        }

        public static bool IsTemplateExists(string templateName, bool isO365Template)
        {
            return File.Exists(GetListCreationOptionsSettingsFile(templateName, isO365Template));
        }
    }

    [XmlType("MappedListTemplates", Namespace = "http://schemas.pelvera.example/XPlica2010/listcreationtemplates/")]
    public class MappedListTemplates
    {
        /// <summary>
        /// Serialized as a MappedListTemplates element holding one TemplatePair child per pair.
        /// </summary>
        [XmlArray("MappedListTemplates")]
        [XmlArrayItem("TemplatePair")]
        public List<TemplatePair> MappedTemplates = new List<TemplatePair>();

        public MappedListTemplates()
        {
        }
    }

    [XmlType("TemplatePair", Namespace = "http://schemas.pelvera.example/XPlica2010/listcreationtemplates/")]
    public class TemplatePair
    {
        /// <summary>
        /// Both names are written as XML attributes. The parameterless constructor, which the
        /// serializer needs, sets them to empty strings.
        /// </summary>
        [XmlAttribute]
        public string SourceListTemplate = string.Empty;
        [XmlAttribute]
        public string TargetListTemplate = string.Empty;

        public TemplatePair()
        {
            SourceListTemplate = "";
            TargetListTemplate = "";
        }

        public TemplatePair(string sourceList, string targetTemplate)
        {
            SourceListTemplate = sourceList;
            TargetListTemplate = targetTemplate;
        }
    }
}
