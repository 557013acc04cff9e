' 008's windows open this part's about dialog (App.Dialogs.LicenseInfoForm, Friend); their tests click it.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Pelvera.App.Launcher")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ListExporterUI.Tests")>
