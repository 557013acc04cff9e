' The dialog lets the user pick a property name and then choose where that property's value comes
' from. Loading fills the property combo from List and selects its first entry. That selection
' fills the source-type combo according to the property's position, and selecting a source type
' decides whether the source combo or the free-text box is shown and what it offers. List must be
' assigned before the form loads, and MetadataList before "List Item Metadata" is chosen. The
' radio buttons switch the default-value box on and off, and the custom box clears its placeholder
' text on the first key press or click.
Imports Pelvera.DocKIT.AllList.Updating

Namespace BdcRecordLookup
    Public Class PropertySourceDialog

#Region "Members"
        Private array_SITE_PropertyName As String()
        Private SiteEnumerator As ArrayList = New ArrayList
        ''' <summary>
        ''' Holds the flag passed to the constructor.
        ''' </summary>
        Private IsExchange As Boolean = False
        Private _credentials As System.Net.ICredentials
        Private listnames As New List(Of String)
        Private settings As Model.TaskSettings
        Private _Lists As New List(Of String)
        Private _IsEmail As Boolean = False
        Private _ListIndex As Integer
        Private _MetadataList As New List(Of String)
        Private _FilePropertiesList As New List(Of String)

        Public Property tasksettings() As Model.TaskSettings
            Get
                Return settings
            End Get
            Set(ByVal Value As Model.TaskSettings)
                settings = Value
            End Set
        End Property

        ''' <summary>
        ''' Supplies the property names shown in cbo_PropertyName. Each name's position decides
        ''' which source types are offered, so the order of entries matters.
        ''' </summary>
        Public Property List() As List(Of String)
            Get
                Return _Lists
            End Get
            Set(ByVal value As List(Of String))
                _Lists = value
            End Set
        End Property

        ''' <summary>
        ''' Entries offered in cbosource when "List Item Metadata" is selected. The field is read on
        ''' every selection, so replacing it changes what the next selection shows.
        ''' </summary>
        Public Property MetadataList() As List(Of String)
            Get
                Return _MetadataList
            End Get
            Set(ByVal value As List(Of String))
                _MetadataList = value
            End Set
        End Property

        Public Property FilePropertiesList() As List(Of String)
            Get
                Return _FilePropertiesList
            End Get
            Set(ByVal value As List(Of String))
                _FilePropertiesList = value
            End Set
        End Property

#End Region

        Public Sub New(ByVal IsMail As Boolean)
            MyBase.New()
            ' The flag is stored before InitializeComponent builds the controls.
            IsExchange = IsMail
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
        End Sub

        Private Sub PropertySourceDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim l As String
            For Each l In List
                cbo_PropertyName.Items.Add(l)
            Next
            ' Runs only when at least one property exists. Moving the index from -1 to 0 fires the
            ' property handler, which fills CboSourceType before the next line selects its first
            ' item. With an empty List, both combos stay empty.
            If cbo_PropertyName.Items.Count > 0 Then
                cbo_PropertyName.SelectedIndex = 0
                CboSourceType.SelectedIndex = 0
            End If
        End Sub

        Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        End Sub

        Private Sub ComboMetadataProperty_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbo_PropertyName.SelectedIndexChanged
            CboSourceType.Items.Clear()
            ' Choices depend on the position, not the name. For example, index 2 adds "Database
            ' Value", index 3 adds both "Database Value" and "System Value", and index 4 or higher
            ' drops "List in destination". Index -1 also falls to Case Else.
            Select Case cbo_PropertyName.SelectedIndex
                Case 0
                    CboSourceType.Items.AddRange(New String() {"List in destination", "List Item Metadata", "Custom Value"})
                Case 1
                    CboSourceType.Items.AddRange(New String() {"List in destination", "List Item Metadata", "Custom Value", "System Value"})
                Case 2
                    CboSourceType.Items.AddRange(New String() {"List in destination", "List Item Metadata", "Custom Value", "Database Value"})
                Case 3
                    CboSourceType.Items.AddRange(New String() {"List in destination", "List Item Metadata", "Custom Value", "Database Value", "System Value"})
                Case 4
                    CboSourceType.Items.AddRange(New String() {"List Item Metadata", "Custom Value", "Database Value"})
                Case 5
                    CboSourceType.Items.AddRange(New String() {"List Item Metadata", "Custom Value", "Database Value"})
                Case Else
                    CboSourceType.Items.AddRange(New String() {"List Item Metadata", "Custom Value", "Database Value"})
            End Select
            ' Clear reset the index to -1, so setting it to 0 always raises
            ' CboSourceType_SelectedIndexChanged for the new first item.
            CboSourceType.SelectedIndex = 0
        End Sub


        Private Sub CboSourceType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboSourceType.SelectedIndexChanged
            Dim str As String = CboSourceType.SelectedItem.ToString()
            ' Cases match the exact display text added by the property handler, so renaming an
            ' item there needs the same change here. "System Value" reaches Case Else and shows a
            ' disabled source combo.
            Select Case str
                Case "List Item Metadata"
                    cbosource.Items.Clear()
                    ' With no metadata entries, the combo is left cleared and has no selection.
                    If _MetadataList.Count > 0 Then
                        Dim item As String
                        For Each item In _MetadataList
                            cbosource.Items.Add(item)
                        Next
                        cbosource.SelectedIndex = 0
                    End If
                    lblSource.Text = "source"
                    txtcustom.Visible = False
                    cbosource.Visible = True
                    cbosource.Enabled = True
                Case "List in destination"
                    ' Property names are compared ignoring case. These two properties get
                    ' update-policy choices, and every other property gets column-type choices.
                    If String.Equals(cbo_PropertyName.SelectedItem.ToString(), "Version Comments", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(cbo_PropertyName.SelectedItem.ToString(), "Published Date", StringComparison.InvariantCultureIgnoreCase) Then
                        cbosource.Items.Clear()
                        cbosource.Items.AddRange(New String() {"Yes", "Yes if updated", "No", "No if updated", "No if updated or published"})
                    Else
                        cbosource.Items.Clear()
                        cbosource.Items.AddRange(New String() {"Text", "Number", "Yes/No", "Date/Time"})
                    End If
                    cbosource.SelectedIndex = 0
                    lblSource.Text = "source"
                    txtcustom.Visible = False
                    cbosource.Visible = True
                    cbosource.Enabled = True
                Case "Custom Value"
                    ' "Custom Value" and "Database Value" share txtcustom and differ only in the
                    ' label, so text typed under one remains when switching to the other.
                    lblSource.Text = "Value"
                    txtcustom.Visible = True
                    cbosource.Visible = False
                Case "Database Value"
                    lblSource.Text = "Query"
                    txtcustom.Visible = True
                    cbosource.Visible = False
                Case Else
                    lblSource.Text = "source"
                    txtcustom.Visible = False
                    cbosource.Visible = True
                    cbosource.Enabled = False
            End Select
        End Sub

        Private Sub optUsethisValue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optUsethisValue.CheckedChanged
            ' txtDefault can be edited only while optUsethisValue is checked.
            If optUsethisValue.Checked = True Then
                txtDefault.Enabled = True
            Else
                txtDefault.Enabled = False
            End If
        End Sub

        Private Sub optUseSharePoint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optUseSharePoint.CheckedChanged
            ' This handler only disables the box. Enabling happens solely in
            ' optUsethisValue_CheckedChanged.
            If optUseSharePoint.Checked = True Then
                txtDefault.Enabled = False
            End If
        End Sub

        Private Sub txtcustom_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtcustom.KeyPress
            ' Text ending with the placeholder resource is cleared so the user starts from an
            ' empty box. The regular 8-point black font then marks the text as real input instead
            ' of a prompt.
            If txtcustom.Text.EndsWith(My.Resources.strEnterYourtext) Then
                txtcustom.Text = ""
            End If
            If txtcustom.Font.Style <> FontStyle.Regular OrElse txtcustom.Font.Size <> 8 Then
                txtcustom.Font = New System.Drawing.Font("", 8, FontStyle.Regular)
            End If
            txtcustom.ForeColor = System.Drawing.Color.Black
        End Sub

        Private Sub txtcustom_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtcustom.MouseClick
            ' Repeats the key-press steps so that clicking into the box also clears the
            ' placeholder.
            If txtcustom.Text.EndsWith(My.Resources.strEnterYourtext) Then
                txtcustom.Text = ""
            End If
            If txtcustom.Font.Style <> FontStyle.Regular OrElse txtcustom.Font.Size <> 8 Then
                txtcustom.Font = New System.Drawing.Font("", 8, FontStyle.Regular)
            End If
            txtcustom.ForeColor = System.Drawing.Color.Black
        End Sub

    End Class
End Namespace
