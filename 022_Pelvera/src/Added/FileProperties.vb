Namespace Pelvera.Dockit.AllList.UIManagement

    ''' <summary>
    ''' Written from its callers (UpdateViews/ColumnMapping; no file of the first commit holds it): the names of
    ''' the source file's properties that a library column can be filled from. Each name is its own member's name.
    ''' </summary>
    Public NotInheritable Class FileProperties
        Public Const FileName As String = "FileName"
        Public Const ExtensionType As String = "ExtensionType"
        Public Const Version As String = "Version"
        Public Const Author As String = "Author"
        Public Const Editor As String = "Editor"
        Public Const FileType As String = "FileType"
        Public Const FileSize As String = "FileSize"
        Public Const DocIcon As String = "DocIcon"
        Public Const SharedWith As String = "SharedWith"
        Public Const File_Location As String = "File_Location"
        Public Const FileUrn As String = "FileUrn"
        Public Const FileSharingHostUrn As String = "FileSharingHostUrn"
        Public Const Title As String = "Title"
        Public Const FileSubject As String = "FileSubject"
        Public Const Description As String = "Description"
        Public Const FileRating As String = "FileRating"
        Public Const Keywords As String = "Keywords"
        Public Const Categories As String = "Categories"
        Public Const Department As String = "Department"
        Public Const Related_Dates As String = "Related_Dates"
        Public Const Related_People As String = "Related_People"
        Public Const Related_Addresses As String = "Related_Addresses"
        Public Const Addressing As String = "Addressing"
        Public Const Account As String = "Account"
        Public Const InstantMessageAddress As String = "InstantMessageAddress"
        Public Const Home_Phone As String = "Home_Phone"
        Public Const Work_Phone As String = "Work_Phone"
        Public Const Fax_Number As String = "Fax_Number"
        Public Const Mobile_Phone_Number As String = "Mobile_Phone_Number"
        Public Const Pager As String = "Pager"

        ''' <summary>The file's dates.</summary>
        Public NotInheritable Class DateNTime
            Public Const ModifiedDate As String = "ModifiedDate"
            Public Const CreateDate As String = "CreateDate"
            Public Const DateCreated As String = "DateCreated"
            Public Const LastAccessDateTime As String = "LastAccessDateTime"
        End Class
    End Class

End Namespace
