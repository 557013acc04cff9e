Namespace App.Documents

''' <summary>
''' The custom properties of the file that FSFile has open. Open XML packages hold them in their
''' custom properties part, read through DocumentProperties; other files give none.
''' </summary>
Friend Class CustomPropertyReader
    Implements FileSystem.IFSCustomProperties

    Private ReadOnly _properties As New Dictionary(Of String, Object)()

    ''' <summary>
    ''' Rereads the custom properties of the file, replacing those of the previous file.
    ''' </summary>
    Public Sub OpenPropertyReader(ByVal fileName As String)
        _properties.Clear()
        If Not FileSystem.ZipFile.IsZipFile(fileName) Then
            Return
        End If
        Dim document As New DocumentProperties()
        document.Open(fileName, True)
        For Each item As KeyValuePair(Of String, Object) In document.CustomProperties.GetItem
            _properties(item.Key.ToLower()) = item.Value
        Next
        document.Close(False)
    End Sub

    Public Sub Add(ByVal PropName As String, ByVal Value As String) Implements FileSystem.IFSCustomProperties.Add
        _properties(PropName.ToLower()) = Value
    End Sub

    Public ReadOnly Property Count() As Integer Implements FileSystem.IFSCustomProperties.Count
        Get
            Return _properties.Count
        End Get
    End Property

    Public ReadOnly Property GetItem() As IDictionary(Of String, Object) Implements FileSystem.IFSCustomProperties.GetItem
        Get
            Return _properties
        End Get
    End Property
End Class

End Namespace
