Namespace Windows

''' <summary>
''' The file types that the metadata extractor sorts files into.
''' </summary>
Friend Enum ExtractType
    doc
    xls
    ppt
    pps
    docx
    xlsx
    pptx
    ppsx
    pot
    dot
    potx
    xltx
    xltm
    dotx
    docm
    dotm
    xlsb
    xlsm
    odg
    odp
    odt
    ods
    ott
    vsd
    fennodex
    pdf
    ai
    bmp
    emf
    eml
    gif
    ico
    jpg
    mht
    mp3
    msg
    oft
    png
    psd
    tif
    url
    wma
    wmf
    wmv
    xps
    zip
End Enum

''' <summary>
''' The marks that the folder name check (IsValidPropertyName) looks for: a drive path holds the
''' drive colon, a network path starts with the two backslashes, and a list separator is refused.
''' GENERAL names the general file type.
''' </summary>
Friend Module AppStrings
    Friend Const AT As String = ":"
    Friend Const COMMA As String = "\\"
    Friend Const SEMICOLON As String = ";"
    Friend Const GENERAL As String = "GENERAL"
End Module

End Namespace

Namespace Resources

''' <summary>
''' The name of the DetailsListView group that holds the custom properties (the group that
''' AddCustomProperty adds to).
''' </summary>
Friend Module ApplicationTexts
    Friend ReadOnly Property ApplicationCore_Custom() As String
        Get
            Return App.StringTable.acp()
        End Get
    End Property
End Module

End Namespace

''' <summary>
''' The entries of the metadata file format list, in the order the form adds them.
''' </summary>
Friend NotInheritable Class ITextSharpComboItemModel
    Friend Shared ReadOnly ITEXTSHARP_DOC As String = App.StringTable.MetadataFileFormat1()
    Friend Shared ReadOnly ITEXTSHARP_HTML As String = App.StringTable.MetadataFileFormat2()
    Friend Shared ReadOnly ITEXTSHARP_TEXT As String = App.StringTable.MetadataFileFormat3()
End Class
