' Base user control for named pages, holding the name, description and loaded flag that derived
' pages such as ActivityGridPageView share.
Namespace Pelvera.XPlica

    Partial Public Class ActivityPageView
        Inherits UserControl

        Public PageViewName, Description As String
        Public IsLoaded As Boolean = False

#Region " DEFAULT CONSTRUCTOR "
        Public Sub New()
            ' Strings start empty rather than Nothing.
            PageViewName = String.Empty
            Description = String.Empty
            InitializeComponent()
        End Sub
        Public Sub New(ByVal viewName As String)
            Me.PageViewName = viewName
            Description = String.Empty
            InitializeComponent()
        End Sub
#End Region 'DEFAULT CONSTRUCTOR

    End Class

End Namespace
