' Windows Forms dialog where the user picks a property name, then a source type, then either a
' source from a list or a value typed into a text box. The choices cascade through events. Load
' fills the property names from List and selects the first one. That change rebuilds the
' source-type choices and selects the first one. That change in turn fills or hides the source
' list. The caller must set List and MetadataList before the form loads, because they are read
' only at load time and when a source type is picked.
Imports Pelvera.Dockit.AllList.Updating.Model
Imports System.Collections.Generic
Imports System.Web.Services.Protocols

Namespace Pelvera.Dockit.AllList.UIManagement
Public Class SystemFieldsSettings

    Dim _Collection() As String
    Dim _DestinationColumns As New ArrayList
    Dim _hasDocKITServices As Boolean = False
    Dim _Credentials As System.Net.ICredentials
    Private SystemFields As New List(Of String)
    Public Property tasksettings As TaskSettings
    ''' <summary>
    ''' Property names offered in cbo_PropertyName; read only once, when the form loads.
    ''' </summary>
    Public Property List As List(Of String) = New List(Of String)
    Private _isDefault As Boolean = False
    Private _option As Integer

#Region "Properties"
    Private _metadataList As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Entries copied into cbosource whenever the Get source type is chosen.
    ''' </summary>
    Public Property MetadataList As List(Of String)
        Get
            Return _metadataList
        End Get
        Set(ByVal value As List(Of String))
            _metadataList = value
        End Set
    End Property

    Private _filePropertiesList As List(Of String) = New List(Of String)
    Public Property FilePropertiesList As List(Of String)
        Get
            Return _filePropertiesList
        End Get
        Set(ByVal value As List(Of String))
            _filePropertiesList = value
        End Set
    End Property

#End Region

#Region ""

    ''' <summary>
    ''' Stores the web-services flag before the designer-built controls are created.
    ''' </summary>
    Public Sub New(ByVal hasWebServices As Boolean)
        _hasDocKITServices = hasWebServices
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Private Sub SystemFieldsSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        For Each item As String In Me.List
            Me.cbo_PropertyName.Items.Add(item)
        Next

        ' With an empty List nothing is selected, so the source-type and source boxes stay empty.
        If (Me.cbo_PropertyName.Items.Count > 0) Then

            Me.cbo_PropertyName.SelectedIndex = 0
            Me.CboSourceType.SelectedIndex = 0
        End If

    End Sub

#Region "Functionality"


    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

    End Sub

    Private Sub cbo_PropertyName_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_PropertyName.SelectedIndexChanged

        CboSourceType.Items.Clear()


        ' The choices depend on the position of the property in List, not on its text. For
        ' example, index 1 gives Range, Get, Set and Workflow, while index 4, 5 or any later index
        ' gives only Get, Set and script code. For indexes 0 to 3 the Range option comes first, so
        ' selecting index 0 below picks Range for them and Get for the rest.
        Select Case cbo_PropertyName.SelectedIndex
            Case 0
                CboSourceType.Items.AddRange(New String() {System.Resources.Locale.SourceTypeRange, System.Resources.Locale.SourceTypeGet, System.Resources.Locale.SourceTypeSet})
            Case 1
                CboSourceType.Items.AddRange(New String() {System.Resources.Locale.SourceTypeRange, System.Resources.Locale.SourceTypeGet, System.Resources.Locale.SourceTypeSet, System.Resources.Locale.Workflow})
            Case 2
                CboSourceType.Items.AddRange(New String() {System.Resources.Locale.SourceTypeRange, System.Resources.Locale.SourceTypeGet, System.Resources.Locale.SourceTypeSet, ResLocal.Workflows.Workflow.TypeScriptCode})
            Case 3
                CboSourceType.Items.AddRange(New String() {System.Resources.Locale.SourceTypeRange, System.Resources.Locale.SourceTypeGet, System.Resources.Locale.SourceTypeSet, ResLocal.Workflows.Workflow.TypeScriptCode, System.Resources.Locale.Workflow})
            Case 4, 5
                CboSourceType.Items.AddRange(New String() {System.Resources.Locale.SourceTypeGet, System.Resources.Locale.SourceTypeSet, ResLocal.Workflows.Workflow.TypeScriptCode})
            Case Else
                CboSourceType.Items.AddRange(New String() {System.Resources.Locale.SourceTypeGet, System.Resources.Locale.SourceTypeSet, ResLocal.Workflows.Workflow.TypeScriptCode})
        End Select

        CboSourceType.SelectedIndex = 0

    End Sub

    Private Sub CboSourceType_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboSourceType.SelectedIndexChanged


        ' Matches the selected text against the localized labels, so items must be added with
        ' exactly these strings. A label with no case of its own, such as Workflow, falls into
        ' Case Else.
        Select Case CboSourceType.SelectedItem.ToString
            Case System.Resources.Locale.SourceTypeGet

                cbosource.Items.Clear()


                ' With an empty metadata list the box is cleared and left with no selection.
                If (_metadataList.Count > 0) Then
                    For Each item In _metadataList
                        cbosource.Items.Add(item)
                    Next
                    cbosource.SelectedIndex = 0
                End If

                lblSource.Text = System.Resources.Locale.Source
                txtcustom.Visible = False


                cbosource.Visible = True
                cbosource.Enabled = True

            Case System.Resources.Locale.SourceTypeRange

                ' Date properties get date-part sources; every other property gets file and
                ' content sources. Or evaluates both comparisons, and both need a selected
                ' property name.
                If String.Equals(cbo_PropertyName.SelectedItem.ToString(), System.Resources.Locale.Created_Date, System.StringComparison.InvariantCultureIgnoreCase) Or _
                String.Equals(cbo_PropertyName.SelectedItem.ToString(), System.Resources.Locale.Modified_Date, System.StringComparison.InvariantCultureIgnoreCase) Then

                    cbosource.Items.Clear()
                    cbosource.Items.AddRange(New String() {System.Resources.Locale.Hour, System.Resources.Locale.Minute, System.Resources.Locale.Month, _
                                                                       System.Resources.Locale.Year, System.Resources.Locale.DayName})


                Else

                    cbosource.Items.Clear()
                    cbosource.Items.AddRange(New String() {System.Resources.Locale.Content, System.Resources.Locale.Directory_Name, _
                                                                       System.Resources.Locale.Directory_path, System.Resources.Locale.filename})

                End If

                ' Index 0 is always valid here, because both branches add at least four items.
                cbosource.SelectedIndex = 0
                lblSource.Text = System.Resources.Locale.Source
                txtcustom.Visible = False


                cbosource.Visible = True
                cbosource.Enabled = True

            ' Set and script code both switch to the free-text box; only the label differs (Value
            ' versus method).
            Case System.Resources.Locale.SourceTypeSet
                lblSource.Text = System.Resources.Locale.Value

                txtcustom.Visible = True
                cbosource.Visible = False

            Case ResLocal.Workflows.Workflow.TypeScriptCode

                lblSource.Text = System.Resources.Locale.method

                txtcustom.Visible = True
                cbosource.Visible = False

            Case Else

                ' The source box stays visible but disabled and keeps whatever items it held
                ' before.
                lblSource.Text = System.Resources.Locale.Source
                txtcustom.Visible = False
                cbosource.Visible = True
                cbosource.Enabled = False

        End Select
    End Sub

    Private Sub optUseThisValue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optUsethisValue.CheckedChanged
        ' txtDefault can be edited only while the "use this value" option is checked.
        If optUsethisValue.Checked = True Then
            txtDefault.Enabled = True
        Else
            txtDefault.Enabled = False
        End If
    End Sub


    Private Sub optUseSharePoint_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optUseSharePoint.CheckedChanged
        ' Only disables the box; re-enabling happens when the other option becomes checked.
        If optUseSharePoint.Checked = True Then
            txtDefault.Enabled = False
        End If
    End Sub

#End Region

    Private Sub txtcustom_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtcustom.KeyPress

        ' When the text still ends with the prompt text, the prompt is cleared on the first key
        ' press so the typed character starts a fresh value.
        If (txtcustom.Text.EndsWith(System.Resources.Locale.EnterTextAsParameter)) Then

            txtcustom.Text = ""

        End If

        ' Resets the box to regular 8-point black text, so typed input does not keep any other
        ' style the box had.
        If txtcustom.Font.Style <> FontStyle.Regular OrElse txtcustom.Font.Size <> 8 Then
            txtcustom.Font = New Font("", 8, FontStyle.Regular)
        End If
        txtcustom.ForeColor = Color.Black
    End Sub

    Private Sub txtcustom_MouseClick(sender As Object, e As MouseEventArgs) Handles txtcustom.MouseClick


        ' Same clearing and restyling as the key-press handler, so clicking into the box also
        ' removes the prompt text.
        If (txtcustom.Text.EndsWith(System.Resources.Locale.EnterTextAsParameter)) Then

            txtcustom.Text = ""

        End If

        If txtcustom.Font.Style <> FontStyle.Regular OrElse txtcustom.Font.Size <> 8 Then
            txtcustom.Font = New Font("", 8, FontStyle.Regular)
        End If
        txtcustom.ForeColor = Color.Black
    End Sub
End Class
End Namespace
