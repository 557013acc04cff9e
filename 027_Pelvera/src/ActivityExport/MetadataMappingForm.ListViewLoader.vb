' Handles three form concerns: repainting tree nodes, filling a list view from SharePoint browse
' results, and clearing a dirty flag. ListViewLoader is built with a url, version family,
' definition type, the owning form and a target list view. It then receives one OnCollect call per
' collected object. Each call adds one item to the list through Invoke and reports progress to the
' owner's processStatusUpdater. A counter carries over between calls, and the list must already
' hold groups 0 to 2 before collection starts.
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application.Logging

Namespace ActivityExport

    Partial Public Class MetadataMappingForm
        Inherits System.Windows.Forms.Form
        Implements AppEnvironmentHost.IDesignerHost, AppEnvironmentHost.IDesignerState, AppEnvironmentHost.IMappingHost, AppEnvironmentHost.IFormComponents

#Region "NODE CHECK"

        ''' <summary>
        ''' Repaints a node only when the tree shows no checkboxes and an image list is set.
        ''' Exceptions are logged instead of rethrown, so a failed repaint never stops the tree
        ''' event.
        ''' </summary>
        Private Sub RefreshNodeOnImageChange(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)

            Try

                'REPAINT NODE
                If TemplateTreeView.CheckBoxes = False Then
                    ' Guards the Images.Count read below, which would fail if no image list were
                    ' assigned.
                    If TemplateImageList Is Nothing = False Then
                        ' With 4 images, an ImageIndex of 4 or more invalidates the node's bounds,
                        ' while indices 0 to 3 leave it alone.
                        If e.Node.ImageIndex >= TemplateImageList.Images.Count Then
                            TemplateTreeView.Invalidate(e.Node.Bounds)
                        End If
                    End If
                End If

            Catch ex As System.Exception

                'LOG ERROR
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.UiText.ApplicationName(), System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)

            End Try
        End Sub

#End Region

#Region "CLASSES"

        ''' <summary>
        ''' Receives collected SharePoint objects through the SPUpdateHandler callbacks and turns
        ''' each one into a grouped list view item. All UI work is marshalled with Invoke, so
        ''' OnCollect may run off the list's thread.
        ''' </summary>
        Public Class ListViewLoader
            Implements SharePointClientHost.SPUpdateHandler

            ''' <summary>
            ''' Matches the signature of ListViewItemCollection.Add(ListViewItem), so a group's Add
            ''' can be passed to Invoke.
            ''' </summary>
            Private Delegate Function AddListItemDelegate(ByVal pItem As ListViewItem) As ListViewItem

            Private urlValue As String
            Private definitionType As SharePointClientHost.SPDefinitions.DefinitionType
            Private familyValue As SPVersionFamily
            Private owner As MetadataMappingForm
            Private resultListView As ListView
            ''' <summary>
            ''' Chosen by pIsListView. When True, results are cast to ListMemberBrowserObject; when
            ''' False, they are cast to XLListMemberBrowserObject.
            ''' </summary>
            Private useMemberMode As Boolean = False
            ''' <summary>
            ''' Counts every non-null result handled, failed ones included, because it is
            ''' incremented in Finally.
            ''' </summary>
            Private processedCount As Integer = 0

            Public Sub New(ByVal pUrl As String, ByVal pFamily As SPVersionFamily, ByVal pType As SharePointClientHost.SPDefinitions.DefinitionType, ByVal pWizardGrid As MetadataMappingForm, ByVal pListview As ListView, ByVal pIsListView As Boolean)
                urlValue = pUrl
                familyValue = pFamily
                definitionType = pType
                owner = pWizardGrid
                useMemberMode = pIsListView
                resultListView = pListview
            End Sub

            Public ReadOnly Property Name As String Implements SharePointClientHost.SPUpdateHandler.Name
                Get
                    Return String.Empty
                End Get
            End Property

            Public ReadOnly Property Type As SharePointClientHost.SPDefinitions.DefinitionType Implements SharePointClientHost.SPUpdateHandler.Type
                Get
                    Return definitionType
                End Get
            End Property

            Public ReadOnly Property Family As SPVersionFamily Implements SharePointClientHost.SPUpdateHandler.Family
                Get
                    Return familyValue
                End Get
            End Property

            Public ReadOnly Property Url As String Implements SharePointClientHost.SPUpdateHandler.Url
                Get
                    Return urlValue
                End Get
            End Property

            ''' <summary>
            ''' A Nothing result adds no item and leaves the count unchanged. A result of the wrong
            ''' type for the current mode fails the DirectCast, and that error is logged.
            ''' </summary>
            Public Sub OnCollect(ByVal result As SharePointClientHost.SPBrowserObject) Implements SharePointClientHost.SPUpdateHandler.OnCollect

                Dim iTotalObj As Integer = 1

                ' Runs before the null check, so even a Nothing result switches the owner's status
                ' display off marquee style.
                owner.processStatusUpdater.MarqueeStyle = False

                If result IsNot Nothing Then

                    Try

                        If (useMemberMode) Then

                            Dim spListMemberBrowserObject As SharePointClientHost.ListMemberBrowserObject = DirectCast(result, SharePointClientHost.ListMemberBrowserObject)

                            If spListMemberBrowserObject.GetMemberType() = SharePointClientHost.ListMemberBrowserObject.MemberType.CustomList Then

                                Dim spObjectName As String = spListMemberBrowserObject.DisplayText()

                                ' Keeps the text after the first separator. If the separator is
                                ' absent, IndexOf gives -1, plus 1 is 0, so the whole name is
                                ' kept.
                                If spObjectName.StartsWith(TaskWizard.UiText.CustomListPrefix()) Then
                                    spObjectName = spObjectName.Substring(spObjectName.IndexOf(TaskWizard.UiText.CustomListSeparator()) + 1)
                                End If

                                ' Adds the item with the member id as key and image index 3, then
                                ' returns it so it can be placed in a group.
                                Dim clItem As ListViewItem = DirectCast(resultListView.Invoke(New Func(Of ListViewItem)(Function() resultListView.Items.Add(spListMemberBrowserObject.MemberId().ToString(), spObjectName, 3))), ListViewItem)

                                ' The item and its group assignment both go through Invoke onto
                                ' the list's thread. Group indices are fixed: 0 custom lists, 1
                                ' document libraries, 2 everything else.
                                resultListView.Invoke(New AddListItemDelegate(AddressOf resultListView.Groups(0).Items.Add), clItem)

                            ElseIf spListMemberBrowserObject.GetMemberType() = SharePointClientHost.ListMemberBrowserObject.MemberType.DocumentLibrary Then

                                ' Document libraries keep their display text unchanged and go into
                                ' group 1.
                                Dim clItem As ListViewItem = DirectCast(resultListView.Invoke(New Func(Of ListViewItem)(Function() resultListView.Items.Add(spListMemberBrowserObject.MemberId().ToString(), spListMemberBrowserObject.DisplayText(), 3))), ListViewItem)

                                resultListView.Invoke(New AddListItemDelegate(AddressOf resultListView.Groups(1).Items.Add), clItem)

                            Else

                                ' Any other member type goes into group 2.
                                Dim clItem As ListViewItem = DirectCast(resultListView.Invoke(New Func(Of ListViewItem)(Function() resultListView.Items.Add(spListMemberBrowserObject.MemberId().ToString(), spListMemberBrowserObject.DisplayText(), 3))), ListViewItem)

                                resultListView.Invoke(New AddListItemDelegate(AddressOf resultListView.Groups(2).Items.Add), clItem)

                            End If
                        Else

                            Dim spSheetInfo As SharePointClientHost.XLListMemberBrowserObject = DirectCast(result, SharePointClientHost.XLListMemberBrowserObject)

                            ' Sheet entries use their display text as both key and text, with
                            ' image index 0, and always go into group 0.
                            Dim clItem As ListViewItem = DirectCast(resultListView.Invoke(New Func(Of ListViewItem)(Function() resultListView.Items.Add(spSheetInfo.DisplayText(), spSheetInfo.DisplayText(), 0))), ListViewItem)

                            resultListView.Invoke(New AddListItemDelegate(AddressOf resultListView.Groups(0).Items.Add), clItem)

                        End If

                        ' iTotalObj stays 1, so the reported percent is processedCount times 100,
                        ' held at 100: 0 on the first object, 100 from the second on.
                        owner.processStatusUpdater.OnProcessStatusUpdate(TaskWizard.UiText.ProcessingListsStatus(), CInt(Math.Min(100, (processedCount / iTotalObj) * 100)))

                    Catch ex As System.Exception

                        'LOG ERROR
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.UiText.ApplicationName(), TaskWizard.UiText.OnCollectLogSource(), ex.Message)

                    Finally

                        ' Advancing here, rather than inside Try, keeps the progress count moving
                        ' after a failed item.
                        processedCount = processedCount + 1

                    End Try

                End If

            End Sub

        End Class

#End Region

#Region "STATE CHANGE"

        ''' <summary>
        ''' Acts only when FODirtyBit is set. It then sets FONodeCheck and FOLoaded and clears the
        ''' bit, so repeat calls do nothing until the bit is set again.
        ''' </summary>
        Private Sub MarkStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)

            Try

                If FODirtyBit Then

                    FONodeCheck = True

                    FOLoaded = True

                    FODirtyBit = False

                End If

            Catch ex As System.Exception

                'LOG ERROR
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.UiText.ApplicationName(), System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)

            End Try

        End Sub

#End Region

    End Class

End Namespace
