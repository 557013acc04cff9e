Imports System.Windows.Forms

Namespace WizardFramework

''' <summary>
''' The page helpers under the names that part 039's export wizard pages (App\Export\Ui) call on their base: the
''' banner title and description, the title and product name as a message caption, the navigation buttons refreshed,
''' and the error shown beside a control cleared when the user changes an entry (ResetState,
''' RemoveCredentialWithoutPrompt).
''' </summary>
Partial Public Class WizardPageBase

    Public Sub SetPageTitle(ByVal title As String)
        Me.Title = title
    End Sub

    Public Sub SetPageDescription(ByVal description As String)
        Me.Description = description
    End Sub

    Public Function GetTitle() As String
        Return Me.Title
    End Function

    Public Function GetProductName() As String
        Return Pelvera.Windows.Application.Usage.Product.ShortName
    End Function

    Protected Sub RefreshNavigation()
        RefreshButtons()
    End Sub

    Protected Sub ResetState()
        ClearError()
    End Sub

    Protected Sub RemoveCredentialWithoutPrompt()
        ClearError()
    End Sub

End Class

End Namespace

Namespace WizardViews

''' <summary>
''' The page helpers under the names that part 039's ExportWizard pages call on WizardViews.WizardPageBase: the banner title
''' (HeaderTitle), the page's help text (WhatsThisText), an error shown beside a control with its caption, and the
''' navigator told that the page's state changed (RaiseItemChanged).
''' </summary>
Partial Public Class WizardPageBase

    Public Property HeaderTitle() As String
        Get
            Return Title
        End Get
        Set(ByVal value As String)
            Title = value
        End Set
    End Property

    Public Property WhatsThisText() As String
        Get
            Return HelpString
        End Get
        Set(ByVal value As String)
            HelpString = value
        End Set
    End Property

    Protected Sub ShowError(ByVal targetControl As Control, ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
        ShowErr(targetControl, caption, message, buttons, icon)
    End Sub

    Protected Sub RaiseItemChanged()
        NotifyStateChanged()
    End Sub

End Class

End Namespace

Namespace Wizard

''' <summary>
''' The page's Load and Save through the page interface, as part 039's bulk export version page implements them.
''' </summary>
Partial Public Interface IWizardPage
    Sub Load()
    Sub Save()
End Interface

''' <summary>
''' The base implements the page interface with its own members, so that a page implements only the members it
''' changes (015's schedule page: UpdateDisplay and ValidateView; 039's bulk export version page: Load and Save):
''' by default UpdateDisplay shows the page's values again (Load) and ValidateView checks them (Validate).
''' </summary>
Partial Public Class WizardPageBase
    Implements IWizardPage

    Private ReadOnly Property IWizardPage_SupportsNext() As Boolean Implements IWizardPage.SupportsNext
        Get
            Return SupportsNext
        End Get
    End Property

    Private ReadOnly Property IWizardPage_SupportsBack() As Boolean Implements IWizardPage.SupportsBack
        Get
            Return SupportsBack
        End Get
    End Property

    Private ReadOnly Property IWizardPage_SupportsFinish() As Boolean Implements IWizardPage.SupportsFinish
        Get
            Return SupportsFinish
        End Get
    End Property

    Private ReadOnly Property IWizardPage_SupportsCancel() As Boolean Implements IWizardPage.SupportsCancel
        Get
            Return SupportsCancel
        End Get
    End Property

    Private ReadOnly Property IWizardPage_ValidateOnBack() As Boolean Implements IWizardPage.ValidateOnBack
        Get
            Return ValidateOnBack
        End Get
    End Property

    Private Sub IWizardPage_Load() Implements IWizardPage.Load
        Load()
    End Sub

    Private Sub IWizardPage_Save() Implements IWizardPage.Save
        Save()
    End Sub

    Private Sub IWizardPage_UpdateDisplay() Implements IWizardPage.UpdateDisplay
        Load()
    End Sub

    Private Function IWizardPage_ValidateView() As Boolean Implements IWizardPage.ValidateView
        Return Validate()
    End Function

    ''' <summary>The page's title, as the bulk export version page's designer sets it.</summary>
    Protected Sub SetPageTitle(ByVal title As String)
        Me.Title = title
    End Sub

    ''' <summary>The page's font: the named family at the designers' 8.25 point size.</summary>
    Protected Sub SetPageFont(ByVal fontName As String)
        Me.Font = New System.Drawing.Font(fontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub

End Class

End Namespace

Namespace WizardViews

''' <summary>
''' The page's key and footer text as the export wizards' designers set them, and the navigator told that the page's
''' settings changed (NotifySettingsChanged, the credential manager step).
''' </summary>
Partial Public Class WizardPageBase

    Public Property Key() As String

    Public Property Footer() As String

    Protected Sub NotifySettingsChanged()
        NotifyStateChanged()
    End Sub

    ''' <summary>The description's resource id as the lookup settings page's designer sets it.</summary>
    Public Property DescriptionID() As String

    ''' <summary>The caption of the page's messages: the product's name.</summary>
    Protected Function GetMessageCaption() As String
        Return Pelvera.Windows.Application.Usage.Product.ShortName
    End Function

    ''' <summary>The navigation buttons follow the page's state again.</summary>
    Protected Sub UpdateNavigationState()
        RefreshButtons()
    End Sub

    ''' <summary>True while the page is the navigator's current view.</summary>
    Protected Function IsActiveView() As Boolean
        Return Navigator IsNot Nothing AndAlso Navigator.GetActiveView() Is Me
    End Function

End Class

End Namespace

Namespace WizardViews

''' <summary>
''' The status line a page shows while it works, through the page interface (039's metadata lookup page implements it;
''' every other page keeps the text here).
''' </summary>
Partial Public Interface IWizardPage
    Property StatusText() As String
End Interface

Partial Public Class WizardPageBase

    Private pageStatusText As String

    Private Property IWizardPage_StatusText() As String Implements IWizardPage.StatusText
        Get
            Return pageStatusText
        End Get
        Set(ByVal value As String)
            pageStatusText = value
        End Set
    End Property

End Class

End Namespace

Namespace WizardViews

''' <summary>
''' The publish wizard's site pages: an entry's error shown beside it (message first, then the caption) and cleared when
''' the user changes an entry of the connection (InvalidateMigrationProperties, as ResetState).
''' </summary>
Partial Public Class WizardPageBase

    Protected Sub ShowValidationError(ByVal targetControl As Control, ByVal message As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
        ShowError(targetControl, caption, message, buttons, icon)
    End Sub

    Protected Sub InvalidateMigrationProperties()
        ClearError()
    End Sub

End Class

End Namespace

Namespace WizardViews

''' <summary>The publish wizard's destination page: its subtitle as its designer sets it, and its errors cleared.</summary>
Partial Public Class WizardPageBase

    Protected Sub SetSubtitle(ByVal text As String)
        Subtitle = text
    End Sub

    Protected Sub ClearErrors()
        ClearError()
    End Sub

End Class

End Namespace

Namespace WizardFramework

''' <summary>The help topic of an App\Export\Ui page, as its designer sets it (the page's help string).</summary>
Partial Public Class WizardPageBase

    Public Property HelpKeyword() As String
        Get
            Return HelpString
        End Get
        Set(ByVal value As String)
            HelpString = value
        End Set
    End Property

End Class

End Namespace

Namespace WizardViews

''' <summary>The publish wizard's date page tells the navigator that its settings changed.</summary>
Partial Public Class WizardPageBase

    Protected Sub NotifyDirty()
        NotifyStateChanged()
    End Sub

End Class

End Namespace
