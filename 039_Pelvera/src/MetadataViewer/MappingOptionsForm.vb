' A dialog that asks for a destination name for one of seven settings groups, which the user picks
' in GroupComboBox, and accepts the name only if it passes validation. The constructor takes the
' starting group, and Load turns it into a combo selection. Save builds a settings object for the
' chosen group. It then checks the name in a fixed order, and the first failed check shows a
' warning and leaves the dialog open. On success it stores the trimmed name and sets DialogResult
' to OK, after which callers read SavedDestinationName and SelectedGroupName.
Imports System.Windows.Forms

Namespace MetadataViewer
Partial Public Class MappingOptionsForm

    Private pendingName As String
    ''' <summary>
    ''' Set only on a successful save, so it stays Nothing if the user never passes validation.
    ''' </summary>
    Private savedName As String
    Private previousName As String
    Private groupText As String
    Private userMappingSettings As Pelvera.XPlica.UserMappingSettings
    Private mappingSettings As Pelvera.XPlica.MappingSettings
    Private columnCreationOptions As Pelvera.XPlica.ColumnCreationOptionsmanager
    Private listTemplateOptions As Pelvera.XPlica.ListTemplateOptionsManager
    ''' <summary>
    ''' Holds the group passed to the constructor until Load maps it to a combo position.
    ''' </summary>
    Dim initialGroupIndex As Integer
    ''' <summary>
    ''' These values are the Case labels in Load, and each one matches the combo position it
    ''' selects.
    ''' </summary>
    Dim indexMapping As Integer = 0
    Dim indexUserMapping As Integer = 1
    Dim indexGroupMapping As Integer = 2
    Dim indexListTemplate As Integer = 3
    Dim indexColumnCreation As Integer = 4
    Dim indexUnused As Integer = 7
    Dim indexDataSource As Integer = 5
    Dim indexProfileSettings As Integer = 6
    ''' <summary>
    ''' initialGroup is only stored here, because the combo is not selected until Load runs.
    ''' </summary>
    Public Sub New(ByVal initialGroup As Integer)
        InitializeComponent()
        initialGroupIndex = initialGroup
    End Sub

    Public ReadOnly Property SavedDestinationName() As String
        Get
            Return (savedName)
        End Get
    End Property
    Public ReadOnly Property SelectedGroupName() As String
        Get
            ' Returns the text of the current combo item, which is set once Load has chosen a
            ' selection.
            Return (Me.GroupComboBox.SelectedItem.ToString)
        End Get
    End Property

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        Dim isValid As Boolean = False
        ' This trimmed value is used for every check below, so a name made only of spaces counts
        ' as blank.
        Dim destinationName As String = Me.txtDestinationName.Text.Trim()

        ' The three user-mapping groups share one type and differ only by which flag is True:
        ' index 1 gives (False, True, False), index 2 gives (True, False, False), and index 6
        ' gives (False, False, True). The same triplets are passed to Exists below, so duplicates
        ' are only looked for within the selected group.
        If Me.GroupComboBox.SelectedIndex = 1 Then
            userMappingSettings = Pelvera.XPlica.UserMappingSettings.Create(destinationName, False, True, False)
        ElseIf Me.GroupComboBox.SelectedIndex = 2 Then
            userMappingSettings = Pelvera.XPlica.UserMappingSettings.Create(destinationName, True, False, False)
        ElseIf Me.GroupComboBox.SelectedIndex = 0 Then
            mappingSettings = Pelvera.XPlica.MappingSettings.Create(destinationName)
        ElseIf Me.GroupComboBox.SelectedIndex = 5 Then
            ' The helper created here is the object whose NameExists runs the index-5 duplicate
            ' check below.
            ColumnDataStore = New AppHost.DataSourceHelper()
        ElseIf Me.GroupComboBox.SelectedIndex = 4 Then
            columnCreationOptions = New Pelvera.XPlica.ColumnCreationOptionsmanager
        ElseIf Me.GroupComboBox.SelectedIndex = 6 Then
            userMappingSettings = Pelvera.XPlica.UserMappingSettings.Create(destinationName, False, False, True)
        Else
            ' Any index not handled above, which is 3 in normal use, is treated as a list
            ' template.
            listTemplateOptions = Pelvera.XPlica.ListTemplateOptionsManager.Create(destinationName)
        End If
        ' Only the first matching branch runs. For example, "   " trims to "" and gets the blank
        ' warning, while a 101-character name gets the length warning.
        If destinationName.Length = 0 Then
            MessageBox.Show(Languages.Translation("msgblankstringdest"), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtDestinationName.Focus()
            Exit Sub
        ElseIf destinationName.Length > 100 Then
            MessageBox.Show(Languages.Translation("msgstringlengthex"), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        ElseIf Me.GroupComboBox.SelectedIndex = 1 AndAlso Pelvera.XPlica.UserMappingSettings.Exists(destinationName, False, True, False) Then
            MessageBox.Show(String.Concat(Languages.Translation("msgexists5"), destinationName, Languages.Translation("msgalreadyexists")), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf Me.GroupComboBox.SelectedIndex = 2 AndAlso Pelvera.XPlica.UserMappingSettings.Exists(destinationName, True, False, False) Then
            MessageBox.Show(String.Concat(Languages.Translation("msgexists5"), destinationName, Languages.Translation("msgalreadyexists")), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        ElseIf Me.GroupComboBox.SelectedIndex = 6 AndAlso Pelvera.XPlica.UserMappingSettings.Exists(destinationName, False, False, True) Then
            MessageBox.Show(String.Concat(Languages.Translation("msgexists5"), destinationName, Languages.Translation("msgalreadyexists")), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        ElseIf Me.GroupComboBox.SelectedIndex = 0 AndAlso Pelvera.XPlica.MappingSettings.Exists(destinationName) Then
            MessageBox.Show(String.Concat(Languages.Translation("msgexists5"), destinationName, Languages.Translation("msgalreadyexists")), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        ElseIf Me.GroupComboBox.SelectedIndex = 5 AndAlso ColumnDataStore.NameExists(destinationName) Then
            MessageBox.Show(String.Concat(Languages.Translation("msgexists5"), destinationName, Languages.Translation("msgalreadyexists")), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf Me.GroupComboBox.SelectedIndex = 4 AndAlso Pelvera.XPlica.ColumnCreationOptionsmanager.Exists(destinationName) Then
            MessageBox.Show(String.Concat(Languages.Translation("msgexists5"), destinationName, Languages.Translation("msgalreadyexists")), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf Me.GroupComboBox.SelectedIndex = 3 AndAlso Pelvera.XPlica.ListTemplateOptionsManager.Exists(destinationName) Then
            MessageBox.Show(String.Concat(Languages.Translation("msgexists5"), destinationName, Languages.Translation("msgalreadyexists")), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf destinationName = Languages.Translation("string1") Or destinationName = Languages.Translation("string2") Then
            MessageBox.Show(Languages.Translation("msgcnntunrsrvd"), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf destinationName.StartsWith(Languages.Translation("string1")) Then
            MessageBox.Show(Languages.Translation("msgcdpassed"), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf destinationName.Contains(Languages.Translation("string1")) Then
            MessageBox.Show(Languages.Translation("msgcdnvcer"), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf Not AppHost.AccountSettingsStore.IsValidName(destinationName) Then
            MessageBox.Show(Me, String.Format(Languages.Translation("msgin_W"), Languages.Translation("lblname")), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            ' Any branch that shows a warning leaves isValid False, so nothing is saved.
            isValid = True
        End If
        If isValid Then
            Try
                ' The text box is trimmed again here, which gives the same value as
                ' destinationName.
                savedName = Me.txtDestinationName.Text.Trim()
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(Languages.Translation("msg_a_Le"), Languages.Translation("msg21"), New Object(1) {Me.SavedDestinationName, ex.Message})
            Finally
                ' This runs in Finally, so the result is OK even if the Try block throws. Setting
                ' DialogResult on a modal form closes it.
                DialogResult = Windows.Forms.DialogResult.OK
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Centers on the primary screen only. For example, a 1920-pixel-wide screen and a
    ''' 399-pixel-wide form leave 1521 pixels, and CInt(760.5) rounds to even, giving x = 760.
    ''' </summary>
    Private Sub CenterToScreen()
        Dim screenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim screenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
        Dim freeWidth As Integer = screenWidth - Me.Width
        Dim freeHeight As Integer = screenHeight - Me.Height
        Me.Location = New Point(CInt(freeWidth / 2), CInt(freeHeight / 2))
    End Sub

    Private Sub frmPolicy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Selecting 0 first means an initialGroup matching no Case, such as 7, still leaves group
        ' 0 selected.
        Me.GroupComboBox.SelectedIndex = 0
        Call CenterToScreen()
        Select Case initialGroupIndex
            Case indexMapping
                Me.GroupComboBox.SelectedIndex = 0
            Case indexUserMapping
                Me.GroupComboBox.SelectedIndex = 1
            Case indexGroupMapping
                Me.GroupComboBox.SelectedIndex = 2
            Case indexListTemplate
                Me.GroupComboBox.SelectedIndex = 3
            Case indexColumnCreation
                Me.GroupComboBox.SelectedIndex = 4
            Case indexDataSource
                Me.GroupComboBox.SelectedIndex = 5
            Case indexProfileSettings
                Me.GroupComboBox.SelectedIndex = 6
        End Select
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    End Sub

End Class
End Namespace
