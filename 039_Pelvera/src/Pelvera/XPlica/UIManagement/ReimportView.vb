Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application
Namespace Pelvera.XPlica.UIManagement
Partial Friend Class ReimportView
    Inherits FormView
End Class
End Namespace
