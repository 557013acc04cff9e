' Base user control for views that a navigator switches between. Activate shows the view, docks it
' to fill its parent and brings it to the front. On the first activation only, it runs Initialize
' and then Load, guarded by IsLoaded. Deactivate only hides the view, so its state survives until
' it is activated again. Load and Save clear the dirty flag, and subclasses override these hooks
' and Validate. ShowError, ClearError and GetError wrap the FormViewError error provider for
' field-level messages.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging


Namespace Pelvera.Office.Application.UI


  Public Class FormView

    Inherits System.Windows.Forms.UserControl
    Implements IView

    ''' <summary>
    ''' INavigator
    ''' </summary>
    ''' <remarks></remarks>
    Private _navigator As INavigator = Nothing
    Private _isDisposed As Boolean = False

#Region " Public Constructors "
    ''' <summary>
    ''' Sets Title and Description to empty strings and marks the view as not loaded and clean.
    ''' </summary>
    Public Sub New()
      MyBase.New()

      Me.InitializeComponent()

      Me.m_ViewName = "Unnamed"
      Me.m_Title = String.Empty
      Me.m_Description = String.Empty
      _navigator = Nothing

      Me.IsLoaded = False
      Me.IsDirty = False
    End Sub

    ''' <summary>
    ''' Title and Description stay Nothing here rather than empty. IsLoaded and IsDirty keep their
    ''' False defaults.
    ''' </summary>
    Public Sub New(ByVal viewName As String)
      MyBase.New()

      Me.InitializeComponent()

      Me.m_ViewName = viewName
    End Sub
#End Region

#Region " Protected Properties "

#End Region

#Region " Public Properties "

    <Browsable(False)> _
    Public ReadOnly Property ViewName() As String Implements IView.ViewName
      Get
        Return Me.m_ViewName
      End Get
    End Property

    ''' <summary>
    ''' Get / Set the dirty status of this view
    ''' </summary>
    ''' <value>True / False</value>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public Property IsDirty() As Boolean Implements IView.IsDirty
      Get
        Return Me.m_IsDirty
      End Get
      Set(ByVal Value As Boolean)
        Me.m_IsDirty = Value
      End Set
    End Property

    ''' <summary>
    ''' Gets / Sets the Navigator
    ''' </summary>
    ''' <value>INavigator object</value>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public Property Navigator() As INavigator Implements IView.Navigator
      Get
        Return _navigator
      End Get
      Set(ByVal Value As INavigator)
        _navigator = Value
      End Set
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Empty hook that Activate calls once, before Load, on the first activation.
    ''' </summary>
    Public Overridable Sub Initialize() Implements IView.Initialize
    End Sub

    ''' <summary>
    ''' An override should call this base method or set IsLoaded itself. Otherwise every Activate
    ''' runs Initialize and Load again.
    ''' </summary>
    Public Overridable Sub Load() Implements IView.Load
      Me.IsLoaded = True
      Me.IsDirty = False
    End Sub

    ''' <summary>
    ''' The default accepts everything, and subclasses return False to reject input.
    ''' </summary>
    Public Overridable Function Validate() As Boolean Implements IView.Validate
      Return True
    End Function

    ''' <summary>
    ''' Clearing IsDirty marks the view as matching its saved state.
    ''' </summary>
    Public Overridable Sub Save() Implements IView.Save
      Me.IsDirty = False
    End Sub

    ''' <summary>
    ''' Show and BringToFront come first so the view is visible and on top of its siblings before
    ''' docking and any first-time load. Focus is attempted only when CanFocus is True, because a
    ''' hidden or disabled control cannot take focus.
    ''' </summary>
    Public Overridable Sub Activate() Implements IView.Activate
      Me.Show()

      Me.BringToFront()
      Me.Dock = DockStyle.Fill
      If Not Me.IsLoaded() Then
        Me.Initialize()
        Me.Load()
        If Me.CanFocus Then
          Me.Focus()
        End If
      End If
    End Sub

    ''' <summary>
    ''' IsLoaded stays True, so the next Activate skips Initialize and Load and the view keeps its
    ''' data.
    ''' </summary>
    Public Overridable Sub Deactivate() Implements IView.Deactivate
      Me.Hide()
    End Sub

    ' Show the error message in an error icon,
    ' and show the message again in a message box.
    Protected Sub ShowError(ByVal ctl As Control, _
                    ByVal errorText As String, _
                    Optional ByVal caption As String = "", _
                    Optional ByVal button As MessageBoxButtons = MessageBoxButtons.OK, _
                    Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Warning)

      ' The icon sits to the right of ctl. When caption is empty, the message box uses the text of
      ' the form that contains ctl.
      FormViewError.SetIconAlignment(ctl, ErrorIconAlignment.MiddleRight)
      ' Set the error message in the error provider.
      FormViewError.SetError(ctl, errorText)

      If caption = String.Empty Then
        caption = ctl.FindForm.Text
      End If
      ' Show the error message a second time.
      MessageBox.Show(errorText, caption, button, icon)

    End Sub

    ' Clear error messages.
    Protected Sub ClearError()
      ' Removes every error message set on this provider, not only one control's.
      FormViewError.Clear()
    End Sub

    Protected Function GetError(ByVal ctl As Control) As String
      ' Returns an empty string when no error is set for ctl.
      Return FormViewError.GetError(ctl)
    End Function

#End Region


#Region "View Properties"

    ' Title
    Private m_Title As String
    Public Property Title() As String
      Get
        Return Me.m_Title
      End Get
      Set(ByVal Value As String)
        Me.m_Title = Value
      End Set
    End Property

    ' Description
    Private m_Description As String

    Public Property Description() As String
      Get
        Return Me.m_Description
      End Get
      Set(ByVal Value As String)
        Me.m_Description = Value
      End Set
    End Property

    ' IsLoaded
    Private m_IsLoaded As Boolean
    ''' <summary>
    ''' The getter is Protected but the setter is Public, so outside code can set IsLoaded to False
    ''' and force Initialize and Load on the next Activate.
    ''' </summary>
    <Browsable(False)> _
    Public Property IsLoaded() As Boolean
      Protected Get
        Return Me.m_IsLoaded
      End Get
      Set(ByVal Value As Boolean)
        Me.m_IsLoaded = Value
      End Set
    End Property

#End Region

#Region "Members"

    Private m_ViewName As String
    Private m_IsDirty As Boolean

#End Region

  End Class

End Namespace
