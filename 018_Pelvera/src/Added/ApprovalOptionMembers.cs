// The task's approval status option (035's Pelvera.XPlica.ContentApprovalStatusOptions, the type MetadataSettings
// holds) read as the status option and status of the migrator's other model (018's Model.ContentApprovalStatusOptions,
// XPlicaListManagement12.SPContentApprovalStatusType), as TaskRunnerCore.UpdateItems and .PersistSystemData take it. Missing from the first
// commit: those partials were written against a settings model whose option named the status itself.
using XPlicaOption = Pelvera.XPlica.ContentApprovalStatusOptions;
using StatusOption = Pelvera.XPlica.Exporting.Model.ContentApprovalStatusOptions;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace Pelvera.XPlica.Exporting
{
    internal static class ApprovalOptionMembers
    {
        /// <summary>The option as the status option of .PersistSystemData: not imported is None, from the source is the metadata
        /// file's column, the others take the status SharePoint gives.</summary>
        public static StatusOption ToStatusOption(this XPlicaOption option)
        {
            switch (option)
            {
                case XPlicaOption.DoNotImport: return StatusOption.None;
                case XPlicaOption.FromSource: return StatusOption.MetadataFileColumn;
                default: return StatusOption.SharePointColumn;
            }
        }

        /// <summary>The status an option sets by itself (.UpdateItems's default arm): not imported leaves the item pending, as
        /// .UpdateItems's DoNotImport arm does; the other options name no fixed status, so the item keeps the one the library
        /// gives it (NoStatus).</summary>
        public static SPContentApprovalStatusType ToApprovalStatus(this XPlicaOption option)
        {
            return option == XPlicaOption.DoNotImport ? SPContentApprovalStatusType.Pending : SPContentApprovalStatusType.NoStatus;
        }
    }
}
