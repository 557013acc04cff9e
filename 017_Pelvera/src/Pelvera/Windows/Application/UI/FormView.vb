Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Pelvera.Windows.Application.UI

    Public Class FormView
        Inherits UserControl
        Implements IView

        Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            _viewName = My.Resources.Language.UIFormView    'Set to default arbitrary view name
            _viewTitle = ""
            _viewDescription = ""
            _navigator = Nothing
            IsLoaded = False
            IsDirty = False
        End Sub

        Sub New(ByVal viewName As String)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            _viewName = viewName
        End Sub

#Region " Implement IView "

        Private disposedValue As Boolean = False 'To detect redundant calls

        Private _viewName As String
        Private _viewTitle As String
        Private _viewDescription As String
        Private _isDirty As Boolean
        Private _isLoaded As Boolean

        Public Overridable Sub Initialize() Implements IView.Initialize
            'This method is to be overridden by sub-classes
            'Load views and start initializing here. It is called by Activate()
            '  if you don't want to inefficiently read the views every time
            '  this view is activated
        End Sub

        Public Overridable Sub Load() Implements IView.Load
            'This method is to be overridden by sub-classes
            IsLoaded = True
            IsDirty = False
        End Sub

        Public Overridable Function Validate() As Boolean Implements IView.Validate
            'This method is to be overridden by sub-classes
            '  (not abstract as we cannot force sub-classes to override this method)
            Return True
        End Function

        Public Overridable Sub Save() Implements IView.Save
            'This method is to be overridden by sub-classes
            IsDirty = False
        End Sub

        Public Overridable Sub Activate() Implements IView.Activate
            Show()
            BringToFront()
            'dock the item in the parent control
            Dock = DockStyle.Fill

            If Not IsLoaded Then
                Initialize()
                Load()
                If CanFocus Then Focus()
            End If
        End Sub

        Public Overridable Sub Deactivate() Implements IView.Deactivate
            Hide()
        End Sub

        Protected Sub ShowErrorMessage(ByVal targetControl As Control, ByVal message As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation)
            FormViewError.SetIconAlignment(targetControl, ErrorIconAlignment.MiddleRight)
            FormViewError.SetError(targetControl, message)
            If caption = String.Empty Then caption = targetControl.FindForm.Text
            MessageBox.Show(message, caption, buttons, icon)
        End Sub

        Protected Sub ClearError()
            FormViewError.Clear()
        End Sub

        Protected Function GetError(ByVal targetControl As Control) As String
            Return FormViewError.GetError(targetControl)
        End Function

        Public Property Title() As String
            Get
                Return Me._viewTitle
            End Get
            Set(ByVal Value As String)
                Me._viewTitle = Value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me._viewDescription
            End Get
            Set(ByVal Value As String)
                Me._viewDescription = Value
            End Set
        End Property

        <Browsable(False)> _
        Public Property IsLoaded() As Boolean
            Protected Get
                Return _isLoaded
            End Get
            Set(ByVal Value As Boolean)
                _isLoaded = Value
            End Set
        End Property

        <Browsable(False)> _
        Property ViewName() As String Implements IView.ViewName
            Get
                Return _viewName
            End Get
            Set(ByVal Value As String)
                _viewName = Value
            End Set
        End Property

        <Browsable(False)> _
        Property IsDirty() As Boolean Implements IView.IsDirty
            Get
                Return _isDirty
            End Get
            Set(ByVal Value As Boolean)
                _isDirty = Value
            End Set
        End Property

        Private _navigator As INavigator
        <Browsable(False)> _
        Property Navigator() As INavigator Implements IView.Navigator
            Get
                Return _navigator
            End Get
            Set(ByVal Value As INavigator)
                _navigator = Value
            End Set
        End Property

#End Region

    End Class

End Namespace
