Namespace App.Documents

''' <summary>
''' Base of the property stores that read one document and hand out its summary, advanced and
''' custom properties.
''' </summary>
Friend MustInherit Class PropertyStoreBase
    Public MustOverride Property IsOleFile() As String
    Public MustOverride Property SummaryProperties() As FileSystem.IFSSummaryProperties
    Public MustOverride Property AdvancedProperties() As FileSystem.IFSAdvancedProperties
    Public MustOverride Property CustomProperties() As FileSystem.IFSCustomProperties
End Class

End Namespace
