using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.Model
{
    [XmlType("BulkImportUserInfoOptions", Namespace = "http://schemas.pelvera.com/xplica2010/BulkMigration/")]
    public class BulkImportUserInfoOptions
    {
        /// <summary>
        /// All user info is imported unless a saved file sets another member.
        /// </summary>
        [XmlAttribute]
        public UserInfoOptions option = BulkImportUserInfoOptions.UserInfoOptions.ImportAll;

        public enum UserInfoOptions
        {
            ImportAll = 0,
            ReplaceUserWithSystemAccount = 1,
            None=2,
            // The names that the bulk user information page uses.
            KeepSourceUserInformation = ImportAll,
            SetToSystemAccount = ReplaceUserWithSystemAccount,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            Import = ImportAll,
            Ignore = None,
            Overwrite = 3,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            MigrateNewUsers_UpdateExistingUsers = ImportAll,
            UpdateExistingUsers = Overwrite,
            MigrateNewUsers = 4
        }
    }
}
