// What 039's task report builder (ActivityLogExport.TaskReportBuilder) calls on the list template mappings under another
// version's name: the template of that name (saved or new).
namespace Pelvera.XPlica
{
    public partial class ListTemplateOptionsManager
    {
        public static ListTemplateOptionsManager __n7c6805c69d6f2747d1d935f8(string templateName) { return CreateInstance(templateName, false); }
    }
}
