// The service's own constants (missing from the first commit): the Verify handshake's version and parity values, the
// SharePoint column names it writes, the update XML's tag names and the message texts. Values that are not SharePoint
// names return their own name (placeholders, as for a missing string table). VerifyServiceParity is the six ASCII
// characters that a service ticket carries (written and read only by this service).
using System;
using System.Text;

namespace Pelvera.DocKIT.Services
{
    internal static class ServiceHeaderConstatns
    {
        internal const string FetchRequestParityConstant = nameof(FetchRequestParityConstant);
        internal const string ParityConstant = nameof(ParityConstant);
        internal const string ServiceVersion = nameof(ServiceVersion);
        internal const string UpdaterParityConstant = nameof(UpdaterParityConstant);
        internal const string VerifyServiceParity = "TICKET";
    }

    internal static class ExceptionConstatns
    {
        internal const string ActiveDirectoryQueryFailed = nameof(ActiveDirectoryQueryFailed);
        internal const string AudienceMembershipsMigrationFailed = nameof(AudienceMembershipsMigrationFailed);
        internal const string CatchAllAudienceMigrationFetcherHeaderException = nameof(CatchAllAudienceMigrationFetcherHeaderException);
        internal const string CatchAllLibraryMetadataUpdateException = nameof(CatchAllLibraryMetadataUpdateException);
        internal const string CatchAllListMetadataUpdateException = nameof(CatchAllListMetadataUpdateException);
        internal const string EmptySPList = nameof(EmptySPList);
        internal const string EmptySPListItem = nameof(EmptySPListItem);
        internal const string InvalidFetcherHeader = nameof(InvalidFetcherHeader);
        internal const string InvalidRequestParity = nameof(InvalidRequestParity);
        internal const string InvalidSPFile = nameof(InvalidSPFile);
        internal const string InvalidSPServiceHeader = nameof(InvalidSPServiceHeader);
        internal const string InvalidSPUpdaterHeader = nameof(InvalidSPUpdaterHeader);
        internal const string InvalidTicket = nameof(InvalidTicket);
        internal const string InvalidUpdaterHeader = nameof(InvalidUpdaterHeader);
        internal const string ListItemMetadataUpdateException = nameof(ListItemMetadataUpdateException);
        internal const string NotCheckedOutDocument = nameof(NotCheckedOutDocument);
        internal const string OperationValueOutofRange = nameof(OperationValueOutofRange);
        internal const string PayloadMismatch = nameof(PayloadMismatch);
        internal const string RequestOperationFetchError = nameof(RequestOperationFetchError);
        internal const string SoapExceptionRequestParity = nameof(SoapExceptionRequestParity);
        internal const string SystemDateUpdateFailed = nameof(SystemDateUpdateFailed);
        internal const string SystemUserUpdateFailed = nameof(SystemUserUpdateFailed);
        internal const string TokenMismatchFetcherHeader = nameof(TokenMismatchFetcherHeader);
        internal const string TokenMismatchUpdaterHeader = nameof(TokenMismatchUpdaterHeader);
        internal const string UpdateListItemWithXmlFailed = nameof(UpdateListItemWithXmlFailed);
        internal const string VersionMismatch = nameof(VersionMismatch);
    }

    internal static class SoapOptimizer
    {
        /// <summary>Reads a parity value as the client sends it: Base64 of the text's UTF-16 big-endian bytes.</summary>
        internal static string ConvertToNormalString(string value)
        {
            return Encoding.BigEndianUnicode.GetString(Convert.FromBase64String(value));
        }
    }

    internal static class SPConstants
    {
        internal static class SharePointColumns
        {
            internal const string AUTHOR = "Author";
            internal const string EDITOR = "Editor";
            internal const string EDITOR_DATE = "Created";
            internal const string MODIFIED_DATE = "Modified";
            internal const string FILE_SYSTEM_OBJECT_TYPE = "FSObjType";
        }

        internal static class ListItemUpdateConstatns
        {
            internal const string FieldTagName = nameof(FieldTagName);
            internal const string DisplayAttribute = nameof(DisplayAttribute);
        }

        internal static class BDCConstants
        {
            internal const string IdentifierFieldTagStarts = nameof(IdentifierFieldTagStarts);
            internal const string IdentifierFieldTagEnds = nameof(IdentifierFieldTagEnds);
        }
    }
}
