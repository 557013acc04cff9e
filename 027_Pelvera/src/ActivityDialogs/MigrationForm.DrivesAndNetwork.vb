' Fills the form's source tree and source list with computer drives, network domains, the servers
' in a domain, the shares on a server and single files, and routes a selected tree node to the
' matching loader. DispatchNodeLoad picks a loader from the node's ImageKey. Each loader sets that
' same key on the child nodes it creates, so selecting a domain node leads to LoadDomainServers
' and selecting a server node leads to LoadServerShares. Each loader clears the target list,
' rebuilds its columns and refills it on every call. Tree children are added only when the parent
' node has none yet and subfolder listing is on, and they are added through SourceTreeView.Invoke.
' Failures are logged per item and per call rather than rethrown, so one bad entry does not stop
' the others.
Imports TaskWizard
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging

Namespace ActivityDialogs
Partial Public Class MigrationForm
Inherits System.Windows.Forms.Form
Implements App2.IUIManager, MappingWizard.ILocalizable

#Region "Dosya öğesi ekle"
    ''' <summary>
    ''' Verilen dosyayı kaynak ağaca ve kaynak listeye ekler.
    ''' </summary>
    ''' <param name="DiskDirectoryPath">Disk yolu.</param>
    ''' <param name="ParentImportNode">Üst içeri aktar düğümü.</param>
    ''' <param name="targetListView">Kaynak görünümü.</param>
    ''' <remarks></remarks>
    Private Sub AddFileEntry(ByVal DiskDirectoryPath As String, ByVal ParentImportNode As TreeNode, _
    ByVal targetListView As ListView)

        ' Any exception is logged and swallowed. If the failure comes after AddTreeNode, the tree
        ' entry stays in place without its list item.
        Try
            ' The dictionary maps each option key to a flag, and only keys flagged True count as
            ' selected.
            Dim ExtensionList As Generic.Dictionary(Of String, Boolean) = _
                ReadFlaggedEntries(DiskDirectoryPath) ' Seçenekleri listele.
            ' This stays empty when no flag is True. For {a: False, b: True, c: True}, the first
            ' True entry the dictionary enumerates, here "b", is used.
            Dim selectedExtension As String = String.Empty ' Seçilen uzantı.

            ' Seçili seçenek bulunmaz ise boş veriyi kullan.
            If ExtensionList.ContainsValue(True) Then
                ' Hangi seçenek seçilimiş ise onu al ve ekleme yap.
                selectedExtension = ExtensionList.FirstOrDefault( _
                                                    Function(filterData) _
                                                    filterData.Value = True).Key
            End If
            ' Dosya resmi ve ağaç düğümü ekleme
            AddImage(DiskDirectoryPath, GetFileIcon(DiskDirectoryPath))
            ' The tree text drops the folder and extension, so a path ending in report.txt shows
            ' as "report". The full path and the selected extension go along as the node's data.
            AddTreeNode(ParentImportNode, IO.Path.GetFileNameWithoutExtension(DiskDirectoryPath), _
            DiskDirectoryPath, selectedExtension)

            ' When the caller passes Nothing for the list, only the tree is updated.
            If Not IsNothing(targetListView) Then
                AddImage(DiskDirectoryPath, GetFileIcon(DiskDirectoryPath))

                ' Yeni bir içeri aktarma öğesi oluştur.
                Dim newListViewItem As New ListViewItem
                ' Dosyayı listeye ekleme
                newListViewItem = targetListView.Items.Add( _
                                        FileSystemUtilities.FileUtilities.GetDisplayName(DiskDirectoryPath, False), DiskDirectoryPath)
                ' içeri aktarılacak dosyayı özellikleri için ekle.
                newListViewItem.Tag = selectedExtension

                ' The item ends up with four columns: the display name, an empty cell, a resource
                ' text, and the file size as returned by GetSize and turned into a string with
                ' CStr.
                Dim fileInfo As New FileSystemUtilities.FileDetails
                fileInfo = FileSystemUtilities.FileUtilities.GetFileDetails(DiskDirectoryPath)
                With newListViewItem.SubItems
                    .AddRange( _
                    {"", _
                    ResourceStrings.dwt(), _
                    CStr(fileInfo.GetSize())})
                End With
            End If

        Catch ex As Exception
            ' Logla.
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            ResourceStrings.dre(), _
            ResourceStrings.dwu(), ex.Message)
        End Try
    End Sub
#End Region

#Region "Bilgisayar"

#Region "Sürücüleri kaynak görünüme yükle"
    ''' <summary>
    ''' Sürücüleri kaynak görünüme yükler.
    ''' </summary>
    ''' <param name="drivesNode">Sürücüler düğümü.</param>
    ''' <param name="isEnumerateSubs">Alt dizinler listelensin mi?</param>
    ''' <param name="targetListView">Kaynak liste görünümü.</param>
    ''' <remarks></remarks>
    Private Sub LoadDrives(ByVal drivesNode As TreeNode, ByVal isEnumerateSubs As Boolean, _
                       ByVal targetListView As ListView)

        ' Kök dizin dizisi.
        Dim drivesArray() As System.IO.DriveInfo
        ' ilk kez listelene bilir.
        Dim isFirstLoad As Boolean = False
        ' These two are declared outside the loop and reassigned for every drive. The Select below
        ' has a case for each DriveType member, so itemImageName never carries over from the
        ' previous drive.
        Dim itemImageName As String = ""
        Dim itemText As String = ""

        ' Work status güncelleme
        processStatusUpdater.OnProcessStatusUpdate( _
            ResourceStrings.dwi())

        ' The outer Try covers GetDrives and the list setup. A failure there logs one message and
        ' loads no drives. The Finally block still runs after the Exit Sub below.
        Try
            ' dizinleri listele.
            drivesArray = System.IO.DriveInfo.GetDrives

            ' Tree children are created only when the drives node has no children yet, so calling
            ' this again does not duplicate drive nodes. The list, however, is rebuilt on every
            ' call.
            If drivesNode.GetNodeCount(False) = 0 Then
                isFirstLoad = True
            End If

            ' Kaynak görünümü temizle
            If Not IsNothing(targetListView) Then
                ' This removes only the items. BuildListColumns then sets four columns for the
                ' drive view.
                targetListView.Items.Clear()
                ' kolon lari yukle
                BuildListColumns(4, targetListView, True, True)
            End If

            ' Each drive has its own Try. A drive that is not ready shows fallback size text
            ' instead of reading TotalSize or AvailableFreeSpace; other failures are logged, and
            ' the remaining drives still load.
            For Each driveItem As System.IO.DriveInfo In drivesArray
                Try
                    Select Case driveItem.DriveType
                        Case System.IO.DriveType.Unknown, System.IO.DriveType.NoRootDirectory
                            itemImageName = ResourceStrings.dtv()

                        Case System.IO.DriveType.Removable          ' disket vb
                            itemImageName = ResourceStrings.dtw()

                        Case System.IO.DriveType.Fixed
                            itemImageName = ResourceStrings.dtx()

                        Case System.IO.DriveType.Network
                            itemImageName = ResourceStrings.dty()

                        Case System.IO.DriveType.CDRom
                            itemImageName = ResourceStrings.dtz()

                        Case System.IO.DriveType.Ram
                            itemImageName = ResourceStrings.dwj()

                    End Select

                    ' The raw drive Name is the key for the icon, the tree node's ImageKey and
                    ' Tag, and the list item's ImageKey and Tag. DispatchNodeLoad later builds a
                    ' DriveInfo from that Tag.
                    itemText = driveItem.Name

                    ' imaj resim oluştur. 
                    AddImage(itemText, GetFileIcon(itemText))

                    ' One trailing character equal to ResourceStrings.Κ is removed. The trimmed
                    ' name is used only inside the fixed-drive display text, while keys and tags
                    ' keep the full Name.
                    If itemText.EndsWith(ResourceStrings.Κ()) Then
                        itemText = itemText.Substring(0, itemText.Length - 1)
                    End If

                    ' Non-fixed drives display their raw Name. A fixed drive with a label shows
                    ' prefix plus label, one without a label shows a fallback text, and both are
                    ' followed by dwl, the trimmed name and dwm.
                    Dim itemDisplayText = driveItem.Name
                    If driveItem.DriveType = IO.DriveType.Fixed Then
                        itemDisplayText = _
                            IIf(driveItem.VolumeLabel IsNot Nothing _
                                And Not String.IsNullOrEmpty(driveItem.VolumeLabel), _
                                    ResourceStrings.drs() & _
                                    driveItem.VolumeLabel, _
                                    ResourceStrings.dwk()) & _
                    ResourceStrings.dwl() & _
                    itemText & _
                    ResourceStrings.dwm()
                    End If

                    ' kaynak ağaca ekleme
                    If isEnumerateSubs And (isFirstLoad = True) Then
                        ' ImageKey and SelectedImageKey match the key passed to AddImage above, so
                        ' the node shows this drive's own icon.
                        Dim sourceNode As New TreeNode(itemDisplayText)
                        sourceNode.ImageKey = driveItem.Name
                        sourceNode.SelectedImageKey = driveItem.Name
                        sourceNode.Tag = driveItem.Name
                        sourceNode.Nodes.Add(Nothing, ResourceStrings.dvu(), _
                                            ResourceStrings.dsv(), ResourceStrings.dsv())
                        ' The node is added on the thread that owns SourceTreeView. Because the
                        ' key is the drive Name and not a dispatch key, selecting it later reaches
                        ' Case Else in DispatchNodeLoad.
                        SourceTreeView.Invoke(New AddNodeDelegate(AddressOf drivesNode.Nodes.Add),
                        {sourceNode})
                    End If

                    ' The item is added to SourceListView, while the Nothing check and the
                    ' clearing use targetListView. DispatchNodeLoad passes SourceListView as the
                    ' target, so on that path they are the same control.
                    If Not IsNothing(targetListView) Then
                        ' kaynak liste için ekleme
                        Dim sourceListViewItem As New ListViewItem(itemDisplayText)
                        ' The list item uses the same icon key and Tag as the tree node, so both
                        ' views identify the drive by its Name.
                        sourceListViewItem.ImageKey = driveItem.Name
                        sourceListViewItem.Tag = driveItem.Name

                        With sourceListViewItem.SubItems
                            .Add(itemImageName)
                            If Err.Number <> 0 Then
                                .Add(ResourceStrings.dwn())
                            End If
                            .Add(If(driveItem.IsReady, FileSystemUtilities.FileUtilities.FormatSize(driveItem.TotalSize), ResourceStrings.Δ()))
                            If Err.Number <> 0 Then
                                .Add(ResourceStrings.Δ())
                            End If
                            .Add(If(driveItem.IsReady, FileSystemUtilities.FileUtilities.FormatSize(driveItem.AvailableFreeSpace), ResourceStrings.Δ()))
                            If Err.Number <> 0 Then
                                .Add(ResourceStrings.Δ())
                            End If
                        End With
                        SourceListView.Items.Add(sourceListViewItem)
                    End If

                Catch ex As Exception
                    ' Logla.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            ResourceStrings.dre(), _
            ResourceStrings.dwo(), ex.Message)
                End Try
            Next

            Exit Sub
        Catch ex As Exception
            ' Logla.
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            ResourceStrings.dre(), _
            ResourceStrings.dwp(), ex.Message)
        Finally
            drivesArray = Nothing
        End Try
    End Sub
#End Region

#Region "Düğümü kaynak görünüme yükle"
    ''' <summary>
    ''' Seçilen düğümün türüne göre içeriğini kaynak ağaca ve kaynak görünüme yükler.
    ''' </summary>
    ''' <param name="importNode">İçeri aktarma düğümü.</param>
    ''' <remarks></remarks>
    Private Sub DispatchNodeLoad(ByVal importNode As TreeNode)
        ' The context carries the node and this form so that the not-ready warning callbacks below
        ' can be run through Invoke.
        Dim context As New NodeContext()
        context.Node = importNode
        context.OwnerForm = Me
        Dim Stopped As Boolean = False
        ' Stopped starts as the form's enumerateSubFolders value and is passed to every loader as
        ' its subfolder flag. Only the dsy path branch below changes it, forcing it to True.
        Stopped = enumerateSubFolders
        Dim DirePath As String
        ' Aktar komutunu al.
        Dim NodeKey As String = importNode.ImageKey

        ' The keys tested here are the ImageKeys the loaders assign: dwe for domain nodes from
        ' LoadNetworkDomains, and dvz for server nodes from LoadDomainServers. Drive nodes from
        ' LoadDrives use the drive Name instead, so they fall through to Case Else.
        Select Case NodeKey
            ' Bilgisayar 
            Case ResourceStrings.dsb()
                LoadComputerNode(importNode, Stopped, _
                    SourceListView)
                Return
            ' Sürücüler
            Case ResourceStrings.dso()
                LoadDrives(importNode, Stopped, _
                    SourceListView)
                Return
            ' Ağ
            Case ResourceStrings.dse()
                LoadNetworkDomains(importNode, Stopped, _
                    SourceListView)
                Return
            ' Kısayollar
            Case ResourceStrings.dwq()
                LoadShortcutItems(importNode, Stopped, _
                    SourceListView)
                Return
            ' Etki alanı
            Case ResourceStrings.dwe()
                LoadDomainServers(importNode, Stopped, _
                    SourceListView)
                Return
            ' Sunucu
            Case ResourceStrings.dvz()
                LoadServerShares(importNode, Stopped, _
                    SourceListView)
                Return
            ' Disket diski, Yerel diskler, Taşınabilir diskler
            Case ResourceStrings.dtv(), ResourceStrings.dtw(), ResourceStrings.dtx(), ResourceStrings.dty(), ResourceStrings.dtz()
                ' The Tag must be a drive root string for DriveInfo. A drive that is not ready
                ' gets a warning instead of a directory read.
                Dim drv As New IO.DriveInfo(CType(importNode.Tag, String))
                If drv.IsReady Then
                    LoadDirectoryContents(drv.Name, importNode, SourceListView, Stopped)
                Else
                    ' This branch uses ShowTagWarning, while the fixed-drive path in Case Else
                    ' uses ShowTagNotice. Both run on the form's thread.
                    Invoke(New ResultCallback(Of DialogResult)(AddressOf context.ShowTagWarning))
                    ' Kaynak görünümü temizle
                    If Not IsNothing(SourceListView) Then
                        ' ListView.Clear removes the columns as well as the items. A later loader
                        ' rebuilds the columns through BuildListColumns.
                        SourceListView.Clear()
                    End If
                End If
                Return

            ' This branch returns only for fixed drives; for any other node the path resolution
            ' after End Select runs and LoadDirectoryContents is called once at the end.
            Case Else
                ' Sabit sürücü ise doğrudan yükle.
                If IsFixedDrive(CType(importNode.Tag, String)) Then
                    ' IsFixedDrive decided from the Tag, so the same Tag is used as the DriveInfo
                    ' root. For example, a LoadDrives node tagged with a drive Name is loaded
                    ' directly from that drive.
                    Dim drv As New IO.DriveInfo(CType(importNode.Tag, String))
                    If drv.IsReady Then
                        LoadDirectoryContents(drv.Name, importNode, SourceListView, Stopped)
                    Else
                        Invoke(New ResultCallback(Of DialogResult)(AddressOf context.ShowTagNotice))
                        If Not IsNothing(SourceListView) Then
                            SourceListView.Clear()
                        End If
                    End If
                    Return
                End If
        End Select

        ' Standart klasörlerdeki dosya ve dizinleri geç.
        DirePath = importNode.FullPath

        ' Each branch turns the node's display path into a real file-system path. In this first
        ' branch, the number of characters removed is the length of dsp, not the length of the dtr
        ' prefix that was tested.
        If DirePath.StartsWith(ResourceStrings.dtr()) Then
            ' Bilgisayar düğümün altındayken
            DirePath = DirePath.Substring(ResourceStrings.dsp().Length)

        ElseIf DirePath.StartsWith(ResourceStrings.dwr()) Then
            ' Standart klasör düğümlerindeyken
            DirePath = CType(importNode.Tag, String)

            ' Paylaşılan kaynakların altındaki düğümlerde
        ElseIf DirePath.StartsWith(ResourceStrings.dts()) Then
            ' Yolun baş kısmını geç
            DirePath = DirePath.Substring(ResourceStrings.dsk().Length)

            ' Tüm paylaşımdaki dizin için yolu düzelt.
            DirePath = ResourceStrings.dsj() & DirePath.Substring(DirePath.IndexOf(ResourceStrings.Κ()))

            ' Yerel ve uzak ağa dizin menü altındaki düğümlerde
        ElseIf DirePath.StartsWith(ResourceStrings.dws()) Then
            ' In these branches the display path is ignored and the path stored in the node's Tag
            ' is used instead.
            DirePath = CType(importNode.Tag, String)

        ElseIf DirePath.StartsWith(ResourceStrings.dsy()) Then
            DirePath = CType(importNode.Tag, String)
            ' Subfolder listing is forced on for nodes under the dsy prefix, whatever the form's
            ' setting is.
            Stopped = True

        ElseIf DirePath.Equals(ResourceStrings.duc()) Then
            DirePath = CType(importNode.Tag, String)
        End If

        ' A path that matched none of the prefixes reaches this call unchanged as the node's
        ' FullPath.
        LoadDirectoryContents(DirePath, importNode, SourceListView, Stopped)
    End Sub
#End Region

#Region "Ağı kaynak görünüme yükle"
    ''' <summary>
    ''' Ağ düğümünü kaynak görünüme yükler.
    ''' </summary>
    ''' <param name="importNode">İçeri aktar düğümü.</param>
    ''' <param name="EnumerateSubs">Alt dizinler listelensin mi?</param>
    ''' <param name="targetListView">Kaynak liste görünümü.</param>
    ''' <remarks></remarks>
    Private Sub LoadNetworkDomains(ByVal importNode As TreeNode, _
        ByVal EnumerateSubs As Boolean, _
                               ByVal targetListView As ListView)
        ' Listelenmiş
        Dim alreadyEnumerated As Boolean = False
        ' The Network instance is used only for this call. The Finally block drops the reference.
        Dim network As Utility.Network
        Dim DomainList As New Collections.Generic.List(Of String)

        Dim doneWork As Long = 0
        Dim currentWorkIndex As Integer = 0
        Dim totalWork As Integer = 0

        ' Work status güncelleme
        processStatusUpdater.OnProcessStatusUpdate( _
            ResourceStrings.dwd())

        Try
            network = New Utility.Network()
            DomainList = network.GetDomains()

            ' çalışma status sıfırla
            currentWorkIndex = 0
            ' Progress is currentWorkIndex / totalWork * 100 with floating-point division, so the
            ' 2nd of 4 domains reports 50. An empty list skips the loop, so the division never
            ' runs with a zero total.
            totalWork = DomainList.Count

            ' İlk kez listelene bilir?
            If importNode.GetNodeCount(False) = 0 Then
                ' İlk listeleme
                alreadyEnumerated = True
            End If

            ' Kaynak görünümü temizle
            If Not IsNothing(targetListView) Then
                targetListView.Items.Clear()
                ' kolon lari yukle
                BuildListColumns(2, targetListView, False, True)
            End If

            ' Each domain has its own Try, so a failure on one domain is logged with its own
            ' messages and the loop moves on.
            For Each foundDomain In DomainList
                Try
                    ' kaynak ağaca ekle
                    If EnumerateSubs And alreadyEnumerated = True Then
                        ' The domain name becomes the node text, and LoadDomainServers later reads
                        ' it back from importNode.Text. The dwe image key routes the node there,
                        ' and its single child entry uses the ijv text.
                        Dim sourceNode As New TreeNode(foundDomain)
                        sourceNode.ImageKey = ResourceStrings.dwe()
                        sourceNode.SelectedImageKey = ResourceStrings.dwe()
                        sourceNode.Tag = ""
                        sourceNode.Nodes.Add(Nothing, ResourceStrings.ijv(), _
                                            ResourceStrings.dsv(), ResourceStrings.dsv())

                        ' The counter moves only when a tree node is added. On later calls, or
                        ' with listing off, no per-domain progress is reported.
                        currentWorkIndex += 1
                        processStatusUpdater.OnProcessStatusUpdate( _
                            ResourceStrings.dwf() & _
                            Pelvera.Windows.Application.Text.StringFormat.Quotes(foundDomain) & _
                            ResourceStrings.dph(), _
                            (currentWorkIndex / totalWork) * 100)

                        SourceTreeView.Invoke(New AddNodeDelegate(AddressOf importNode.Nodes.Add), _
                        {sourceNode})

                    End If

                    If Not IsNothing(targetListView) Then
                        ' kaynak liste için ekleme
                        Dim sourceListViewItem As ListViewItem
                        ' The list item shows the domain name with the domain icon key. Its empty
                        ' Tag matches the tree node's.
                        sourceListViewItem = targetListView.Items.Add(foundDomain, ResourceStrings.dwe())
                        sourceListViewItem.Tag = ""
                    End If

                Catch ex As Exception
                    ' Logla.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            ResourceStrings.dre(), _
            ResourceStrings.dwg(), ResourceStrings.dwh(), ex.Message)
                End Try
            Next

        Catch ex As Exception
            ' Logla.
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            ResourceStrings.dre(), _
            ResourceStrings.dwg(), ex.Message)
        Finally
            network = Nothing
        End Try

    End Sub

#End Region

#Region "Ağ etki alanlarını kaynak görünüme yükle"
    ''' <summary>
    ''' Etki alanındaki sunucuları kaynak görünüme yükler.
    ''' </summary>
    ''' <param name="importNode">İçeri aktar düğümü.</param>
    ''' <param name="EnumerateSubs">Alt dizinler listelensin mi?</param>
    ''' <param name="targetListView">Kaynak liste görünümü.</param>
    ''' <remarks></remarks>
    Private Sub LoadDomainServers(ByVal importNode As TreeNode, _
    ByVal EnumerateSubs As Boolean, _
                                ByVal targetListView As ListView)
        ' Listelenmiş
        Dim alreadyEnumerated As Boolean = False
        Dim network As Utility.Network
        Dim ServerList As New Collections.Generic.List(Of String)
        Dim currentWorkIndex As Integer = 0
        Dim totalWork As Integer = 0

        ' Work status güncelleme
        processStatusUpdater.OnProcessStatusUpdate( _
            ResourceStrings.ijv())

        Try
            network = New Utility.Network()
            ' importNode.Text is the domain name that LoadNetworkDomains put on this node.
            ServerList = network.GetServersInDomain(importNode.Text)

            ' çalışma durumunu sıfırla.
            currentWorkIndex = 0
            ' This count is the denominator for the progress percentage below. With no servers the
            ' loop never runs, so there is no division by zero.
            totalWork = ServerList.Count

            ' Özellikler daha önce listelenmiş mi?
            If importNode.GetNodeCount(False) = 0 Then
                ' İlk kez listeleme
                alreadyEnumerated = True
            End If

            ' Kaynak görünümü temizle
            If Not IsNothing(targetListView) Then
                targetListView.Items.Clear()
                ' kolon lari yukle
                BuildListColumns(2, targetListView, False, True)
            End If

            For Each foundServer In ServerList
                Try
                    ' One icon is shared by every server. It is read from the first server's path,
                    ' dsj followed by the server name, and later servers reuse the cached key.
                    If Not imgSource.Images.ContainsKey(ResourceStrings.dvz()) Then
                        AddImage(ResourceStrings.dvz(), GetFileIcon(ResourceStrings.dsj() & foundServer))
                    End If
                    ' kaynak ağaca ekleme
                    If EnumerateSubs And alreadyEnumerated = True Then
                        Dim sourceNode As New TreeNode(foundServer)
                        ' The dvz key makes DispatchNodeLoad send this node to LoadServerShares,
                        ' which uses the node text as the server name.
                        sourceNode.ImageKey = ResourceStrings.dvz()
                        sourceNode.SelectedImageKey = ResourceStrings.dvz()
                        sourceNode.Tag = ""
                        sourceNode.Nodes.Add(Nothing, ResourceStrings.dvr(), _
                                            ResourceStrings.dsv(), ResourceStrings.dsv())

                        ' As with domains, progress advances only when a tree node is created.
                        ' Reaching 100 requires the last server to be added.
                        currentWorkIndex += 1
                        processStatusUpdater.OnProcessStatusUpdate( _
                            ResourceStrings.dwa() & _
                            Pelvera.Windows.Application.Text.StringFormat.Quotes(foundServer) & _
                            ResourceStrings.dph(), _
                            (currentWorkIndex / totalWork) * 100)

                        SourceTreeView.Invoke(New AddNodeDelegate(AddressOf importNode.Nodes.Add), _
                        {sourceNode})
                    End If


                    If Not IsNothing(targetListView) Then
                        ' kaynak listeye ekleme
                        Dim sourceListViewItem As ListViewItem
                        ' The list item uses the same shared dvz icon. Its empty Tag matches the
                        ' tree node's.
                        sourceListViewItem = targetListView.Items.Add(foundServer, ResourceStrings.dvz())
                        sourceListViewItem.Tag = ""
                    End If

                Catch ex As Exception
                    ' Logla.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                   ResourceStrings.dre(), _
                   ResourceStrings.dwb(), ResourceStrings.dwc(), ex.Message)
                End Try
            Next

        Catch ex As Exception
            ' Logla.
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            ResourceStrings.dre(), _
            ResourceStrings.dwb(), ex.Message)
        Finally
            network = Nothing
        End Try
    End Sub
#End Region

#Region "Sunucu paylaşımlarını kaynak görünüme yükle"
    ''' <summary>
    ''' Sunucudaki paylaşılan klasörleri kaynak görünüme yükler.
    ''' </summary>
    ''' <param name="importNode">Yükleme için içeri aktar düğümü.</param>
    ''' <param name="EnumerateSubs">Alt dizinler listelensin mi?</param>
    ''' <param name="targetListView">Kaynak liste görünümü.</param>
    ''' <remarks></remarks>
    Private Sub LoadServerShares(ByVal importNode As TreeNode, ByVal EnumerateSubs As Boolean, _
                                ByVal targetListView As ListView)
        ' Listelenmiş
        Dim alreadyEnumerated As Boolean = False
        Dim network As Utility.Network
        Dim UNCPath As String = String.Empty

        Dim SharesList As New Collections.Generic.List(Of String)
        Dim currentWorkIndex As Integer = 0
        Dim totalWork As Integer = 0
        ' Work status güncelleme
        processStatusUpdater.OnProcessStatusUpdate( _
            ResourceStrings.dvr())
        Try
            network = New Utility.Network()

            ' Ağ isteği yapmadan önce sunucu için oturum aç.
            Dim ServerPath As String = ResourceStrings.dsj() & importNode.Text
            ' windows authentication kullanılır.
            Dim UserName As String = ""
            Dim Password As String = ""
            Dim logStatus As Boolean
            Dim LogMessage As String = ""

            ' The returned flag decides whether shares are read at all. LogMessage is what gets
            ' logged when the flag is False.
            logStatus = Utility.Network.CreateLoginSession(ServerPath, UserName, Password, LogMessage, True)

            ' As in the other loaders, tree children are created only on the first listing of this
            ' server node. The list is refilled on every call.
            If importNode.GetNodeCount(False) = 0 Then
                ' İlk kez listeleniyor
                alreadyEnumerated = True
            End If

            ' Kaynak görünümü temizle
            If Not IsNothing(targetListView) Then
                targetListView.Items.Clear()
                ' kolon lari yukle
                BuildListColumns(2, targetListView, False, True)
            End If

            ' Shares are read only when the session was opened. Otherwise the failure is logged
            ' together with the login call's error text.
            If logStatus = True Then
                ' Only file-system shares are requested. The server is again identified by the
                ' node text.
                SharesList = network.GetSharesInServer(importNode.Text, Utility.Network.ShareFolderType.FileSystem)

                ' Çalışma durumu sıfırla.
                currentWorkIndex = 0
                totalWork = SharesList.Count

                For Each foundshare In SharesList
                    Try
                        ' One share icon is cached under dvs, taken from the first share's
                        ' formatted path. Later shares reuse it.
                        If Not imgSource.Images.ContainsKey(ResourceStrings.dvs()) Then
                            AddImage(ResourceStrings.dvs(), GetFileIcon(String.Format(ResourceStrings.dvt(), importNode.Text, foundshare)))
                        End If
                        ' kaynak ağaca ekleme
                        If EnumerateSubs And alreadyEnumerated = True Then
                            Dim sourceNode As New TreeNode(foundshare)
                            sourceNode.ImageKey = ResourceStrings.dvs()
                            sourceNode.SelectedImageKey = ResourceStrings.dvs()
                            ' The Tag holds the full share path, built by formatting dvt with the
                            ' server and share names. dvs is not among the keys named in
                            ' DispatchNodeLoad, so selecting this node reaches Case Else and,
                            ' unless IsFixedDrive accepts the Tag, the path resolution there.
                            sourceNode.Tag = String.Format(ResourceStrings.dvt(), importNode.Text, foundshare)
                            ' The tooltip shows the same formatted share path that is stored in
                            ' the Tag.
                            sourceNode.ToolTipText = sourceNode.Tag
                            sourceNode.Nodes.Add(Nothing, ResourceStrings.dvu(), _
                                                ResourceStrings.dsv(), ResourceStrings.dsv())

                            currentWorkIndex += 1
                            processStatusUpdater.OnProcessStatusUpdate( _
                                ResourceStrings.dvv() & _
                                Pelvera.Windows.Application.Text.StringFormat.Quotes(foundshare) & _
                                ResourceStrings.dph(), _
                                (currentWorkIndex / totalWork) * 100)

                            SourceTreeView.Invoke(New AddNodeDelegate(AddressOf importNode.Nodes.Add), _
                            {sourceNode})
                        End If

                        ' kaynak listeye
                        If Not IsNothing(targetListView) Then
                            Dim sourceListViewItem As ListViewItem
                            ' The list item gets the same formatted path as its Tag, so the list
                            ' and the tree describe a share the same way.
                            sourceListViewItem = targetListView.Items.Add(foundshare, ResourceStrings.dvs())
                            sourceListViewItem.Tag = String.Format(ResourceStrings.dvt(), importNode.Text, foundshare)
                        End If

                    Catch ex As Exception
                        ' Logla.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog( _
               ResourceStrings.dre(), _
               ResourceStrings.dvw(), ex.Message)
                    End Try
                Next
            Else
                ' Oturum açılamadı
                ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                ResourceStrings.dre(), _
                ResourceStrings.dvx(), _
                ResourceStrings.dvy(), LogMessage)
            End If

        Catch ex As Exception
            ' Logla.
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                ResourceStrings.dre(), _
                ResourceStrings.dvx(), ex.Message)
        Finally
            network = Nothing
        End Try
    End Sub
#End Region

#End Region

End Class
End Namespace
