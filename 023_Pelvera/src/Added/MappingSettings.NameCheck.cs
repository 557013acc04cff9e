// The duplicate-name check that 027's copy-template dialog (CopyTemplateDialog) calls on the column mapping store.
namespace Pelvera.DMS.Controls
{
    public partial class MappingSettings
    {
        /// <summary>True when a template of that name is saved; the online-template flag picks no other folder.</summary>
        public static bool IsTemplateExists(string templateName, bool isO365Template)
        {
            return !string.IsNullOrEmpty(templateName) && System.IO.File.Exists(GetTemplateFile(templateName));
        }
    }
}
