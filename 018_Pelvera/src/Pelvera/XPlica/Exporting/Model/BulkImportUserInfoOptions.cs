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
            SetToSystemAccount = ReplaceUserWithSystemAccount
        }
    }
}
