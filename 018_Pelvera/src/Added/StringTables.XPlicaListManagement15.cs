// String tables of the XPlicaListManagement15 namespace that the TaskRunnerCore partial files name by their namespace
// (XPlicaListManagement15.r.X(), .Resource.X, ...) and that no file of the first commit holds (no byte block anywhere).
// Placeholders per BUILD.md: each member returns its own name, as the callers call it. (XPlicaListManagement15.Resources
// stays out: a class of that name there would make Properties.Resources ambiguous where both are imported.)
namespace Pelvera.XPlica.Exporting.XPlicaListManagement15
{
    internal static class CoreResources
    {
        // The message table TaskRunnerCore.ListsAndMetadataFiles reads as CoreResources.MessageResourceStrings.X.
        internal static class MessageResourceStrings
        {
            public const string ErrorStatus = nameof(ErrorStatus);
            public const string ChoiceFieldCreatingErrorTracingKey = nameof(ChoiceFieldCreatingErrorTracingKey);
            public const string ExternalMetadataLibraryMetadata = nameof(ExternalMetadataLibraryMetadata);
        }
    }

    internal static class ListStrings
    {
        public static string AssociateSpecialFieldsError() => nameof(AssociateSpecialFieldsError);
        public static string AssociateSpecialFieldsLabel() => nameof(AssociateSpecialFieldsLabel);
        public static string CheckInCommentField() => nameof(CheckInCommentField);
        public static string CheckInCommentInternalName() => nameof(CheckInCommentInternalName);
        public static string CheckInCommentKey() => nameof(CheckInCommentKey);
        public static string ContentTypeField() => nameof(ContentTypeField);
        public static string ContentTypeInternalName() => nameof(ContentTypeInternalName);
        public static string CreatedByField() => nameof(CreatedByField);
        public static string CreatedByInternalName() => nameof(CreatedByInternalName);
        public static string CreatedDateField() => nameof(CreatedDateField);
        public static string FileCreatedDateKey() => nameof(FileCreatedDateKey);
        public static string FileModifiedDateKey() => nameof(FileModifiedDateKey);
        public static string FileNameField() => nameof(FileNameField);
        public static string FileNameInternalName() => nameof(FileNameInternalName);
        public static string FolderContentTypeKey() => nameof(FolderContentTypeKey);
        public static string FolderCreatedByKey() => nameof(FolderCreatedByKey);
        public static string FolderCreatedDateKey() => nameof(FolderCreatedDateKey);
        public static string FolderModifiedByKey() => nameof(FolderModifiedByKey);
        public static string FolderModifiedDateKey() => nameof(FolderModifiedDateKey);
        public static string FolderNameKey() => nameof(FolderNameKey);
        public static string GetAssociateDestinationViewError() => nameof(GetAssociateDestinationViewError);
        public static string GetAssociateDestinationViewLabel() => nameof(GetAssociateDestinationViewLabel);
        public static string LastUpdatedDateField() => nameof(LastUpdatedDateField);
        public static string LastUpdatedDateKey() => nameof(LastUpdatedDateKey);
        public static string ModifiedByField() => nameof(ModifiedByField);
        public static string ModifiedByInternalName() => nameof(ModifiedByInternalName);
        public static string ModifiedDateField() => nameof(ModifiedDateField);
    }

    internal static class Resource
    {
        public const string BIRTHDATE = nameof(BIRTHDATE);
        public const string BIRTHTIME = nameof(BIRTHTIME);
        public const string CLAIMSEPARATOR = nameof(CLAIMSEPARATOR);
        public const string COMMON_ERROR = nameof(COMMON_ERROR);
        public const string COPY_METADATA_CSVDATAROW_METADATARULEROW = nameof(COPY_METADATA_CSVDATAROW_METADATARULEROW);
        public const string COPY_METADATA_DEFAULTVALUE_METADATARULEROW = nameof(COPY_METADATA_DEFAULTVALUE_METADATARULEROW);
        public const string COPY_METADATA_FOLDERROW = nameof(COPY_METADATA_FOLDERROW);
        public const string COPY_METADATA_FOLDERRROWFROMFILEROWFOLDER = nameof(COPY_METADATA_FOLDERRROWFROMFILEROWFOLDER);
        public const string COPY_METADATA_METADATARULEROW = nameof(COPY_METADATA_METADATARULEROW);
        public const string CR_DEPARTMENTCONTENTSTATUS = nameof(CR_DEPARTMENTCONTENTSTATUS);
        public const string CR_DEPARTMENTCREATEDBY = nameof(CR_DEPARTMENTCREATEDBY);
        public const string CR_DEPARTMENTFILETYPE = nameof(CR_DEPARTMENTFILETYPE);
        public const string CR_DEPARTMENTMODIFIEDBY = nameof(CR_DEPARTMENTMODIFIEDBY);
        public const string CR_DEPARTMENTSHORTFILENAME = nameof(CR_DEPARTMENTSHORTFILENAME);
        public const string DEPARTMENTCONTENTSTATUS = nameof(DEPARTMENTCONTENTSTATUS);
        public const string DEPARTMENTCREATEDBY = nameof(DEPARTMENTCREATEDBY);
        public const string DEPARTMENTDEPTH = nameof(DEPARTMENTDEPTH);
        public const string DEPARTMENTFILETYPE = nameof(DEPARTMENTFILETYPE);
        public const string DEPARTMENTFOLDERRELATIVEPATH = nameof(DEPARTMENTFOLDERRELATIVEPATH);
        public const string DEPARTMENTMODIFIEDBY = nameof(DEPARTMENTMODIFIEDBY);
        public const string DEPARTMENTSHORTFILENAME = nameof(DEPARTMENTSHORTFILENAME);
        public const string FILECONTENTTYPENAME = nameof(FILECONTENTTYPENAME);
        public const string FILESIZE = nameof(FILESIZE);
        public const string MODIFIEDDATE = nameof(MODIFIEDDATE);
        public const string MODIFIEDTIME = nameof(MODIFIEDTIME);
        public const string SOURCECONTENTTYPENAME = nameof(SOURCECONTENTTYPENAME);
        public const string SOURCEDEPTH = nameof(SOURCEDEPTH);
        public const string SOURCEFILENAME = nameof(SOURCEFILENAME);
        public const string SOURCEFOLDERNAME = nameof(SOURCEFOLDERNAME);
        public const string SOURCERELATIVEPATH = nameof(SOURCERELATIVEPATH);
        public const string SOURCESIZE = nameof(SOURCESIZE);
        public const string SOURCE_CREATED = nameof(SOURCE_CREATED);
        public const string SOURCE_CREATED_TIME = nameof(SOURCE_CREATED_TIME);
        public const string SOURCE_MODIFIED = nameof(SOURCE_MODIFIED);
        public const string SOURCE_MODIFIED_TIME = nameof(SOURCE_MODIFIED_TIME);
        public const string SP_BASETYPE = nameof(SP_BASETYPE);
        public const string SP_BASETYPE_CR = nameof(SP_BASETYPE_CR);
        public const string SP_DESTINATIONLISTNAME = nameof(SP_DESTINATIONLISTNAME);
        public const string SP_DESTINATIONLISTNAME_CR = nameof(SP_DESTINATIONLISTNAME_CR);
        public const string SP_DESTINATIONLISTTYPE = nameof(SP_DESTINATIONLISTTYPE);
        public const string SP_DESTINATIONLISTTYPE_CR = nameof(SP_DESTINATIONLISTTYPE_CR);
        public const string SP_FILENAME = nameof(SP_FILENAME);
        public const string SP_FOLDERNAME = nameof(SP_FOLDERNAME);
        public const string SP_ITEMRELATIVEBASEURL = nameof(SP_ITEMRELATIVEBASEURL);
        public const string SP_ITEMRELATIVEBASEURL_CR = nameof(SP_ITEMRELATIVEBASEURL_CR);
        public const string SP_ITEMRELATIVEURL = nameof(SP_ITEMRELATIVEURL);
        public const string SP_ITEMRELATIVEURL_CR = nameof(SP_ITEMRELATIVEURL_CR);
        public const string SP_SERVERRELATIVEURL = nameof(SP_SERVERRELATIVEURL);
        public const string SP_SERVERRELATIVEURL_CR = nameof(SP_SERVERRELATIVEURL_CR);
        public const string SP_SOURCELISTNAME = nameof(SP_SOURCELISTNAME);
        public const string SP_SOURCELISTNAME_CR = nameof(SP_SOURCELISTNAME_CR);
        public const string SP_SOURCELISTTYPE = nameof(SP_SOURCELISTTYPE);
        public const string SP_SOURCELISTTYPE_CR = nameof(SP_SOURCELISTTYPE_CR);
        public const string TRANSFER_METADATA = nameof(TRANSFER_METADATA);
    }

    internal static class i
    {
        public const string _ASSOCIATECONTENT = nameof(_ASSOCIATECONTENT);
        public const string _AnnouncementText = nameof(_AnnouncementText);
        public const string _CONTENDTYPEAVAILABLE = nameof(_CONTENDTYPEAVAILABLE);
        public const string _CONTENTTYPEADDED = nameof(_CONTENTTYPEADDED);
        public const string _CONTENTTYPEDETAIL = nameof(_CONTENTTYPEDETAIL);
        public const string _CONTENTTYPEEXCEPTION = nameof(_CONTENTTYPEEXCEPTION);
        public const string _CONTENTTYPEFAILED = nameof(_CONTENTTYPEFAILED);
        public const string _CONTENTTYPEFOLDER = nameof(_CONTENTTYPEFOLDER);
        public const string _CONTENTTYPEITEMPROCESS = nameof(_CONTENTTYPEITEMPROCESS);
        public const string _CONTENTTYPENAMEKEY = nameof(_CONTENTTYPENAMEKEY);
        public const string _CONTENTYPEEXPORT = nameof(_CONTENTYPEEXPORT);
        public const string _CONTENTYPEEXPORTFINISH = nameof(_CONTENTYPEEXPORTFINISH);
        public const string _CONTYYPEWEBFINISH = nameof(_CONTYYPEWEBFINISH);
        public const string _CompletedStatus = nameof(_CompletedStatus);
        public const string _CompletedStatusContentType = nameof(_CompletedStatusContentType);
        public const string _Contenttype = nameof(_Contenttype);
        public const string _ContenttypeHierarchy = nameof(_ContenttypeHierarchy);
        public const string _DELIMITERHASHTAG = nameof(_DELIMITERHASHTAG);
        public const string _DocumentText = nameof(_DocumentText);
        public const string _Eventtext = nameof(_Eventtext);
        public const string _FEDContenttype = nameof(_FEDContenttype);
        public const string _FailedStatus = nameof(_FailedStatus);
        public const string _FolderText = nameof(_FolderText);
        public const string _MetadataHierarchy = nameof(_MetadataHierarchy);
        public const string _MigratingStatus = nameof(_MigratingStatus);
        public const string _Nameids = nameof(_Nameids);
        public const string _NoHierarchyAvailable = nameof(_NoHierarchyAvailable);
        public const string _Systemids = nameof(_Systemids);
        public const string _WEBCONTENTTYPEITEMPROCESS = nameof(_WEBCONTENTTYPEITEMPROCESS);
        public const string _WEBCONTENTTYPENAMEKEY = nameof(_WEBCONTENTTYPENAMEKEY);
    }

    internal static class r
    {
        public static string bcp() => nameof(bcp);
        public static string bda() => nameof(bda);
        public static string bdc() => nameof(bdc);
        public static string bdq() => nameof(bdq);
        public static string fa() => nameof(fa);
        public static string ffa() => nameof(ffa);
        public static string ffb() => nameof(ffb);
        public static string ffe() => nameof(ffe);
        public static string ffk() => nameof(ffk);
        public static string ffl() => nameof(ffl);
        public static string ffm() => nameof(ffm);
        public static string ffn() => nameof(ffn);
        public static string ffu() => nameof(ffu);
        public static string ffz() => nameof(ffz);
        public static string fgc() => nameof(fgc);
        public static string fgd() => nameof(fgd);
        public static string fgf() => nameof(fgf);
        public static string fgg() => nameof(fgg);
        public static string fgh() => nameof(fgh);
        public static string fgi() => nameof(fgi);
        public static string fgj() => nameof(fgj);
        public static string fgk() => nameof(fgk);
        public static string fgl() => nameof(fgl);
        public static string fgn() => nameof(fgn);
        public static string fgo() => nameof(fgo);
        public static string fgp() => nameof(fgp);
        public static string fgq() => nameof(fgq);
        public static string fha() => nameof(fha);
        public static string fmn() => nameof(fmn);
        public static string fmp() => nameof(fmp);
        public static string fp() => nameof(fp);
        public static string ftp() => nameof(ftp);
    }
}
