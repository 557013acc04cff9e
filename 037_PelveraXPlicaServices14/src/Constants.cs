// The service's own constants (missing from the first commit): SharePoint field names and separators that the code
// writes, the service versions and parity values of the Verify handshake, and the message texts. Values that are not
// SharePoint names or separators are their own name (placeholders, as for a missing string table).
// XPlicaWebD3AB68DC318211DE819400 is the six ASCII characters that a service ticket carries (written and read only here).
using System;
using System.Text;

namespace Pelvera.XPlica.Services14
{
    internal static class Constants
    {
        internal const string XPlicaAfterIfPendingUpdate = nameof(XPlicaAfterIfPendingUpdate);
        internal const string XPlicaAfterSetComment = nameof(XPlicaAfterSetComment);
        internal const string XPlicaAfterSysUpdateTwo = nameof(XPlicaAfterSysUpdateTwo);
        internal const string XPlicaBDCExplain = nameof(XPlicaBDCExplain);
        internal const string XPlicaBRACKTO = nameof(XPlicaBRACKTO);
        internal const string XPlicaBeforeSetComment = nameof(XPlicaBeforeSetComment);
        internal const string XPlicaBeforeSysUpdateTwo = nameof(XPlicaBeforeSysUpdateTwo);
        internal const string XPlicaContentApprovalUpdated = nameof(XPlicaContentApprovalUpdated);
        internal const string XPlicaDatabaseBacked = nameof(XPlicaDatabaseBacked);
        internal const string XPlicaFileAfterPublish = nameof(XPlicaFileAfterPublish);
        internal const string XPlicaFileIfTrue = nameof(XPlicaFileIfTrue);
        internal const string XPlicaFinderViewAttributeName = nameof(XPlicaFinderViewAttributeName);
        internal const string XPlicaItemNotNull = nameof(XPlicaItemNotNull);
        internal const string XPlicaItemNull = nameof(XPlicaItemNull);
        internal static readonly string XPlicaLineBreak = Environment.NewLine;
        internal const string XPlicaModerationObjNull = nameof(XPlicaModerationObjNull);
        internal const string XPlicaModifyLoopInCase = nameof(XPlicaModifyLoopInCase);
        internal const string XPlicaModifyLoopInCaseSecond = nameof(XPlicaModifyLoopInCaseSecond);
        internal const string XPlicaModifyLoopInCaseThird = nameof(XPlicaModifyLoopInCaseThird);
        internal const string XPlicaModifyUserBecauseNotApproved = nameof(XPlicaModifyUserBecauseNotApproved);
        internal const string XPlicaModifyUserInCase = nameof(XPlicaModifyUserInCase);
        internal const string XPlicaNullComment = nameof(XPlicaNullComment);
        internal const string XPlicaProperty = nameof(XPlicaProperty);
        internal const string XPlicaServiceADsPath = nameof(XPlicaServiceADsPath);
        internal const string XPlicaServiceAlertAlreadyExists = nameof(XPlicaServiceAlertAlreadyExists);
        internal const string XPlicaServiceAlertAssignTemplate = nameof(XPlicaServiceAlertAssignTemplate);
        internal const string XPlicaServiceAlertDelete = nameof(XPlicaServiceAlertDelete);
        internal const string XPlicaServiceAlertMerge = nameof(XPlicaServiceAlertMerge);
        internal const string XPlicaServiceAlertUpdate = nameof(XPlicaServiceAlertUpdate);
        internal const string XPlicaServiceAppTerm = nameof(XPlicaServiceAppTerm);
        internal const string XPlicaServiceAudience = nameof(XPlicaServiceAudience);
        internal const string XPlicaServiceBRACKS = "*";
        internal const string XPlicaServiceBadParity = nameof(XPlicaServiceBadParity);
        internal const string XPlicaServiceBadParityExplain = nameof(XPlicaServiceBadParityExplain);
        internal const string XPlicaServiceBaseWeb = nameof(XPlicaServiceBaseWeb);
        internal const string XPlicaServiceCheckOutNone = nameof(XPlicaServiceCheckOutNone);
        internal const string XPlicaServiceContentStatus = "FSObjType";
        internal const string XPlicaServiceContentStatusExplan = nameof(XPlicaServiceContentStatusExplan);
        internal const string XPlicaServiceConvertTicket = nameof(XPlicaServiceConvertTicket);
        internal const string XPlicaServiceCreateAlertBlock = nameof(XPlicaServiceCreateAlertBlock);
        internal const string XPlicaServiceCreateWithMetadataExplan = nameof(XPlicaServiceCreateWithMetadataExplan);
        internal const string XPlicaServiceCreated = "Created";
        internal const string XPlicaServiceCreatedBy = "Author";
        internal const string XPlicaServiceDecodeService = nameof(XPlicaServiceDecodeService);
        internal const string XPlicaServiceDiscussionLastUpdated = "DiscussionLastUpdated";
        internal const string XPlicaServiceDocIdDrop = nameof(XPlicaServiceDocIdDrop);
        internal const string XPlicaServiceDocSet = nameof(XPlicaServiceDocSet);
        internal const string XPlicaServiceDocSetNo = nameof(XPlicaServiceDocSetNo);
        internal const string XPlicaServiceError = nameof(XPlicaServiceError);
        internal const string XPlicaServiceErrorSeperator = nameof(XPlicaServiceErrorSeperator);
        internal static readonly string XPlicaServiceErrorSeperatorLine = Environment.NewLine;
        internal const string XPlicaServiceFeatureCollection = nameof(XPlicaServiceFeatureCollection);
        internal const string XPlicaServiceFeatureNotExists = nameof(XPlicaServiceFeatureNotExists);
        internal const string XPlicaServiceFetchAbsence = nameof(XPlicaServiceFetchAbsence);
        internal const string XPlicaServiceFetchDoc = nameof(XPlicaServiceFetchDoc);
        internal const string XPlicaServiceFetchDocument = nameof(XPlicaServiceFetchDocument);
        internal const string XPlicaServiceFetchHeader = nameof(XPlicaServiceFetchHeader);
        internal const string XPlicaServiceFieldName = nameof(XPlicaServiceFieldName);
        internal const string XPlicaServiceFieldNotUpdate = nameof(XPlicaServiceFieldNotUpdate);
        internal const string XPlicaServiceFindViewRetrieve = nameof(XPlicaServiceFindViewRetrieve);
        internal const string XPlicaServiceForwardLinkFile = nameof(XPlicaServiceForwardLinkFile);
        internal const string XPlicaServiceHeader = nameof(XPlicaServiceHeader);
        internal const string XPlicaServiceHidden = nameof(XPlicaServiceHidden);
        internal const string XPlicaServiceHiddenExplan = nameof(XPlicaServiceHiddenExplan);
        internal const string XPlicaServiceInvalidTicket = nameof(XPlicaServiceInvalidTicket);
        internal const string XPlicaServiceInvalidToken = nameof(XPlicaServiceInvalidToken);
        internal const string XPlicaServiceItemNotExists = nameof(XPlicaServiceItemNotExists);
        internal const string XPlicaServiceItemProperty = nameof(XPlicaServiceItemProperty);
        internal const string XPlicaServiceLib = nameof(XPlicaServiceLib);
        internal const string XPlicaServiceLinkMeetingEvents = nameof(XPlicaServiceLinkMeetingEvents);
        internal const string XPlicaServiceLinkMeetingWS = nameof(XPlicaServiceLinkMeetingWS);
        internal const string XPlicaServiceListItemUpdateExplain = nameof(XPlicaServiceListItemUpdateExplain);
        internal const string XPlicaServiceListProperty = nameof(XPlicaServiceListProperty);
        internal const string XPlicaServiceMayExist = nameof(XPlicaServiceMayExist);
        internal const string XPlicaServiceMeetingIDBCKS = nameof(XPlicaServiceMeetingIDBCKS);
        internal const string XPlicaServiceMeetingIDOWS = nameof(XPlicaServiceMeetingIDOWS);
        internal const string XPlicaServiceModified = "Modified";
        internal const string XPlicaServiceModifiedBy = "Editor";
        internal const string XPlicaServiceMultipleEntity = nameof(XPlicaServiceMultipleEntity);
        internal const string XPlicaServiceNoDoc = nameof(XPlicaServiceNoDoc);
        internal const string XPlicaServiceNoParentList = nameof(XPlicaServiceNoParentList);
        internal const string XPlicaServiceNotSite = nameof(XPlicaServiceNotSite);
        internal const string XPlicaServiceNullHeader = nameof(XPlicaServiceNullHeader);
        internal const string XPlicaServiceSPFileLines = nameof(XPlicaServiceSPFileLines);
        internal const string XPlicaServiceSemiColon = ";";
        internal const string XPlicaServiceServicePagesReplace = nameof(XPlicaServiceServicePagesReplace);
        internal const string XPlicaServiceSkipCreation = nameof(XPlicaServiceSkipCreation);
        internal const string XPlicaServiceSlash = "/";
        internal const string XPlicaServiceSysDateExplan = nameof(XPlicaServiceSysDateExplan);
        internal const string XPlicaServiceSysUserExplan = nameof(XPlicaServiceSysUserExplan);
        internal const string XPlicaServiceTakeVersion = nameof(XPlicaServiceTakeVersion);
        internal const string XPlicaServiceTargetFileNotExists = nameof(XPlicaServiceTargetFileNotExists);
        internal const string XPlicaServiceTaxonomy = nameof(XPlicaServiceTaxonomy);
        internal const string XPlicaServiceTemplateAlert = nameof(XPlicaServiceTemplateAlert);
        internal const string XPlicaServiceTerm = nameof(XPlicaServiceTerm);
        internal const string XPlicaServiceTermAdd = nameof(XPlicaServiceTermAdd);
        internal const string XPlicaServiceTermStore = nameof(XPlicaServiceTermStore);
        internal const string XPlicaServiceTermStoreTermSet = nameof(XPlicaServiceTermStoreTermSet);
        internal const string XPlicaServiceTermstoreTaxonomy = nameof(XPlicaServiceTermstoreTaxonomy);
        internal const string XPlicaServiceTimeout = nameof(XPlicaServiceTimeout);
        internal const string XPlicaServiceTokenExplain = nameof(XPlicaServiceTokenExplain);
        internal const string XPlicaServiceTopExplan = nameof(XPlicaServiceTopExplan);
        internal const string XPlicaServiceUpdateMetadataExplan = nameof(XPlicaServiceUpdateMetadataExplan);
        internal const string XPlicaServiceUpdateSystemMetadata = nameof(XPlicaServiceUpdateSystemMetadata);
        internal const string XPlicaServiceUpdaterHeaderAbsence = nameof(XPlicaServiceUpdaterHeaderAbsence);
        internal const string XPlicaServiceVersionLoop = nameof(XPlicaServiceVersionLoop);
        internal const string XPlicaServiceWebInstance = nameof(XPlicaServiceWebInstance);
        internal const string XPlicaServiceWebLevel = nameof(XPlicaServiceWebLevel);
        internal const string XPlicaServiceXPlConBytes = nameof(XPlicaServiceXPlConBytes);
        internal const string XPlicaServiceXPlConBytesFetch = nameof(XPlicaServiceXPlConBytesFetch);
        internal const string XPlicaServicebusinessApp = nameof(XPlicaServicebusinessApp);
        internal const string XPlicaServicebusinessContext = nameof(XPlicaServicebusinessContext);
        internal const string XPlicaServicedocIdURL = nameof(XPlicaServicedocIdURL);
        internal const string XPlicaServicefieldLoop = nameof(XPlicaServicefieldLoop);
        internal const string XPlicaServicefinalDestinationURL = nameof(XPlicaServicefinalDestinationURL);
        internal const string XPlicaSetSPContentApprovalStatusType = nameof(XPlicaSetSPContentApprovalStatusType);
        internal const string XPlicaTitleAttribute = "Title";
        internal const string XPlicaUnpackRecord = nameof(XPlicaUnpackRecord);
        internal const string XPlicaWSVersion1 = nameof(XPlicaWSVersion1);
        internal const string XPlicaWSVersion2 = nameof(XPlicaWSVersion2);
        internal const string XPlicaWSVersionMismatch = nameof(XPlicaWSVersionMismatch);
        internal const string XPlicaWebD3AB68DC318211DE819400 = "TICKET";
    }

    internal static class Utils
    {
        /// <summary>Reads a parity value as the client sends it: Base64 of the text's UTF-16 big-endian bytes.</summary>
        internal static string ReverseEncHash(string value)
        {
            return Encoding.BigEndianUnicode.GetString(Convert.FromBase64String(value));
        }
    }
}
