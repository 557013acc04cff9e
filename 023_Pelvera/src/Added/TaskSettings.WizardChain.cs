using System.Xml.Serialization;
using Pelvera.Dockit.AllList.Updating.Model;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    /// <summary>
    /// The names under which 022's other-version task wizard chain (TaskWizard/TaskWizardForm, DocKitTaskNavigation,
    /// SiteWizard/ItemUpdateView) reads the task: the factory, the action type and its setter, the item list and the
    /// target library.
    /// </summary>
    public partial class TaskSettings
    {
        /// <summary>TaskWizard/TaskWizardForm: opens the task as TaskSettingsFactory does.</summary>
        public static TaskSettings __n7c6805c69d6f2747d1d935f8(string taskName, string taskType)
        {
            return TaskSettingsFactory(taskName, taskType);
        }

        /// <summary>
        /// TaskWizard/TaskWizardForm(2): the hosts' Finish saves the task with Save(), which this model writes as
        /// Save(bool) (the other version's override of Save() is out: Model/TaskSettings.OtherVersion.cs); without it only the
        /// task's name and type were written.
        /// </summary>
        public override bool Save()
        {
            return Save(true);
        }

        /// <summary>TaskWizard/TaskWizardForm: sets the action type.</summary>
        public void SetActionType(BaseActionType actionType)
        {
            TaskAction = actionType;
        }

        /// <summary>SiteWizard/ItemUpdateView: the items to update or delete (its ContentTable).</summary>
        [XmlIgnore]
        public UpdateItemsDataFile ContentManager
        {
            get { return UpdateItems; }
        }

        /// <summary>SiteWizard/ItemUpdateView: the destination library.</summary>
        [XmlIgnore]
        public string TargetLibraryUrl
        {
            get { return GetTargetListUrl(); }
        }
    }
}
