// The string table SPDMS_XPlicaListManagement15 that TaskRunnerCore.CreateContentTypes (content type creation and association) reads
// through its instance i (SPDMS_XPlicaListManagement15.i._Contenttype, ...): missing from the first commit (no byte block
// anywhere). Placeholders per BUILD.md: each member returns its own name, in the form the caller reads it.
namespace Pelvera.XPlica.Exporting.XPlicaListManagement15
{
    internal sealed class SPDMS_XPlicaListManagement15
    {
        public static readonly SPDMS_XPlicaListManagement15 i = new SPDMS_XPlicaListManagement15();

        public string _ASSOCIATECONTENT => nameof(_ASSOCIATECONTENT);
        public string _AnnouncementText => nameof(_AnnouncementText);
        public string _CONTENDTYPEAVAILABLE => nameof(_CONTENDTYPEAVAILABLE);
        public string _CONTENTTYPEADDED => nameof(_CONTENTTYPEADDED);
        public string _CONTENTTYPEDETAIL => nameof(_CONTENTTYPEDETAIL);
        public string _CONTENTTYPEEXCEPTION => nameof(_CONTENTTYPEEXCEPTION);
        public string _CONTENTTYPEFAILED => nameof(_CONTENTTYPEFAILED);
        public string _CONTENTTYPEFOLDER => nameof(_CONTENTTYPEFOLDER);
        public string _CONTENTTYPEITEMPROCESS => nameof(_CONTENTTYPEITEMPROCESS);
        public string _CONTENTTYPENAMEKEY => nameof(_CONTENTTYPENAMEKEY);
        public string _CONTENTYPEEXPORT => nameof(_CONTENTYPEEXPORT);
        public string _CONTENTYPEEXPORTFINISH => nameof(_CONTENTYPEEXPORTFINISH);
        public string _CONTYYPEWEBFINISH => nameof(_CONTYYPEWEBFINISH);
        public string _CompletedStatus => nameof(_CompletedStatus);
        public string _CompletedStatusContentType => nameof(_CompletedStatusContentType);
        public string _Contenttype => nameof(_Contenttype);
        public string _ContenttypeHierarchy => nameof(_ContenttypeHierarchy);
        public string _DELIMITERHASHTAG => nameof(_DELIMITERHASHTAG);
        public string _DocumentText => nameof(_DocumentText);
        public string _Eventtext => nameof(_Eventtext);
        public string _FEDContenttype => nameof(_FEDContenttype);
        public string _FailedStatus => nameof(_FailedStatus);
        public string _FolderText => nameof(_FolderText);
        public string _MetadataHierarchy => nameof(_MetadataHierarchy);
        public string _MigratingStatus => nameof(_MigratingStatus);
        public string _Nameids => nameof(_Nameids);
        public string _NoHierarchyAvailable => nameof(_NoHierarchyAvailable);
        public string _Systemids => nameof(_Systemids);
        public string _WEBCONTENTTYPEITEMPROCESS => nameof(_WEBCONTENTTYPEITEMPROCESS);
        public string _WEBCONTENTTYPENAMEKEY => nameof(_WEBCONTENTTYPENAMEKEY);
    }
}
