' Assembly attributes of this part. The stand-in server's tests call Friend members of the request
' managers (they run the program's own SOAP requests against the stand-in).
Imports System.Runtime.CompilerServices

<Assembly: InternalsVisibleTo("SharePointServer.Tests")>
<Assembly: InternalsVisibleTo("SharePointRemoting.Tests")>


' 015's items editor reads the login dialog's password box (CredentialDialog.txtPassword).
<Assembly: InternalsVisibleTo("Pelvera.SPListX.UI")>
