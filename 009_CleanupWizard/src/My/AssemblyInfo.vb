Imports System.Runtime.CompilerServices

<Assembly: InternalsVisibleTo("CleanupWizard.Tests")>
<Assembly: InternalsVisibleTo("CleanupWizard")>
