// The mapping template store as 027's page-set mapping page (App/Credentials/ImportMappingPage) opens a template
// (Open = LoadTemplate) and reads its function rows (GetMappingData = LoadData).
namespace Pelvera.DocKIT.Controls
{
    public partial class MappingSettings
    {
        public static MappingSettings Open(string templateName)
        {
            return LoadTemplate(templateName);
        }

        public System.Data.DataSet GetMappingData()
        {
            return LoadData();
        }
    }
}
