' The tests of the new-task wizard's pages (tests/Programs.Tests/ImportWizardPagesTests.vb) create the Friend pages as
' the TaskWizard2 navigators do.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Programs.Tests")>
