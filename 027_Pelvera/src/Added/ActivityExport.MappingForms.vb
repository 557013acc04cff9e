' 027's ActivityExport.MappingForm: the mapping host
' it is given (its constructor keeps it; the first commit declares no field for it).
Namespace ActivityExport

    Partial Public Class MappingForm
        Private mappingHost As AppEnvironmentHost.IMappingHost
    End Class

End Namespace

' 027's ActivityExport.ColumnMappingForm2: the names
' its code compares and lists (source types, file properties, user roles) and its Common table (module names for the
' error log, a column name), which the first commit holds nowhere: placeholders, their own names.
Namespace ActivityExport

    Partial Public Class ColumnMappingForm2
        Private Const Approver As String = NameOf(Approver)
        Private Const Auther As String = NameOf(Auther)
        Private Const Checkedoutuser As String = NameOf(Checkedoutuser)
        Private Const Editor As String = NameOf(Editor)
        Private Const FileExtension As String = NameOf(FileExtension)
        Private Const FileName As String = NameOf(FileName)
        Private Const FileSize As String = NameOf(FileSize)
        Private Const File_Properties As String = NameOf(File_Properties)
        Private Const FolderPath As String = NameOf(FolderPath)
        Private Const Insert_Special_Folder As String = NameOf(Insert_Special_Folder)
        Private Const Insert_Specific_value As String = NameOf(Insert_Specific_value)
        Private Const LastModifiedTime As String = NameOf(LastModifiedTime)
        Private Const Metadata_File As String = NameOf(Metadata_File)
        Private Const Modified As String = NameOf(Modified)
        Private Const ModifiedBy As String = NameOf(ModifiedBy)
        Private Const Path As String = NameOf(Path)
        Private Const RecentEditor As String = NameOf(RecentEditor)
        Private Const Reviewers As String = NameOf(Reviewers)
        Private Const UseFunction As String = NameOf(UseFunction)
        Private Const ValueFromFileSystem As String = NameOf(ValueFromFileSystem)

        Private NotInheritable Class Common
            Private Sub New()
            End Sub

            Public Const DocKITModuleName As String = NameOf(DocKITModuleName)
            Public Const EnableVersioningModuleName As String = NameOf(EnableVersioningModuleName)

            Public NotInheritable Class AutoCorrectionSharepointColumnName
                Private Sub New()
                End Sub

                Public Const ArchivalOperationPerformedByUser As String = NameOf(ArchivalOperationPerformedByUser)
            End Class
        End Class
    End Class

End Namespace
