' The list exporter UI tests answer the forms' dialogs through their designer controls (Friend).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ListExporterUI.Tests")>
