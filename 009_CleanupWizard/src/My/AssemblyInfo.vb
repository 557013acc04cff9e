Imports System.Runtime.CompilerServices

<Assembly: InternalsVisibleTo("CleanupWizard.Tests")>
