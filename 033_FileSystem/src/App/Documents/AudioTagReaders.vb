Namespace t

''' <summary>
''' The Windows Media (ASF) tag reader, under the name FilePropertyReader uses for it.
''' </summary>
Friend Class WmaTagReader
    Inherits Global.FileSystem.FSWavSpecialPropertyReader.WMAVProperties

    Public Sub New(ByVal fileName As String)
        MyBase.New(fileName)
    End Sub
End Class

''' <summary>
''' The MP3 (ID3v1) tag reader, under the name FilePropertyReader uses for it.
''' </summary>
Friend Class Mp3TagReader
    Inherits Global.FileSystem.FSWavSpecialPropertyReader.MP3Properties

    Public Sub New(ByVal fileName As String)
        MyBase.New(fileName)
    End Sub
End Class

End Namespace
