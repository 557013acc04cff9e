' The test drives the upgrade page (Friend) the way the wizard does.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Upgrade.Tests")>
