Imports Options

Namespace Upgrade
''' <summary>
''' Wizard page where the user picks the folder of the older version's tasks; Save stores it in
''' the shared options (_displayName), which the selection page lists.
''' </summary>
Friend Class OverviewView
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements Pelvera.Windows.Application.UI.IWizardViewTransition

    Private upgrade As AppOptions
    Friend WithEvents LocationTextBox As TextBox
    Friend WithEvents BrowseButton As Button

    Friend Sub New(ByVal name As String, ByVal upgrade As AppOptions)
        MyBase.New(name)
        Me.upgrade = upgrade
        LocationTextBox = New TextBox() With {.Location = New Point(6, 12), .Width = 480, .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right}
        BrowseButton = New Button() With {.Location = New Point(492, 10), .Size = New Size(75, 23), .Text = "...", .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Controls.Add(LocationTextBox)
        Controls.Add(BrowseButton)
    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            Return (Me.Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return (Me.Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub Load()
        LocationTextBox.Text = upgrade._displayName
        MyBase.Load()
    End Sub

    ''' <summary>The chosen folder must exist.</summary>
    Public Overrides Function Validate() As Boolean
        If Not System.IO.Directory.Exists(LocationTextBox.Text) Then
            ShowErrorMessage(LocationTextBox, "The folder does not exist.")
            Return False
        End If
        ClearError()
        Return True
    End Function

    Public Overrides Sub Save()
        upgrade._displayName = LocationTextBox.Text
        MyBase.Save()
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseButton.Click
        Using dialog As New FolderBrowserDialog()
            dialog.SelectedPath = LocationTextBox.Text
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                LocationTextBox.Text = dialog.SelectedPath
                IsDirty = True
            End If
        End Using
    End Sub
End Class
End Namespace
