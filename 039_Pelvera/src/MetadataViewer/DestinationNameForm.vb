' Collects and validates a new name for an item whose current name the caller passes in, and hands
' back the accepted name through DestinationName. The constructor fills the source-name box and
' stores the MustShow flag and the Source selector. The OK handler runs a fixed series of checks
' on the trimmed input, and the first one that fails shows a warning and leaves the dialog open.
' Only when every check passes does it store the name and set DialogResult to OK.
Imports System.IO
Imports Pelvera.XPlica

Namespace MetadataViewer
Public Class DestinationNameForm
    Private m_sourceName As String
    Private m_destinationName As String
    Private m_oldName As String
    Private m_newName As String
    Private MapSettings As UserMappingSettings
    ''' <summary>
    ''' Set from the constructor's bIsProfile argument; while True, the per-Source setup at the
    ''' start of the OK handler is skipped.
    ''' </summary>
    Private MustShow As Boolean = True
    ''' <summary>
    ''' Compared against the MPF_ values and wiki (0 to 6) to choose which store is checked for an
    ''' existing mapping of the same name.
    ''' </summary>
    Private Source As Integer
    Private MPF_USERS As Integer = 0
    Private MPF_PROFILES As Integer = 1
    Private MPF_UPS As Integer = 2
    Private MPF_OWD As Integer = 3
    Private MPF_COL As Integer = 4
    Private MPF_DG As Integer = 5
    Private wiki As Integer = 6
#Region "  Windows Form Designer generated code  "

    Public Sub New(ByVal strSourceName As String, Optional ByVal bIsProfile As Boolean = True, Optional ByVal _Source As Integer = 0)
        MyBase.New()


        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' This must come after InitializeComponent, because the SourceName setter writes into
        ' txtSourceName, which does not exist until then.
        Me.SourceName = strSourceName
        MustShow = bIsProfile
        Source = _Source


    End Sub

#End Region

    Public Property SourceName() As String
        Get
            Return m_sourceName
        End Get
        Set(ByVal Value As String)
            ' The field and the text box are kept in step, and the unchanged-name check compares
            ' against the text box.
            m_sourceName = Value
            txtSourceName.Text = Value
        End Set
    End Property

    Public ReadOnly Property DestinationName() As String
        Get
            ' This stays Nothing unless OK passes every check, so callers should read it only
            ' after a DialogResult of OK.
            Return m_destinationName
        End Get
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim bSuccess As Boolean = False
        Dim newName As String = txtDestinationName.Text.Trim
        ' When MustShow is False, each Source gets its own setup, and the wiki case creates the
        ' ColumnDataStore used by the duplicate check further down; sources 0, 3, 4 and 5 take the
        ' Else branch.
        If MustShow Then
        ElseIf Source = MPF_PROFILES Then
            MapSettings = UserMappingSettings.Create("", False, True, False)
        ElseIf Source = MPF_UPS Then
            MapSettings = UserMappingSettings.Create("", True, False, False)
        ElseIf Source = wiki Then
            ColumnDataStore = New AppHost.DataSourceHelper
        Else
            MapSettings = UserMappingSettings.Create("", False, False, True)
        End If
        ' The checks run in this order and stop at the first match; for example, "  ab  " becomes
        ' "ab" after trimming, and a 101-character name is rejected while a 100-character one goes
        ' on.
        If newName.Length = 0 Then
            MessageBox.Show(ResourceStrings.Strings2.GetNameEmptyMessage(), ResourceStrings.Strings2.GetRenameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf newName.Length > 100 Then
            MessageBox.Show(ResourceStrings.Strings2.GetNameTooLongMessage(), ResourceStrings.Strings2.GetRenameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf String.Compare(newName, txtSourceName.Text, True) = 0 Then
            MessageBox.Show(ResourceStrings.Strings2.GetNameUnchangedMessage(), ResourceStrings.Strings2.GetRenameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf newName = ResourceStrings.Strings2.GetReservedPrefix() Or newName = ResourceStrings.Strings2.GetReservedName() Then
            MessageBox.Show(ResourceStrings.Strings2.GetReservedNameMessage(), ResourceStrings.Strings2.GetRenameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf newName.StartsWith(ResourceStrings.Strings2.GetReservedPrefix()) Then
            MessageBox.Show(ResourceStrings.Strings2.GetReservedPrefixMessage(), ResourceStrings.Strings2.GetRenameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf newName.Contains(ResourceStrings.Strings2.GetReservedPrefix()) Then
            MessageBox.Show(ResourceStrings.Strings2.GetReservedTextMessage(), ResourceStrings.Strings2.GetRenameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf Not AppHost.AccountSettingsStore.IsValidObjectName(newName) Then
            Dim Strng As String = ResourceStrings.Strings2.GetInvalidCharactersList()
            MessageBox.Show(Me, String.Format(ResourceStrings.Strings2.GetInvalidCharactersFormat(), Strng), ResourceStrings.Strings2.GetRenameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf Source = MPF_PROFILES AndAlso File.Exists(String.Concat(AppHost.AccountSettingsStore.GetProfilesMappingPath(), ResourceStrings.Strings2.GetPathSeparator(), newName, ResourceStrings.Strings2.GetMappingFileExtension())) Then
            MessageBox.Show(ResourceStrings.Strings2.GetMappingExistsPrefix() + newName + ResourceStrings.Strings2.GetMappingExistsSuffix(), ResourceStrings.Strings2.GetRenameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDestinationName.Text = ""
        ElseIf Source = MPF_UPS AndAlso File.Exists(String.Concat(AppHost.AccountSettingsStore.GetUpsMappingPath(), ResourceStrings.Strings2.GetPathSeparator(), newName, ResourceStrings.Strings2.GetMappingFileExtension())) Then
            MessageBox.Show(ResourceStrings.Strings2.GetMappingExistsPrefix() + newName + ResourceStrings.Strings2.GetMappingExistsSuffix(), ResourceStrings.Strings2.GetRenameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDestinationName.Text = ""
        ElseIf Source = MPF_USERS AndAlso File.Exists(String.Concat(AppHost.AccountSettingsStore.GetMappingPath(), ResourceStrings.Strings2.GetPathSeparator(), newName, ResourceStrings.Strings2.GetMappingFileExtension())) Then
            MessageBox.Show(ResourceStrings.Strings2.GetMappingExistsPrefix() + newName + ResourceStrings.Strings2.GetMappingExistsSuffix(), ResourceStrings.Strings2.GetRenameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDestinationName.Text = ""
        ElseIf Source = wiki AndAlso ColumnDataStore.IsGroupMappingName(newName) Then
            MessageBox.Show(ResourceStrings.Strings2.GetMappingExistsPrefix() + newName + ResourceStrings.Strings2.GetMappingExistsSuffix(), ResourceStrings.Strings2.GetRenameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDestinationName.Text = ""
        ElseIf Source = MPF_COL AndAlso File.Exists(String.Concat(AppHost.AccountSettingsStore.GetChkInColMappingPath(), ResourceStrings.Strings2.GetPathSeparator(), newName, ResourceStrings.Strings2.GetMappingFileExtension())) Then
            MessageBox.Show(ResourceStrings.Strings2.GetMappingExistsPrefix() + newName + ResourceStrings.Strings2.GetMappingExistsSuffix(), ResourceStrings.Strings2.GetRenameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDestinationName.Text = ""
        ElseIf Source = MPF_OWD AndAlso File.Exists(String.Concat(AppHost.AccountSettingsStore.GetOwdMappingPath(), ResourceStrings.Strings2.GetPathSeparator(), newName, ResourceStrings.Strings2.GetMappingFileExtension())) Then
            MessageBox.Show(ResourceStrings.Strings2.GetMappingExistsPrefix() + newName + ResourceStrings.Strings2.GetMappingExistsSuffix(), ResourceStrings.Strings2.GetRenameCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDestinationName.Text = ""
        Else
            bSuccess = True
        End If
        If bSuccess Then
            Try
                ' The text is read again and trimmed, which gives the same value as newName.
                m_destinationName = txtDestinationName.Text.Trim
                Cursor.Current = Cursors.WaitCursor
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ResourceStrings.Strings2.GetFormName(), ResourceStrings.Strings2.GetRenameErrorFormat(), DestinationName, ex.Message)
            Finally
                ' Because this is in Finally, the dialog reports OK even when the catch block has
                ' logged an error.
                DialogResult = Windows.Forms.DialogResult.OK
            End Try
        End If
    End Sub

End Class
End Namespace
