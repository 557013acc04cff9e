/*
 * Holds the existing-file and checked-out choices, a version-suppress flag, the check-in comment
 * option and text, and two attachment flags, all as XML attributes. Fields without initializers
 * start at false or at each enum's zero member, so Option starts as DontOverwrite and
 * UserCheckedOutAction as LeaveAsIs. ProceedAttachmentEvenIfAnyFailure is the only field that
 * starts true.
 */
using System.Xml.Serialization;
using Pelvera.DocKIT.Controls;
using Pelvera.Windows.Application.Text;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [XmlType(TypeName = "FileOptions",
         Namespace = "http://schemas.docs.example/DocKIT2010/fileoptions/")]
    public class FileOptions
    {
        /// <summary>
        /// XmlSerializer writes these enum attributes by member name, not by number, so renaming a
        /// member stops files saved with the old name from loading.
        /// </summary>
        public enum ExistingFileSettingsOptions
        {
            DontOverwrite = 0,

            Overwrite = 1,

            CreateNewVersion = 2
        }
        public enum CheckedOutUserOptions
        {
            LeaveAsIs = 0,

            Overwrite = 1,

            CheckIn = 2
        }

        [XmlAttribute]
        public ExistingFileSettingsOptions Option;

        [XmlAttribute]
        public CheckedOutUserOptions UserCheckedOutAction;

        [XmlAttribute]
        public bool VersionSuppressRequired;

        [XmlAttribute]
        public CheckInCommentOptions DefaultCheckInCommentOption;

        [XmlAttribute]
        public string CheckInComments= "";

        [XmlAttribute]
        public bool AddAttachmentRegardlessOfVersions;

        [XmlAttribute]
        public bool ProceedAttachmentEvenIfAnyFailure = true;
    }
}
