' The list exporter UI tests click the windows' designer items (Friend).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ListExporterUI.Tests")>
