' A modal dialog that asks for a new name for a copy of an existing template and checks it before
' closing with OK. The constructor records the source name, whether the template is a
' column-mapping one, and an index that selects the template kind. On OK, the click handler runs
' the trimmed entry through a chain of rules: length, sameness with the source, reserved names,
' file-name validity, and whether a same-named file already exists for that kind. The first rule
' that fails shows a warning and leaves the dialog open. Only when every rule passes does it store
' the name for DestinationName and set DialogResult to OK, so callers read DestinationName after
' the dialog returns OK.
Imports System.Windows.Forms
Imports Pelvera.Windows.Application
Imports System.IO


Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class CopyTemplateDialog

#Region " Class Variables "
    Private _sourceName As String
    Private _destinationName As String
    Private _userName As String
    Private _password As String
    Private _permissionsMappingManager As UserMappingSettings
    Private _defaultReferenceMapping As DefaultReferenceMapping

#End Region

#Region " Construtors "
    ''' <summary>
    ''' Defaults to True, so unless the caller passes False, cmdOK_Click builds no mapping objects.
    ''' </summary>
    Dim _isColumnMappingTemplate As Boolean = True
    Dim _index As Integer
    ''' <summary>
    ''' Template-kind codes compared with _index to choose the existence check; for example, an
    ''' index of 1 makes the handler look in DomainMappingFolderPath.
    ''' </summary>
    Private _columnMappingIndex As Integer = 0
    Private _domainMappingIndex As Integer = 1
    Private _userMappingIndex As Integer = 2
    Private _siteTemplateMappingIndex As Integer = 3
    Private _columnDefinitionsIndex As Integer = 4
    Private _favoriteIndex As Integer = 5
    Private _referenceColumnIndex As Integer = 6
    ''' <summary>
    ''' InitializeComponent must run before SourceName is assigned, because the setter writes into
    ''' txtSourceName.
    ''' </summary>
    Public Sub New(ByVal sourceName As String, Optional ByVal IsColumnMappingTemplate As Boolean = True, Optional ByVal Index As Integer = 0)
        MyBase.New()
        InitializeComponent()
        Me.SourceName = sourceName
        Me._isColumnMappingTemplate = IsColumnMappingTemplate
        _index = Index
    End Sub

#End Region

#Region " Public Functions "
    ''' Gets or sets the name of the source template
    Public Property SourceName() As String
        Get
            Return Me._sourceName
        End Get
        Set(ByVal Value As String)
            Me._sourceName = Value
            ' The same-name check in cmdOK_Click compares against this textbox, not against
            ' _sourceName.
            Me.txtSourceName.Text = Value
        End Set
    End Property

    ''' Gets the name of the destination
    Public ReadOnly Property DestinationName() As String
        Get
            ' Stays Nothing until OK passes every rule.
            Return Me._destinationName
        End Get
    End Property

#End Region

#Region " Private Methods "
    ''' Invoked after the "OK" button has been click
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim CanClose As Boolean = False
        ' Trimming means that surrounding spaces count neither toward length nor in comparisons; "
        ' Report  " is checked as "Report".
        Dim txtName As String = txtDestinationName.Text.Trim
        ' Of the objects built here, only _defaultReferenceMapping is read later, by the existence
        ' check for index 6.
        If Not _isColumnMappingTemplate Then
            If _index = _domainMappingIndex Then  'Domain MApping
                _permissionsMappingManager = UserMappingSettings.CreateInstance("", False, True, False, False)
            ElseIf _index = _userMappingIndex Then  'User Mapping
                _permissionsMappingManager = UserMappingSettings.CreateInstance("", True, False, False, False)
            ElseIf _index = _referenceColumnIndex Then  'Default Reference
                _defaultReferenceMapping = New DefaultReferenceMapping(False)
            Else
                ' Reached for every other index, such as column definitions, site template or
                ' favorite.
                _permissionsMappingManager = UserMappingSettings.CreateInstance("", False, False, True, False)
            End If
        End If

        ' The first matching rule wins; CanClose stays False, so the dialog remains open for
        ' another try.
        If txtName.Length = 0 Then
            MessageBox.Show(My.Resources.EmptyNameError, My.Resources.CopyTemplate, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ElseIf txtName.Length > 100 Then
            MessageBox.Show(My.Resources.NameExceededError, My.Resources.CopyTemplate, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ElseIf String.Compare(txtName, Me.txtSourceName.Text, True) = 0 Then
            MessageBox.Show(My.Resources.SameNameError, My.Resources.CopyTemplate, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ElseIf txtName = Pelvera.Windows.Application.CoreConstants.DefaultFolder Or txtName = "ListDefinitions" Then
            MessageBox.Show("Copying to the given template name is not allowed", My.Resources.CopyTemplate, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf txtName.StartsWith(Pelvera.Windows.Application.CoreConstants.DefaultFolder) Then
            MessageBox.Show(My.Resources.DefaultFolderError, My.Resources.CopyTemplate, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ElseIf txtName.Contains(Pelvera.Windows.Application.CoreConstants.DefaultFolder) Then
            MessageBox.Show(My.Resources.ContainsDefaultFolderError, My.Resources.CopyTemplate, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ElseIf TaskManagerBase.IsValidFileName(txtName) = False Then
            MessageBox.Show(Me, String.Format(My.Resources.InvalidName, Pelvera.Dockit.UIManagement.My.Resources.ProductShortName), My.Resources.CopyTemplate, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf _index = _domainMappingIndex AndAlso System.IO.File.Exists(TaskManagerBase.DomainMappingFolderPath & "\" & txtName & CoreConstants.FileExtension) Then
            MessageBox.Show(My.Resources.The_Column_mapping_template & txtName & My.Resources.already_exist, My.Resources.CopyTemplate, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Clearing the box makes the user type a different name.
            txtDestinationName.Text = ""
        ElseIf _index = _userMappingIndex AndAlso System.IO.File.Exists(TaskManagerBase.UserMappingFolderpath & "\" & txtName & CoreConstants.FileExtension) Then
            MessageBox.Show(My.Resources.The_Column_mapping_template & txtName & My.Resources.already_exist, My.Resources.CopyTemplate, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDestinationName.Text = ""
        ElseIf _index = _columnMappingIndex AndAlso System.IO.File.Exists(TaskManagerBase.ColumnMappingFolderPath & "\" & txtName & CoreConstants.FileExtension) Then
            MessageBox.Show(My.Resources.The_Column_mapping_template & txtName & My.Resources.already_exist, My.Resources.CopyTemplate, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDestinationName.Text = ""
        ElseIf _index = _referenceColumnIndex AndAlso _defaultReferenceMapping.Exists(txtName) Then
            MessageBox.Show(My.Resources.The_Column_mapping_template & txtName & My.Resources.already_exist, My.Resources.CopyTemplate, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDestinationName.Text = ""
        ElseIf _index = _columnDefinitionsIndex AndAlso File.Exists(TaskManagerBase.ColumnCreationOptionsFolderPath & "\" & txtName & CoreConstants.FileExtension) Then
            MessageBox.Show(My.Resources.The_Column_mapping_template & txtName & My.Resources.already_exist, My.Resources.CopyTemplate, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDestinationName.Text = ""
        ElseIf _index = _siteTemplateMappingIndex AndAlso File.Exists(TaskManagerBase.ListCreationOptionFolderPath & "\" & txtName & CoreConstants.FileExtension) Then
            MessageBox.Show(My.Resources.The_Column_mapping_template & txtName & My.Resources.already_exist, My.Resources.CopyTemplate, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDestinationName.Text = ""
        Else
            CanClose = True
        End If
        If CanClose Then
            Try
                Me._destinationName = txtDestinationName.Text.Trim
                Cursor.Current = Cursors.WaitCursor
            Catch ex As Exception
                ' Logs with DestinationName, which is already set unless the assignment itself
                ' threw.
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Save the template with Name - {0}. Error message - {1}", DestinationName, ex.Message)
            Finally
                ' Sits in Finally, so a passing name sets OK even when the Try block throws;
                ' setting DialogResult closes a modal form.
                Me.DialogResult = DialogResult.OK
            End Try
        End If
    End Sub
#End Region

End Class
End Namespace
