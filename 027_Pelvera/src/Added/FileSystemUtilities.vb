Imports System.Collections.Generic

Namespace FileSystemUtilities

    ''' <summary>
    ''' The other version's file helpers (ActivityDialogs' results form): the counts and sizes of the files under a
    ''' source path of a run, written from the calls.
    ''' </summary>
    Partial Public NotInheritable Class FileUtilities

        Private Sub New()
        End Sub

        ''' <summary>True when the path names a file (not a folder).</summary>
        Public Shared Function IsFile(ByVal path As String) As Boolean
            Return File.Exists(path)
        End Function

        ''' <summary>The size of a file in bytes.</summary>
        Public Shared Function GetFileLength(ByVal path As String) As Long
            Return New FileInfo(path).Length
        End Function

        ''' <summary>The files under a folder; their bytes are added up in totalSize.</summary>
        Public Shared Function EnumerateFiles(ByVal path As String, ByVal searchOption As SearchOption, ByRef totalSize As Long) As List(Of String)
            Dim files As New List(Of String)(Directory.EnumerateFiles(path, "*", searchOption))
            For Each file As String In files
                totalSize += New FileInfo(file).Length
            Next
            Return files
        End Function

        ''' <summary>A size in bytes as text (B, KB, MB, GB, TB).</summary>
        Public Shared Function FormatBytes(ByVal size As Long) As String
            Return Pelvera.Windows.Application.Usage.ProductStatisticsManager.ConvertSize(size.ToString(Globalization.CultureInfo.InvariantCulture))
        End Function
    End Class

    ''' <summary>The folders under a source path of a run (ActivityDialogs' results form).</summary>
    Partial Public NotInheritable Class DirectoryCounter

        Private Sub New()
        End Sub

        Public Shared Function ListDirectories(ByVal path As String, ByVal searchOption As SearchOption) As List(Of String)
            Return New List(Of String)(Directory.EnumerateDirectories(path, "*", searchOption))
        End Function
    End Class
End Namespace
