''' <summary>
''' Source-and-target contract: Calculate also takes a group id and returns a string, four Show
''' methods return Booleans, Remove and MetadataFileHyperLink return nothing, and Count takes an
''' integer.
''' </summary>
Public Interface ISelectActions
    Function Calculate(source As String, target As String, groupId As String) As String
    Function ShowFilter(source As String, target As String) As Boolean
    Function ShowSettings(source As String, target As String) As Boolean
    Function ShowTraversal(source As String, target As String) As Boolean
    Function ShowMetadataFile(source As String, target As String) As Boolean
    Sub Remove(source As String, target As String)
    Sub Count(count As Integer)
    Sub MetadataFileHyperLink(source As String, target As String)

End Interface
