// The product-wide request enums live in the foundation (032); this part names them unqualified.
global using SPAuthenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode;
global using WindowsAuthenticationType = Pelvera.SharePoint.Remoting.RequestManagement.WindowsAuthenticationType;
global using SoapExtension = Pelvera.SharePoint.Core.Extensions.SoapExtension;
