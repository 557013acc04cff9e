' Written: what CredentialDialogs/ItemSelectionForm calls and no file holds. Its two "add" steps (the process names
' BaseTitle.AddUpdateItem / Delete, run from its add buttons) put the picked items – the tree's selected node, or the
' selected entries of the item list – into the task's item list, as its twin Dialogs/SelectItemsDialog does
' (SelectItemsDialog.TreeViewsAndItems.vb AddItemsToUpdate/AddItemsToDelete), through the form's own PathMatcher delegate (the item
' list's Add(path, reference, action)). The remote and model members it names are the built ones under this version's
' names (extension methods, each called as the form calls it).
Imports System.Runtime.CompilerServices
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Windows.Application.Logging

Namespace CredentialDialogs

    Partial Public Class ItemSelectionForm

        ''' <summary>An item's action as the runner reads it: "Delete" deletes the item, any other value updates it.</summary>
        Private Const UpdateAction As String = "Update"
        Private Const DeleteAction As String = "Delete"

        Private m_handlersJoined As Boolean

        ''' <summary>
        ''' Joins the form's handlers that carry no Handles clause and that no line of the form hooks (each to the event
        ''' its name and signature give): the grid order buttons, the source tree's focus and selection, the browse level
        ''' menu, the folder address box, and the close that clears its shown flag.
        ''' </summary>
        Private Sub JoinHandlers(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            ' The dialog is shown again and again (its page keeps one); its handlers are joined once.
            If m_handlersJoined Then Return
            m_handlersJoined = True
            AddHandler Me.FormClosed, AddressOf OnDialogClosed
            AddHandler MoveUpButton.Click, AddressOf MoveItemUp
            AddHandler MoveTopButton.Click, AddressOf MoveItemToTop
            AddHandler MoveLastButton.Click, AddressOf MoveItemToLast
            AddHandler MoveDownButton.Click, AddressOf MoveItemDown
            AddHandler SourceTreeView.Enter, AddressOf SourceTreeEnter
            AddHandler SourceTreeView.Leave, AddressOf SourceTreeLeave
            AddHandler SourceTreeView.AfterSelect, AddressOf SourceTreeAfterSelect
            AddHandler SourceBrowseLevelOptions.DropDownItemClicked, AddressOf BrowseLevelItemClicked
            AddHandler FolderUrlTextBox.TextChanged, AddressOf FolderUrlTextChanged
        End Sub

        Private Sub PopulateSelectedItemstoRules()
            AddSelectedItems(UpdateAction)
        End Sub

        Private Sub PopulateSelectedItemsToDeleteRules()
            AddSelectedItems(DeleteAction)
        End Sub

        ''' <summary>Adds the picked items (the tree's node or the list's selected entries); one that the list refuses is logged.</summary>
        Private Sub AddSelectedItems(ByVal action As String)
            Dim picked As New List(Of SPTreeNode)
            If m_isTreeSelection Then
                If SourceTreeView.SelectedNode IsNot Nothing Then picked.Add(CType(SourceTreeView.SelectedNode, SPTreeNode))
            Else
                For Each item As ListViewItem In CType(Me.Invoke(New Func(Of ListViewItem())(Function() SourceListView.SelectedItems.Cast(Of ListViewItem)().ToArray())), ListViewItem())
                    If TypeOf item.Tag Is SPTreeNode Then picked.Add(CType(item.Tag, SPTreeNode))
                Next
            End If
            ' The add buttons have already refused a workflow or rule node (the only kinds this form refuses).
            For Each node As SPTreeNode In picked
                If Not CBool(Me.Invoke(New PathMatcher(AddressOf m_settings.DestinationsToUpdate.Add), New Object() {node.SharePointItemUrl, node.Text, action})) Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, BaseTitle.Removealreadyexists, node.SharePointItemUrl)
                End If
            Next
        End Sub

    End Class

    Friend Module ItemSelectionFormMembers

        ''' <summary>The task's item list (its items to update and to delete).</summary>
        <Extension()>
        Public Function DestinationsToUpdate(ByVal settings As TaskSettings) As UpdateItemsDataFile
            Return settings.UpdateItems
        End Function

        ''' <summary>The address of the task's site.</summary>
        <Extension()>
        Public Function WebUrl(ByVal settings As TaskSettings) As String
            Return settings.DestinationSite.URL
        End Function

        <Extension()>
        Public Sub RemoveItem(ByVal items As UpdateItemsDataFile, ByVal destinationPath As String)
            items.Remove(destinationPath)
        End Sub

        ''' <summary>Connects the web at the address (HttpRequestManager.GetWeb).</summary>
        <Extension()>
        Public Function ConnectObject(ByVal connector As HttpRequestManager, ByVal url As String, ByRef message As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As SPWeb
            Return connector.GetWeb(url, message, updater)
        End Function

        ''' <summary>The connected web; its Site is the top web of its site collection.</summary>
        <Extension()>
        Public Function ConnectedWeb(ByVal web As SPWeb) As SPWeb
            Return web
        End Function

        <Extension()>
        Public Function Site(ByVal web As SPWeb) As SPWeb
            Return web.GetRootWeb(web)
        End Function

        ''' <summary>The list's full address (the picker's tree opens the picked list by it).</summary>
        <Extension()>
        Public Function Url(ByVal list As SPList) As String
            Return list.AbsoluteUrl
        End Function

        <Extension()>
        Public Function NodeType(ByVal node As SPTreeNode) As SPTreeNodeType
            Return node.SharePointTreeNodeType
        End Function

        ''' <summary>The web's list at the address (server-relative or full), as a list object.</summary>
        <Extension()>
        Public Function GetListByName(ByVal web As SPWeb, ByVal url As String, ByRef type As RemoteObjectType) As Object
            Dim path As String = url.TrimEnd("/"c)
            For Each list As SPList In web.Lists
                If String.Equals(list.OriginalServerRelativeUrl.TrimEnd("/"c), path, StringComparison.OrdinalIgnoreCase) OrElse
                   String.Equals(list.AbsoluteUrl.TrimEnd("/"c), path, StringComparison.OrdinalIgnoreCase) Then
                    type = RemoteObjectType.List
                    Return list
                End If
            Next
            type = RemoteObjectType.Unknown
            Return Nothing
        End Function

        ''' <summary>A folder or item of the list at the address.</summary>
        <Extension()>
        Public Function GetListByName(ByVal list As SPList, ByVal url As String, ByRef type As RemoteObjectType) As Object
            Return list.ParentWeb.GetRemoteObject(url, type)
        End Function

        <Extension()>
        Public Function GetListById(ByVal web As SPWeb, ByVal url As String) As SPList
            Return TryCast(web.GetListByName(url, Nothing), SPList)
        End Function

    End Module

End Namespace
