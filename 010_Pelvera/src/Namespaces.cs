// Namespaces that the importer's files import and that no file of the first commit declares; the files use
// no type from them. These empty declarations let the imports resolve.
namespace Pelvera.Windows.FileSystem { }
namespace Pelvera.Dockit.Importing.Controller { }
namespace Pelvera.Dockit.Importing.Compatibility { }
namespace Pelvera.Dockit.Importing.Repository.Helpers { }
namespace Pelvera.DMS.Controls { }
namespace Pelvera.DMS.Runner { }
namespace Pelvera.SharePoint.Remoting.CredentialManagement { }
