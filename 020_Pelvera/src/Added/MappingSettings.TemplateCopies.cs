// 027's ActivityExport.MetadataMappingForm (the other version of the mapping-templates window) loads, copies, saves and
// deletes the templates through these names: each is the settings model's member of the same work.
namespace Pelvera.DocKIT.Controls
{
    public partial class MappingSettings
    {
        public static MappingSettings GetMappingSettings(string templateName)
        {
            return LoadTemplate(templateName);
        }

        /// <summary>The copy of a template takes the new name; WriteMappingSettings then saves it under that name.</summary>
        public void SetMappingSetting(string templateName)
        {
            SetTemplateName(templateName);
        }

        public void WriteMappingSettings()
        {
            Save();
        }

        public void Persist()
        {
            Save();
        }

        /// <summary>The template's folder (its columns, settings and functions) is deleted.</summary>
        public void RemoveTemplateFolder(string templateName)
        {
            DeleteTemplate(templateName);
        }

        public bool Delete(string templateName)
        {
            return TemplateExists(templateName) && DeleteTemplate(templateName);
        }
    }

    public partial class PermissionsMappingSettings
    {
        public static PermissionsMappingSettings GetPermissionsMappingSettings(string templateName, bool userMapping, bool domainMapping)
        {
            return Load(templateName, userMapping, domainMapping);
        }

        public static PermissionsMappingSettings GetMappingSettings(string templateName, bool userMapping, bool domainMapping)
        {
            return Load(templateName, userMapping, domainMapping);
        }

        public void SetMappingSetting(string templateName)
        {
            SetTemplateName(templateName);
        }

        public void WriteMappingSettings(bool userMapping, bool domainMapping)
        {
            Save(userMapping, domainMapping);
        }

        public bool Delete(string templateName, bool userMapping, bool domainMapping)
        {
            return DeleteTemplate(templateName, userMapping, domainMapping);
        }

        public bool IsMapDependents()
        {
            return MapDependents;
        }
    }

    public partial class ColumnManagerSettings
    {
        public static ColumnManagerSettings Load()
        {
            return LoadOrCreate();
        }

        public void UpdateColumns()
        {
            Save();
        }
    }
}
