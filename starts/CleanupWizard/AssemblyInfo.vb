<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("CleanupWizard.Tests")>
