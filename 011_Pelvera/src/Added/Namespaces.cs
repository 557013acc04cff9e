// Namespaces that files of this part import while the classes that would fill them are out of the
// build or were never part of the first commit.
namespace Pelvera.SharePoint.Core.Context { }
namespace Pelvera.SharePoint.Core.Permission { }
namespace Pelvera.SharePoint.Core.Internal { }
namespace Pelvera.SharePoint.Core.Utilities { }
namespace Pelvera.SharePoint.Core.Base { }
namespace Pelvera.SharePoint.Core.UserManagement { }
namespace Pelvera.SharePoint.Core.EnterpriseLibrary.ExceptionHandling { }
namespace Pelvera.Logging { }
namespace Microsoft.IdentityModel.Claims { }
namespace Pelvera.Common.Enums { }
namespace Pelvera.SharePoint.Core.Exceptions { }
namespace Pelvera.SharePoint.Core.RestManagement { }
namespace Pelvera.SharePoint.Core.SoapManagement { }
namespace Pelvera.SharePoint.Core.GraphService { }
namespace Pelvera.SharePoint.Core.Interfaces { }
// Windows Identity Foundation's WS-Trust classes, which the framework (System.IdentityModel) now holds.
namespace Microsoft.IdentityModel.Protocols.WSTrust { }
