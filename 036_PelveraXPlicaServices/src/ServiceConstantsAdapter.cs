// The service's own constants (missing from the first commit): SharePoint field names and separators that the code
// writes, the service version and parity values of the Verify handshake, and the message texts. Values that are not
// SharePoint names or separators return their own name (placeholders, as for a missing string table).
using System;
using System.Text;

namespace Pelvera.XPlica.Services
{
    internal static class ServiceConstantsAdapter
    {
        /// <summary>
        /// Reads a parity value as the client sends it: Base64 of the text's UTF-16 big-endian bytes, back to the text.
        /// MiddleTicket is the six ASCII characters that GenerateTicket writes into a ticket and IsTicketValid reads back.
        /// </summary>
        internal static string ConvertEndianToNormal(string value)
        {
            return Encoding.BigEndianUnicode.GetString(Convert.FromBase64String(value));
        }

        internal static string ADsPathAttribute() { return "ADsPath"; }
        internal static string ActiveFeatureException() { return nameof(ActiveFeatureException); }
        internal static string AddItemNotFound() { return nameof(AddItemNotFound); }
        internal static string AddViewException() { return nameof(AddViewException); }
        internal static string AfterContentTypeCreation() { return nameof(AfterContentTypeCreation); }
        internal static string AlertCreationFailedMessage() { return nameof(AlertCreationFailedMessage); }
        internal static string AlertFetchExceptionMessage() { return nameof(AlertFetchExceptionMessage); }
        internal static string AlertNoProcessMessage() { return nameof(AlertNoProcessMessage); }
        internal static string AlertTemplateFetchExceptionMessage() { return nameof(AlertTemplateFetchExceptionMessage); }
        internal static string AlertTemplateMissingMessage() { return nameof(AlertTemplateMissingMessage); }
        internal static string AlreadyAssociatedMessage() { return nameof(AlreadyAssociatedMessage); }
        internal static string AssociatingContentMigrationException() { return nameof(AssociatingContentMigrationException); }
        internal static string AssociationExceptionMessage1() { return nameof(AssociationExceptionMessage1); }
        internal static string AssociationExceptionMessage2() { return nameof(AssociationExceptionMessage2); }
        internal static string AssociationExceptionMessage3() { return nameof(AssociationExceptionMessage3); }
        internal static string AssociationExceptionMessage4() { return nameof(AssociationExceptionMessage4); }
        internal static string AssociationExceptionMessage5() { return nameof(AssociationExceptionMessage5); }
        internal static string AssociationExceptionMessage6() { return nameof(AssociationExceptionMessage6); }
        internal static string BaseContext() { return ">"; }
        internal static string BreakInheritanceException() { return nameof(BreakInheritanceException); }
        internal static string CheckboxOff() { return nameof(CheckboxOff); }
        internal static string Colon() { return ":"; }
        internal static string ColumnSchemaFieldValueName() { return nameof(ColumnSchemaFieldValueName); }
        internal static string Comma() { return ","; }
        internal static string ContentTypeCreationException() { return nameof(ContentTypeCreationException); }
        internal static string ContentTypeInitialized() { return nameof(ContentTypeInitialized); }
        internal static string ContentTypePrefix() { return nameof(ContentTypePrefix); }
        internal static string CreateListColumnException() { return nameof(CreateListColumnException); }
        internal static string CreateListColumnGeneralException() { return nameof(CreateListColumnGeneralException); }
        internal static string Created() { return "Created"; }
        internal static string CreatedBy() { return "Author"; }
        internal static string CreationExceptionMessage() { return nameof(CreationExceptionMessage); }
        internal static string DeActivateFailed() { return nameof(DeActivateFailed); }
        internal static string DeActivated1() { return nameof(DeActivated1); }
        internal static string DestinationMessage3() { return nameof(DestinationMessage3); }
        internal static string DiscussionLastUpdated() { return "DiscussionLastUpdated"; }
        internal static string EntityInstanceIDExceptionMessage() { return nameof(EntityInstanceIDExceptionMessage); }
        internal static string ExceptionInFetchingWorkflow() { return nameof(ExceptionInFetchingWorkflow); }
        internal static string FeatureObtainException() { return nameof(FeatureObtainException); }
        internal static string FetchRequestParity() { return nameof(FetchRequestParity); }
        internal static string FetcherHeaderNotFoundException() { return nameof(FetcherHeaderNotFoundException); }
        internal static string FetcherParity() { return nameof(FetcherParity); }
        internal static string FetcherRequestParityException() { return nameof(FetcherRequestParityException); }
        internal static string FetcherTokenNotFoundException() { return nameof(FetcherTokenNotFoundException); }
        internal static string FieldAssociatingStarts() { return nameof(FieldAssociatingStarts); }
        internal static string FieldAssociationException() { return nameof(FieldAssociationException); }
        internal static string FieldName() { return nameof(FieldName); }
        internal static string FieldNamePrefix() { return nameof(FieldNamePrefix); }
        internal static string FieldValue() { return nameof(FieldValue); }
        internal static string FieldsDetailLabel() { return nameof(FieldsDetailLabel); }
        internal static string FileExistenceState() { return "FSObjType"; }
        internal static string FileIsNotCheckedOut() { return nameof(FileIsNotCheckedOut); }
        internal static string FileNotExist() { return nameof(FileNotExist); }
        internal static string ForwardSlash() { return "/"; }
        internal static string GetADsPathException() { return nameof(GetADsPathException); }
        internal static string GetGlobalAudiencesException() { return nameof(GetGlobalAudiencesException); }
        internal static string GetWebTemplate() { return "#"; }
        internal static string GreaterThanSymbol() { return ">"; }
        internal static string HeaderNotFoundException() { return nameof(HeaderNotFoundException); }
        internal static string IfCondition1() { return nameof(IfCondition1); }
        internal static string IfCondition2() { return nameof(IfCondition2); }
        internal static string InDeActivation() { return nameof(InDeActivation); }
        internal static string IncompatibleRequestTokenException() { return nameof(IncompatibleRequestTokenException); }
        internal static string InvalidHeaderVersion() { return nameof(InvalidHeaderVersion); }
        internal static string InvalidRequestTokenException() { return nameof(InvalidRequestTokenException); }
        internal static string IsFailedWithMessage() { return nameof(IsFailedWithMessage); }
        internal static string KeyCountMessage() { return nameof(KeyCountMessage); }
        internal static string LDAPPath() { return "LDAP://<SID="; }
        internal static string LibraryContentTypeMissing() { return nameof(LibraryContentTypeMissing); }
        internal static string ListItemException() { return nameof(ListItemException); }
        internal static string MergeMessage() { return nameof(MergeMessage); }
        internal static string MiddleTicket() { return "TICKET"; }
        internal static string MigrateSystemDatesException() { return nameof(MigrateSystemDatesException); }
        internal static string MigrateSystemMetadataException() { return nameof(MigrateSystemMetadataException); }
        internal static string MigrateSystemUsersException() { return nameof(MigrateSystemUsersException); }
        internal static string Modified() { return "Modified"; }
        internal static string ModifiedBy() { return "Editor"; }
        internal static string NotFoundInTarget() { return nameof(NotFoundInTarget); }
        internal static string NotFoundInTargetException() { return nameof(NotFoundInTargetException); }
        internal static string NotFoundInTargetMessage() { return nameof(NotFoundInTargetMessage); }
        internal static string NotScoped() { return nameof(NotScoped); }
        internal static string NotUsedMessage1() { return nameof(NotUsedMessage1); }
        internal static string NotUsedMessage2() { return nameof(NotUsedMessage2); }
        internal static string NullInstanceExceptionMessage() { return nameof(NullInstanceExceptionMessage); }
        internal static string NullServiceHeader() { return nameof(NullServiceHeader); }
        internal static string ParentContentType() { return nameof(ParentContentType); }
        internal static string Period() { return "."; }
        internal static string ReplaceMessage() { return nameof(ReplaceMessage); }
        internal static string RequestParity() { return nameof(RequestParity); }
        internal static string RequestParityException() { return nameof(RequestParityException); }
        internal static string RetrievePermissionException() { return nameof(RetrievePermissionException); }
        internal static string SPViewTypeCalender() { return "CALENDAR"; }
        internal static string SPViewTypeChart() { return "CHART"; }
        internal static string SPViewTypeGantt() { return "GANTT"; }
        internal static string SPViewTypeGrid() { return "GRID"; }
        internal static string SPViewTypeHtml() { return "HTML"; }
        internal static string SPViewTypeRecurrence() { return "RECURRENCE"; }
        internal static string ServiceParityException() { return nameof(ServiceParityException); }
        internal static string SettingGroupDescription() { return nameof(SettingGroupDescription); }
        internal static string SiteColumnFieldAssignException() { return nameof(SiteColumnFieldAssignException); }
        internal static string SiteColumnObtainException() { return nameof(SiteColumnObtainException); }
        internal static string SkipMessage() { return nameof(SkipMessage); }
        internal static string SourceListMissing() { return nameof(SourceListMissing); }
        internal static string SourceLocationException() { return nameof(SourceLocationException); }
        internal static string SourceSiteContentTypeMissing() { return nameof(SourceSiteContentTypeMissing); }
        internal static string TargetLocationException() { return nameof(TargetLocationException); }
        internal static string TicketException() { return nameof(TicketException); }
        internal static string Title() { return "Title"; }
        internal static string Title1() { return nameof(Title1); }
        internal static string TokenInHeaderNotFoundException() { return nameof(TokenInHeaderNotFoundException); }
        internal static string UnknownClient() { return nameof(UnknownClient); }
        internal static string UpdateFailedMessage() { return nameof(UpdateFailedMessage); }
        internal static string UpdateViewException() { return nameof(UpdateViewException); }
        internal static string VerificationFailedException() { return nameof(VerificationFailedException); }
        internal static string VersionNumber() { return nameof(VersionNumber); }
        internal static string WebOpenLocationExceptionMessage() { return nameof(WebOpenLocationExceptionMessage); }
        internal static string errorSiteContentAssociation() { return nameof(errorSiteContentAssociation); }
        internal static string inUpdationException() { return nameof(inUpdationException); }
        internal static string lessThanSymbol() { return "<"; }
        internal static string lineBreak() { return Environment.NewLine; }
        internal static string listFetchException() { return nameof(listFetchException); }
        internal static string notScoped() { return nameof(notScoped); }
        internal static string siteLocationExceptionMessage() { return nameof(siteLocationExceptionMessage); }
        internal static string siteOpenLocationExceptionMessage() { return nameof(siteOpenLocationExceptionMessage); }
        internal static string unHidden() { return nameof(unHidden); }
        internal static string webLocationExceptionMessage() { return nameof(webLocationExceptionMessage); }
        internal static string weblocationExceptionMessage() { return nameof(weblocationExceptionMessage); }
        internal static string wfCheckExceptionMessage1() { return nameof(wfCheckExceptionMessage1); }
        internal static string wfCheckExceptionMessage2() { return nameof(wfCheckExceptionMessage2); }
        internal static string wfExistenceMessage1() { return nameof(wfExistenceMessage1); }
        internal static string wfExistenceMessage2() { return nameof(wfExistenceMessage2); }
        internal static string wfListcreationExceptionMessage2() { return nameof(wfListcreationExceptionMessage2); }
        internal static string wfListcreationExceptionMessage3() { return nameof(wfListcreationExceptionMessage3); }
        internal static string wfListcreationExceptionMessage4() { return nameof(wfListcreationExceptionMessage4); }
        internal static string wflistCreationExceptionMessage5() { return nameof(wflistCreationExceptionMessage5); }
        internal static string wflistCreationExceptionMessage6() { return nameof(wflistCreationExceptionMessage6); }
    }
}
