/*
 * Static predicates and projections for ImportTask, used as filters and selectors over field
 * details, site/depth pairs, files and directories. Most file and directory tests apply one rule:
 * reject any entry that carries the System attribute, and require a non-null Directory or Parent.
 * The length getters and pass-through helpers return their input or FileInfo.Length unchanged.
 */
using System;
using System.Collections.Generic;
using System.IO;

namespace DocumentImport
{
    public partial class ImportTask
    {
        /// <summary>
        /// Passes only when IsVisible compares equal to true and Name is neither null nor empty, so
        /// a visible field with an empty name is rejected.
        /// </summary>
        private static bool HasVisibleName(FieldDetail fieldDetail)
        {
            return fieldDetail.IsVisible == true && !string.IsNullOrEmpty(fieldDetail.Name);
        }

        /// <summary>
        /// Name is the only test, so a hidden field with a name still passes; IsNamedDetail below
        /// applies exactly the same check.
        /// </summary>
        private static bool IsNamedField(FieldDetail fieldDetails)
        {
            return !string.IsNullOrEmpty(fieldDetails.Name);
        }

        private static bool IsNamedDetail(FieldDetail fieldDetails)
        {
            return !string.IsNullOrEmpty(fieldDetails.Name);
        }

        /// <summary>
        /// Checks Title rather than Name, so a field that has a name but an empty title fails.
        /// </summary>
        private static bool HasNonEmptyTitle(FieldDetail fieldDetails)
        {
            return !string.IsNullOrEmpty(fieldDetails.Title);
        }

        /// <summary>
        /// Returns the pair unchanged; PassThroughName and PassThroughSite below do the same for
        /// their own types.
        /// </summary>
        private static KeyValuePair<string, object> PassThroughPair(KeyValuePair<string, object> fields)
        {
            return fields;
        }

        private static string PassThroughName(string spaceSeperatedFields)
        {
            return spaceSeperatedFields;
        }

        /// <summary>
        /// Matches only the forward slash, so a backslash returns false; IsSlashCharacter below is
        /// the same test.
        /// </summary>
        private static bool IsSlashChar(char slash)
        {
            return slash.Equals('/');
        }

        private static bool IsSlashCharacter(char slash)
        {
            return slash.Equals('/');
        }

        /// <summary>
        /// True when the pair's value is exactly 0 or -1; any other value, positive or below -1,
        /// returns false.
        /// </summary>
        private static bool IsUnboundedDepth(KeyValuePair<string, int> sites)
        {
            return sites.Value.Equals(0) || sites.Value.Equals(-1);
        }

        private static KeyValuePair<string, int> PassThroughSite(KeyValuePair<string, int> sites)
        {
            return sites;
        }

        /// <summary>
        /// Returns the key only and drops the integer value.
        /// </summary>
        private static string GetSiteKey(KeyValuePair<string, int> m)
        {
            return m.Key;
        }

        /// <summary>
        /// The bitwise AND isolates the System flag, so a file is rejected whenever that flag is
        /// set, whatever other attributes it has; the file must also report a non-null Directory.
        /// </summary>
        private static bool IsVisibleFile(FileInfo file)
        {
            return (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null;
        }

        /// <summary>
        /// DirectoryInfo.Parent is null for a root directory, so a root is rejected along with any
        /// System-flagged folder.
        /// </summary>
        private static bool IsVisibleDirectory(DirectoryInfo directory)
        {
            return (directory.Attributes & FileAttributes.System) != FileAttributes.System && directory.Parent != null;
        }

        /// <summary>
        /// Same System test as IsVisibleFile, but without the Directory check.
        /// </summary>
        private static bool IsNotSystemFile(FileInfo file)
        {
            return !((file.Attributes & FileAttributes.System) == FileAttributes.System);
        }

        /// <summary>
        /// Length is read from the FileInfo; for a file that no longer exists, reading it throws
        /// FileNotFoundException.
        /// </summary>
        private static long GetFileLength(FileInfo file)
        {
            return file.Length;
        }

        /// <summary>
        /// Same condition as IsVisibleFile; IsSearchableFile, IsIncludedFile, IsCountedFile,
        /// IsTrackedFile, IsReportableFile, IsStatsFile, IsStatsCandidate and IsFilteredFile apply
        /// it too.
        /// </summary>
        private static bool IsIndexableFile(FileInfo file)
        {
            return (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null;
        }

        private static bool IsSearchableFile(FileInfo file)
        {
            return (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null;
        }

        /// <summary>
        /// Returns Length as is, like GetFileLength, GetCountedFileLength, GetReportableFileLength
        /// and GetStatsFileLength.
        /// </summary>
        private static long GetIndexedFileLength(FileInfo file)
        {
            return file.Length;
        }

        /// <summary>
        /// Same condition as IsVisibleDirectory, as are IsTrackedDirectory and IsStatsDirectory.
        /// </summary>
        private static bool IsIndexableDirectory(DirectoryInfo directory)
        {
            return (directory.Attributes & FileAttributes.System) != FileAttributes.System && directory.Parent != null;
        }

        private static bool IsIncludedFile(FileInfo file)
        {
            return (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null;
        }

        private static bool IsCountedFile(FileInfo file)
        {
            return (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null;
        }

        private static long GetCountedFileLength(FileInfo file)
        {
            return file.Length;
        }

        private static bool IsTrackedFile(FileInfo file)
        {
            return (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null;
        }

        private static bool IsTrackedDirectory(DirectoryInfo directory)
        {
            return (directory.Attributes & FileAttributes.System) != FileAttributes.System && directory.Parent != null;
        }

        private static bool IsReportableFile(FileInfo file)
        {
            return (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null;
        }

        private static long GetReportableFileLength(FileInfo file)
        {
            return file.Length;
        }

        private static bool IsStatsFile(FileInfo file)
        {
            return (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null;
        }

        private static bool IsStatsCandidate(FileInfo file)
        {
            return (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null;
        }

        private static long GetStatsFileLength(FileInfo file)
        {
            return file.Length;
        }

        private static bool IsStatsDirectory(DirectoryInfo directory)
        {
            return (directory.Attributes & FileAttributes.System) != FileAttributes.System && directory.Parent != null;
        }

        private static bool IsFilteredFile(FileInfo file)
        {
            return (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null;
        }
    }
}
