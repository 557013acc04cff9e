' What the export wizard's metadata file page (App\Export\Ui\MetadataLookupPage) calls and no file holds, written from it:
' - the task's workflow and batch names it compares with the WSS workflow (035's TaskBase: its task type and its bulk
'   task type);
' - the preview of the metadata file (App.Levels.ConfigureDialog, the data file viewer): the sheet's row count and the
'   metadata file read through its pages;
' - the sample file writer (FileExporter, the page names it unqualified): written to the temporary folder and opened.
' And what the content approval page reads: the task's file options and metadata file it keeps, the task's source type
' (TaskBase.TaskType).
Imports System.Runtime.CompilerServices

Namespace App.Export.Ui

    Partial Public Module TaskNames

        <Extension()>
        Public Function GetWorkflowName(ByVal task As Pelvera.XPlica.TaskBase) As String
            Return task.TaskType
        End Function

        <Extension()>
        Public Function GetBatchName(ByVal task As Pelvera.XPlica.TaskBase) As String
            Return task.BulkTaskType
        End Function

    End Module

End Namespace

Namespace App.Levels

    Partial Public Class ConfigureDialog

        Public Property TotalNumberofRows() As Double
            Get
                Return RowCount
            End Get
            Set(ByVal value As Double)
                RowCount = value
            End Set
        End Property

        Public Property TaskSettings() As Pelvera.XPlica.Exporting.Model.LookupDataFile
            Get
                Return TryCast(DataFilePageReader, Pelvera.XPlica.Exporting.Model.LookupDataFile)
            End Get
            Set(ByVal value As Pelvera.XPlica.Exporting.Model.LookupDataFile)
                DataFilePageReader = value
            End Set
        End Property

    End Class

End Namespace

Namespace f

    Partial Public NotInheritable Class FileExporter

        Public Shared Sub SaveAndOpen(ByVal fileName As String, ByVal stream As System.IO.Stream)
            SaveToFile(fileName, stream)
        End Sub

    End Class

End Namespace

Namespace App.Export.Ui

    Partial Class ContentApprovalPage
        ' The task's file options and metadata file that Load takes from the task settings.
        Private FileOptions As Pelvera.XPlica.Exporting.Model.FileOptions
        Private Lookup As Pelvera.XPlica.Exporting.Model.LookupDataFile
    End Class

    Partial Public Module TaskNames

        ''' <summary>The kind of task the content approval page compares with its source type (TaskBase.TaskType).</summary>
        <Extension()>
        Public Function GetSourceType(ByVal task As Pelvera.XPlica.TaskBase) As String
            Return task.TaskType
        End Function

    End Module

End Namespace
