' The list exporter UI tests answer the forms' dialogs through their designer controls (Friend); 008's windows read the
' task wizard's list export task type (App.Strings.StringTable) for a new task.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ListExporterUI.Tests")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Pelvera.App.Launcher")>
