// What 039's export option pages (App/Export/Ui) read on the task settings and no member holds: the id of the task's
// site, which the check-in options page offers as a macro value (empty where the task has none).
namespace Pelvera.XPlica.Exporting.Model
{
    public partial class TaskSettings
    {
        [System.Xml.Serialization.XmlIgnore]
        public string SiteId { get; set; } = string.Empty;
    }
}
