' A dialog that lets the user pick or type a mapping profile name, checks it and returns it
' through DestinationName once the dialog closes with OK. The three-argument constructor supplies
' the current profile, the list of existing profiles and whether the dialog was opened from the
' map-profile flow. Load fills the combo box from that list and prefills the current name. The OK
' handler runs the typed name through a chain of rules. In the map-profile flow it asks before
' overwriting a saved template, and on acceptance it stores the trimmed name and sets DialogResult
' to OK.
#Region "Namespace Imports"

Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Pelvera.DocKIT.Controls
Imports Pelvera.Windows.Application.Logging
Imports App.FieldMapping

#End Region

Namespace App.CredentialPrompts
Public Class MappingDestinationDialog

#Region "Local Variables"

    Private dest As String
    Private dList As ComboBox.ObjectCollection
    Private editMode As Boolean
    ''' <summary>
    ''' Prefilled into the combo box on load unless it is one of the two reserved names.
    ''' </summary>
    Private selectedProfileName As String = String.Empty
    ''' <summary>
    ''' When True, OK asks for confirmation before reusing a name whose template is already saved.
    ''' </summary>
    Private isFromMapProfile As Boolean = False
    Private allMappingProfiles As List(Of String)
    ''' <summary>
    ''' Set only when OK is accepted, so DestinationName stays Nothing if the dialog closes any
    ''' other way.
    ''' </summary>
    Private profileName As String
    Private mset As MappingSettings

#End Region

#Region "Constructors"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal selectedProfileName_ As String, ByVal allProfilesList_ As List(Of String), ByVal isFromMapProfile_ As Boolean)

        'initialise the designer window.
        InitializeComponent()

        'fill the data through the constructor.
        Me.selectedProfileName = selectedProfileName_
        Me.isFromMapProfile = isFromMapProfile_
        Me.allMappingProfiles = allProfilesList_

    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property DestinationName() As String
        Get
            Return profileName
        End Get
    End Property

#End Region

#Region "Private Methods"

    Private Sub CenterForm()
        Dim screenWidth As Integer
        Dim screenHeight As Integer
        screenWidth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        screenHeight = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        Dim x As Integer = screenWidth - Me.Width
        Dim y As Integer = screenHeight - Me.Height
        Me.Location = New System.Drawing.Point(CInt(x / 2), CInt(y / 2))
    End Sub

    ''' <summary>
    ''' Only the first failing rule shows its warning. A failure leaves the dialog open, because
    ''' DialogResult is set only when okClick becomes True.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim okClick As Boolean = False
        Dim name As String = cboDestination.Text.Trim()
        mset = MappingSettings.__n7c6805c69d6f2747d1d935f8(name)
        'If user clicks on OK button after clearing the profile name, show validation message
        If name.Length = 0 Then
            MessageBox.Show(FormulaStrings.dnz(), FormulaStrings.doa(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            'To check whether user entered any of the reserved names as profile name
        ElseIf String.Equals(name, FormulaStrings.bqr(), StringComparison.InvariantCultureIgnoreCase) OrElse _
            String.Equals(name, FormulaStrings.bqp(), StringComparison.InvariantCultureIgnoreCase) Then
            ' Reserved names, compared ignoring case, get the same warning as an empty name.
            MessageBox.Show(FormulaStrings.dnz(), FormulaStrings.doa(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf name.Length > 100 Then
            MessageBox.Show(FormulaStrings.dob(), FormulaStrings.doa(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf (name = FormulaStrings.cag()) Or (name = FormulaStrings.cah()) Then
            MessageBox.Show(FormulaStrings.doc(), FormulaStrings.doa(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf name.StartsWith(FormulaStrings.cag()) Then
            MessageBox.Show(FormulaStrings.dod(), FormulaStrings.doa(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf name.Contains(FormulaStrings.cag()) Then
            MessageBox.Show(FormulaStrings.doe(), FormulaStrings.doa(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf Not AppDataPaths.CanBeFileName(name) Then
            MessageBox.Show(Me, String.Format(FormulaStrings.cal(), FormulaStrings.dof()), FormulaStrings.doa(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            'ask before overwriting an existing mapping profile
            If isFromMapProfile And MappingSettings.IsTemplateSaved(name) Then
                Dim answer As DialogResult = MessageBox.Show(FormulaStrings.dog() & name & FormulaStrings.doh(), FormulaStrings.btg(), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                If answer = Windows.Forms.DialogResult.Yes Then
                    okClick = True
                Else
                    ' Answering No returns focus to the combo box and leaves the dialog open so
                    ' the name can be changed.
                    cboDestination.Focus()
                    Exit Sub
                End If
            Else
                okClick = True
            End If
        End If

        If okClick Then
            Try
                ' Reads the same trimmed text that was validated above.
                profileName = cboDestination.Text.Trim()
                Cursor.Current = Cursors.WaitCursor
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.doi(), FormulaStrings.doj(), DestinationName, ex.Message)
            Finally
                ' Runs whether or not the Try block completed, and setting DialogResult closes the
                ' modal dialog.
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End Try
        End If

    End Sub

    Private Sub Destination_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load reads allMappingProfiles, which only the three-argument constructor sets.
        If (allMappingProfiles.Count > 0) Then
            For Each item As String In allMappingProfiles
                ' Reserved names are left out so they cannot be picked; other entries keep their
                ' list order.
                If Not String.Equals(item, FormulaStrings.bqr(), StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(item, FormulaStrings.bqp(), StringComparison.InvariantCultureIgnoreCase) Then
                    cboDestination.Items.Add(item)
                End If
            Next
        End If
        ' IIf evaluates both branches and returns Object, which is converted to String here. A
        ' reserved current profile shows as an empty box.
        cboDestination.Text = IIf((String.Equals(selectedProfileName, FormulaStrings.bqr(), StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(selectedProfileName, FormulaStrings.bqp(), StringComparison.InvariantCultureIgnoreCase)), String.Empty, selectedProfileName)
    End Sub

    Private Sub cboDestination_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDestination.SelectedIndexChanged

    End Sub

#End Region

End Class

End Namespace
