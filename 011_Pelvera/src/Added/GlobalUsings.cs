// The product-wide request enums live in the foundation (032); this part names them unqualified.
global using SPAuthenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode;
global using WindowsAuthenticationType = Pelvera.SharePoint.Remoting.RequestManagement.WindowsAuthenticationType;
global using SoapExtension = Pelvera.SharePoint.Core.Extensions.SoapExtension;
// Windows Identity Foundation's WS-Trust classes (Internal/g.cs) under the names the framework gives them now.
global using WSTrustRequestSerializer = System.IdentityModel.Protocols.WSTrust.WSTrustRequestSerializer;
global using RequestSecurityToken = System.IdentityModel.Protocols.WSTrust.RequestSecurityToken;
global using WSTrustSerializationContext = System.IdentityModel.Protocols.WSTrust.WSTrustSerializationContext;
