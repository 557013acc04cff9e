// 027's MappingWizard.MappingWizardForm (the other version's mapping-templates window) reads and writes the templates
// through these names: load (GetInstance, GetItem), save (AddPolicytoInstance), delete (DeleteInstance,
// RemoveFromInstanceNames), rename (SetTemplateName), the permission templates' map-dependents flag.
namespace Pelvera.DocKIT
{
    public partial class MappingBase
    {
        public void SetTemplateName(string templateName)
        {
            TemplateName = templateName;
        }

        public void SetMapDependents(bool value)
        {
            MapDependents = value;
        }
    }
}

namespace Pelvera.DocKIT.Controls
{
    public partial class MappingSettings
    {
        public static MappingSettings GetInstance(string templateName)
        {
            return LoadTemplate(templateName);
        }

        public static MappingSettings GetItem(string templateName)
        {
            return LoadTemplate(templateName);
        }

        public void AddPolicytoInstance()
        {
            Save();
        }

        public bool DeleteInstance(string templateName)
        {
            return DeleteTemplate(templateName);
        }

        public bool RemoveFromInstanceNames(string templateName)
        {
            return TemplateExists(templateName) && DeleteTemplate(templateName);
        }

        /// <summary>The form lets go of the template it edited: its columns and settings start anew.</summary>
        public void DisposeController()
        {
            ColumnMapping = new ColumnMapping();
            MetadataSettings = new MetadataSettings();
        }
    }

    public partial class MappingColumns
    {
        public string DestinationField
        {
            get { return Destination; }
            set { Destination = value; }
        }
    }

    public partial class PermissionsMappingSettings
    {
        public static PermissionsMappingSettings GetInstance(string templateName, bool userMapping, bool domainMapping)
        {
            return Load(templateName, userMapping, domainMapping);
        }

        public static PermissionsMappingSettings GetItem(string templateName, bool userMapping, bool domainMapping)
        {
            return Load(templateName, userMapping, domainMapping);
        }

        public void AddPolicytoInstance(bool userMapping, bool domainMapping)
        {
            Save(userMapping, domainMapping);
        }

        public bool RemoveFromInstanceNames(string templateName, bool userMapping, bool domainMapping)
        {
            return DeleteTemplate(templateName, userMapping, domainMapping);
        }

        public bool CheckDependents()
        {
            return MapDependents;
        }
    }
}

namespace Pelvera.DocKIT.Controls
{
    public partial class ColumnManagerSettings
    {
        /// <summary>The mapping wizard's column lists were edited: they are saved.</summary>
        public void ApplyColumnChanges()
        {
            Save();
        }
    }
}
