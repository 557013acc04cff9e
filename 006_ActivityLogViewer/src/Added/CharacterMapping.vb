' Missing classes of the character-mapping dialog, written from its callers: the mapping grid and the
' store of mapping profiles (an XML file in the app-data folder).
Imports System.IO

Namespace App.Dialogs

    ''' <summary>Grid of "Find-What" / "Replace-with" pairs.</summary>
    Public Class MappingEditor
        Inherits DataGridView

        Private ReadOnly table As New DataTable("Mapping")

        Public Sub New()
            table.Columns.Add("Find-What", GetType(String))
            table.Columns.Add("Replace-with", GetType(String))
            DataSource = table
        End Sub

        Public Sub SetAutoSizeColumns(ByVal value As Boolean)
            AutoSizeColumnsMode = If(value, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
        End Sub

        Public Sub SetEditable(ByVal value As Boolean)
            [ReadOnly] = Not value
            AllowUserToAddRows = value
            AllowUserToDeleteRows = value
        End Sub

        Public Sub SetColumnWidth()
            AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End Sub

        Public Sub ResetMappings()
            table.Rows.Clear()
        End Sub

        Public Sub SetRows(ByVal rows As DataRow())
            table.Rows.Clear()
            For Each row As DataRow In rows
                table.Rows.Add(row("Find-What"), row("Replace-with"))
            Next
        End Sub

        ''' <summary>The pairs entered; rows with an empty Find-What are left out.</summary>
        Public Function GetRows() As DataRow()
            EndEdit()
            Return table.Select("[Find-What] IS NOT NULL AND [Find-What] <> ''")
        End Function

        Public Sub StartEditing(ByVal text As String)
            If Rows.Count > 0 Then CurrentCell = Rows(0).Cells(0)
            BeginEdit(True)
        End Sub

        Public Sub EndEditing()
            EndEdit()
        End Sub
    End Class

    ''' <summary>Mapping profiles: one table row per pair, keyed by profile name.</summary>
    Public Class ProfileStore

        Private ReadOnly data As New DataSet("CharacterMappings")
        Private ReadOnly mappings As DataTable
        Private currentProfile As String = ""

        Public Sub New()
            If File.Exists(StoreFile) Then data.ReadXml(StoreFile)
            If data.Tables.Contains("Mapping") Then
                mappings = data.Tables("Mapping")
            Else
                mappings = data.Tables.Add("Mapping")
                mappings.Columns.Add("Profile", GetType(String))
                mappings.Columns.Add("Find-What", GetType(String))
                mappings.Columns.Add("Replace-with", GetType(String))
            End If
        End Sub

        Private Shared ReadOnly Property StoreFile() As String
            Get
                Return Path.Combine(Global.Core.AppSession.GetAppDataFolder(), StringTable.CharacterMappingFileName())
            End Get
        End Property

        Public Function FetchAllProfileNames() As List(Of String)
            Dim names As New List(Of String)
            For Each row As DataRow In mappings.Rows
                Dim name As String = row("Profile").ToString()
                If Not names.Contains(name) Then names.Add(name)
            Next
            Return names
        End Function

        Public Function ProfileExists(ByVal profileName As String) As Boolean
            Return FetchAllProfileNames().Contains(profileName)
        End Function

        Public Function FetchProfile(ByVal profileName As String) As DataRow()
            Return mappings.Select("Profile = '" & profileName.Replace("'", "''") & "' AND [Find-What] IS NOT NULL")
        End Function

        ''' <summary>Adds an empty profile; an existing name is refused.</summary>
        Public Sub Add(ByVal profileName As String)
            If ProfileExists(profileName) Then Throw New ArgumentException(profileName)
            mappings.Rows.Add(profileName, Nothing, Nothing)
        End Sub

        Public Sub Add(ByVal profileName As String, ByVal findWhat As Object, ByVal replaceWith As Object)
            mappings.Rows.Add(profileName, findWhat, replaceWith)
        End Sub

        ''' <summary>Marks the profile being saved: its earlier pairs are replaced by the ones added next.</summary>
        Public Sub SetAsCurrentProfile(ByVal profileName As String)
            currentProfile = profileName
            For Each row As DataRow In FetchProfile(profileName)
                row.Delete()
            Next
            mappings.AcceptChanges()
        End Sub

        Public Function DeleteProfile(ByVal profileName As Object) As Boolean
            Dim rows As DataRow() = mappings.Select("Profile = '" & CStr(profileName).Replace("'", "''") & "'")
            For Each row As DataRow In rows
                row.Delete()
            Next
            mappings.AcceptChanges()
            Return rows.Length > 0
        End Function

        Public Sub Save()
            Directory.CreateDirectory(Path.GetDirectoryName(StoreFile))
            data.WriteXml(StoreFile)
        End Sub
    End Class

    ''' <summary>Tells whether a profile is one of the program's own defaults, which can't be deleted.</summary>
    Public Class ProfileUsageChecker
        Public Function IsDefaultProfile(ByVal profileName As Object) As Boolean
            Dim name As String = CStr(profileName)
            Return name = "<default>" OrElse name = "currentUser"
        End Function
    End Class

End Namespace
