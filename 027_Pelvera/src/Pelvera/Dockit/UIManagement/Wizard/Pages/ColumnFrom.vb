Namespace Pelvera.DocKIT.UIManagement.Wizard.Pages
''' <summary>
''' Members are numbered from 0 in order, so an unset ColumnFrom means SPDefault.
''' </summary>
Public Enum ColumnFrom
    SPDefault 'SharePoint Defaults
    MetadataFile 'Metadata file 
    FileProperties 'File Properties 
    UseFunction ' User function
    Specific
    CustomProperties
    ' The column-mapping page's name for a row that takes its value from no source (SharePoint's default).
    None = SPDefault
End Enum
End Namespace
