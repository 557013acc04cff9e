' Lists the kinds of search result: Office document formats, list and library types, and the
' broader AllDocuments and AllResults.
Namespace Pelvera.SharePoint.Remoting.UI

    Public Enum SearchResultType
        ''' <summary>
        ''' No values are assigned, so members count up from 0 in order: AllDocuments is 0 and
        ''' AllResults is 21. Inserting or reordering members changes any stored integers.
        ''' </summary>
        AllDocuments
        WordDocuments
        ExcelDocuments
        PowerPointPresentation
        Contacts
        DataConnectionLibrary
        DocumentLibrary
        PictureLibrary
        FormLibrary
        Events
        GenericList
        Announcements
        Links
        Survey
        DiscussionBoard
        WikiPageLibrary
        Issues
        KPIList
        Report
        Tasks
        ProjectTasks
        AllResults
    End Enum

End Namespace
