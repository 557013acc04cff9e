' Shows which Recycle Bin location was chosen and tells the wizard host which navigation buttons
' apply. Back, Next and Finish all come from the Navigator's neighbouring view names, so Next and
' Finish are exact opposites. Cancel is always offered, and going Back skips validation.
Namespace CleanupWizard

''' <summary>
''' Select Location
''' </summary>
Partial Friend Class FolderSelectionPage
    Inherits WizardPage
    Implements IWizardPage

#Region "Field Declaration"
    Dim viewHandler As CleanupSettings
#End Region

    ''' <summary>
    ''' see <see cref="WizardPage"/>
    ''' </summary>
    Friend Sub New(ByVal viewName As String, ByVal viewHandler As CleanupSettings)
        MyBase.New(viewName)

        ' Assigned before InitializeComponent, so the field is already set when the designer setup
        ' runs.
        Me.viewHandler = viewHandler
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' see <see cref="IWizardPage.SupportsCancel"/>
    ''' </summary>
    ReadOnly Property SupportsCancel() As Boolean Implements IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' see <see cref="IWizardPage.SupportsFinish"/>
    ''' </summary>
    ReadOnly Property SupportsFinish() As Boolean Implements IWizardPage.SupportsFinish
        Get
            ' An empty NextViewName means no page follows, so Finish is offered only on the last
            ' page.
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' see <see cref="IWizardPage.SupportsBack"/>
    ''' </summary>
    ReadOnly Property SupportsBack() As Boolean Implements IWizardPage.SupportsBack
        Get
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' see <see cref="IWizardPage.SupportsNext"/>
    ''' </summary>
    ReadOnly Property SupportsNext() As Boolean Implements IWizardPage.SupportsNext
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' see <see cref="IWizardPage.ValidateOnBack"/>
    ''' </summary>
    ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPage.ValidateOnBack
        Get

            Return False

        End Get
    End Property

    ''' <summary>
    ''' see <see cref="WizardPage.Load"/>
    ''' </summary>
    Public Overrides Sub Load()

        Try
            ' If building this text throws, the Catch shows a fallback message instead.
            Label3.Text = "Recycle Bin of the chosen folder: " & ProductInfo.SelectedLocation
        Catch
            Label3.Text = "No Recycle Bin location has been selected."
        Finally
            ' Runs on both paths, so the base Load executes even when the label text failed.
            MyBase.Load()
        End Try

    End Sub


End Class

End Namespace
