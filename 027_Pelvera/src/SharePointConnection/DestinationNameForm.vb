' Collects a destination name and group for a SharePoint mapping and lets the dialog close with OK
' only once the name passes validation. The constructor stores the starting group, and the Load
' handler applies it to the group combo box and centres the form. On OK, the trimmed name goes
' through a chain of checks in which the first failure shows a warning and keeps the dialog open.
' When every check passes, the name is stored, and callers read it back through DestinationName
' along with the combo index through GroupId.
Imports TaskWizard
Namespace SharePointConnection
Public Class DestinationNameForm

    ''' <summary>
    ''' Group index passed to the constructor, copied into the combo box when the form loads; later
    ''' changes in the combo are not written back here.
    ''' </summary>
    Private _selectedGroup As Integer = 0
    ''' <summary>
    ''' Used only for group index 4, where its name list stands in for the existence lookup used by
    ''' the other groups.
    ''' </summary>
    Private reservedNames As New AppEnvironmentHost.CharacterConverter()
    Private _InputText As String
    Private _DestinationName As String
    Private _GroupName As String
    Private _Status As String
    Private _PermissionMappingSettings As Pelvera.DocKIT.Controls.PermissionsMappingSettings
    Private _UserMappingSettings As Pelvera.DocKIT.Controls.MappingSettings

    Sub New(ByVal selectedGroup As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _selectedGroup = selectedGroup
    End Sub
    Public ReadOnly Property DestinationName() As String
        Get
            Return _DestinationName
        End Get
    End Property

    ''' <summary>
    ''' Reads the combo box live rather than the constructor value, so it reflects whatever group
    ''' the user picked last.
    ''' </summary>
    Public ReadOnly Property GroupId() As Integer
        Get
            Return Me.cboGroup.SelectedIndex
        End Get
    End Property

    ''' <summary>
    ''' The settings object is created from the trimmed name and group before any check runs, with
    ''' the two flags matching the Exists call for the same index.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim bReturn As Boolean = False

        Dim sTemp As String = Me.txtDestinationName.Text.Trim()
        If Me.cboGroup.SelectedIndex = 0 Then
            _UserMappingSettings = Pelvera.DocKIT.Controls.MappingSettings.Create(sTemp)
        ElseIf Me.cboGroup.SelectedIndex = 1 Then
            _PermissionMappingSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.Create(sTemp, False, True)
        ElseIf Me.cboGroup.SelectedIndex = 2 Then
            _PermissionMappingSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.Create(sTemp, True, False)
        Else
            _PermissionMappingSettings = Pelvera.DocKIT.Controls.PermissionsMappingSettings.Create(sTemp, False, False)
        End If

        ' The ElseIf chain stops at the first failing rule, so each click shows at most one
        ' message; a 100-character name passes the length rule and a 101-character name fails it.
        If sTemp.Length = 0 Then
            MessageBox.Show(UiText.NameEmptyMessage(), UiText.DestinationInputTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf sTemp.Length > 100 Then
            MessageBox.Show(UiText.NameTooLongMessage(), UiText.DestinationInputTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf Me.cboGroup.SelectedIndex = 1 AndAlso Pelvera.DocKIT.Controls.PermissionsMappingSettings.Exists(sTemp, False, True) Then
            MessageBox.Show(UiText.MappingExistsPrefix() + sTemp + UiText.MappingExistsSuffix(), UiText.DestinationInputTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf Me.cboGroup.SelectedIndex = 2 AndAlso Pelvera.DocKIT.Controls.PermissionsMappingSettings.Exists(sTemp, True, False) Then
            MessageBox.Show(UiText.MappingExistsPrefix() + sTemp + UiText.MappingExistsSuffix(), UiText.DestinationInputTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf Me.cboGroup.SelectedIndex = 3 AndAlso Pelvera.DocKIT.Controls.PermissionsMappingSettings.Exists(sTemp, False, False) Then
            MessageBox.Show(UiText.MappingExistsPrefix() + sTemp + UiText.MappingExistsSuffix(), UiText.DestinationInputTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf Me.cboGroup.SelectedIndex = 0 AndAlso Pelvera.DocKIT.Controls.MappingSettings.Exists(sTemp) Then
            MessageBox.Show(UiText.MappingExistsPrefix() + sTemp + UiText.MappingExistsSuffix(), UiText.DestinationInputTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf Me.cboGroup.SelectedIndex = 4 AndAlso reservedNames.GetNames().Contains(sTemp) Then
            MessageBox.Show(UiText.MappingExistsPrefix() + sTemp + UiText.MappingExistsSuffix(), UiText.DestinationInputTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf sTemp = UiText.InvalidToken() Or sTemp = UiText.InvalidName() Then
            MessageBox.Show(UiText.InvalidNameMessage(), UiText.DestinationInputTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf sTemp.StartsWith(UiText.InvalidToken()) Then
            MessageBox.Show(UiText.InvalidStartMessage(), UiText.DestinationInputTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf sTemp.Contains(UiText.InvalidToken()) Then
            MessageBox.Show(UiText.InvalidCharacterMessage(), UiText.DestinationInputTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf Not NameRules.PathRules.IsValidName(sTemp) Then
            MessageBox.Show(Me, String.Format(UiText.InvalidCharactersFormat(), UiText.InvalidCharactersList()), UiText.DestinationInputTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            bReturn = True
        End If

        ' When any check fails, DialogResult stays unset and the modal dialog remains open for
        ' another try.
        If bReturn Then
            Try
                Me._DestinationName = Me.txtDestinationName.Text.Trim()
                Cursor.Current = Cursors.WaitCursor

            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ErrorLogSource(), UiText.ErrorLogFormat(), Me.DestinationName, ex.Message)
            Finally
                ' Set in Finally so the dialog still closes with OK even if storing the name
                ' throws after validation has passed.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Halves the gap between the primary screen and the form; for a 1920-wide screen and a
    ''' 401-wide form, (1519)/2 is 759.5, which CInt rounds to the even value 760.
    ''' </summary>
    Private Sub centerform()
        Dim iWidth, iHeight As Integer
        iWidth = Screen.PrimaryScreen.Bounds.Width
        iHeight = Screen.PrimaryScreen.Bounds.Height

        Dim iX, iY As Integer
        iX = iWidth - MyBase.Width
        iY = iHeight - MyBase.Height

        MyBase.Location = New Point(CInt(iX / 2), CInt(iY / 2))
    End Sub
    ''' <summary>
    ''' The combo index is set before centring, and an out-of-range constructor value would fail
    ''' here.
    ''' </summary>
    Private Sub DestinationInput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cboGroup.SelectedIndex = _selectedGroup
        Call Me.centerform()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click

    End Sub
End Class
End Namespace
