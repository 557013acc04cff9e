// Whether the list cache's structure step (columns and content types of the destination) let migration go on, as the
// main version's TaskRunnerCore .17 and .18 read it after PrepareExport. Missing from the first commit: the property
// stands only in another version's cache (ListDetailsCache.7, out of the build), over the flag that version's field
// creation clears on failure; carried over here onto the main cache (.4), whose flag starts true as that version's does.
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    partial class ListDetailsCache
    {
        private bool _canProceedMigration = true;

        /// <summary>True while the destination structure the migration needs stands (false once its creation failed).</summary>
        public bool IsSourceStructureCreated
        {
            get { return _canProceedMigration; }
            set { _canProceedMigration = value; }
        }
    }
}
