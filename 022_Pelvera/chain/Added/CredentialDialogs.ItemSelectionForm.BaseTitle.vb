' Written: the texts that CredentialDialogs/ItemSelectionForm reads from BaseTitle (declared in no file): its process
' names, log and status texts and captions are placeholders, each its own name. The two row filters split the task's item
' table into the items to update and those to delete as its sibling page SiteWizard/ItemUpdateView splits the same table
' (ItemUpdateView.vb:184-186: a row with a save-to address is updated, one without is deleted).
Namespace CredentialDialogs

    Friend NotInheritable Class BaseTitle

        Private Sub New()
        End Sub

        Public Const UpdateRuleColumn As String = "SaveToUrl <> ''"
        Public Const DeleteRuleColumn As String = "SaveToUrl = ''"
        Public Const AddUpdateItem As String = NameOf(AddUpdateItem)
        Public Const AllLists As String = NameOf(AllLists)
        Public Const BasicDelete As String = NameOf(BasicDelete)
        Public Const BasicUpdate As String = NameOf(BasicUpdate)
        Public Const [Cancel] As String = NameOf([Cancel])
        Public Const ConCT As String = NameOf(ConCT)
        Public Const ConnSouceSite As String = NameOf(ConnSouceSite)
        Public Const Connct As String = NameOf(Connct)
        Public Const ConnectingSouceSite As String = NameOf(ConnectingSouceSite)
        Public Const [Delete] As String = NameOf([Delete])
        Public Const DeleteItems As String = NameOf(DeleteItems)
        Public Const DoneText As String = NameOf(DoneText)
        Public Const ExploreBtnClick As String = NameOf(ExploreBtnClick)
        Public Const ExploreFolder As String = NameOf(ExploreFolder)
        Public Const Folder As String = NameOf(Folder)
        Public Const ItemCount As String = NameOf(ItemCount)
        Public Const Items As String = NameOf(Items)
        Public Const ListSelection As String = NameOf(ListSelection)
        Public Const LoadingDialog As String = NameOf(LoadingDialog)
        Public Const MessageTitle As String = NameOf(MessageTitle)
        Public Const NoMatchingList As String = NameOf(NoMatchingList)
        Public Const Ok As String = NameOf(Ok)
        Public Const Reject As String = NameOf(Reject)
        Public Const RemoDelRows As String = NameOf(RemoDelRows)
        Public Const RemoUpRows As String = NameOf(RemoUpRows)
        Public Const RemoteListConnection As String = NameOf(RemoteListConnection)
        Public Const Removealreadyexists As String = NameOf(Removealreadyexists)
        Public Const [Select] As String = NameOf([Select])
        Public Const SelectSourceItems As String = NameOf(SelectSourceItems)
        Public Const Selected As String = NameOf(Selected)
        Public Const SourceFolders As String = NameOf(SourceFolders)
        Public Const StripSlash As String = NameOf(StripSlash)
        Public Const Title As String = NameOf(Title)
        Public Const UpdateItems As String = NameOf(UpdateItems)
        Public Const loadAllList As String = NameOf(loadAllList)
        Public Const loadList As String = NameOf(loadList)
        Public Const loadingListMessage As String = NameOf(loadingListMessage)
        Public Const unknown As String = NameOf(unknown)

    End Class

End Namespace
