' Stand-in for Migrator.exe, the server-side export/import program that the agent (040) starts; it is not in the repo.
' It acts on the agent's arguments over the SharePoint stand-in's site store (stubs/Microsoft.SharePoint.Client: root in
' the environment variable SP_STANDIN_ROOT; a site http://host:port/a/b is the folder <root>/host/a/b, matched without
' regard to case):
'   export  "url" "OT:" "package" "DE:" "SE:" "VR:" "ID:" "EX:" "port" "isUpgrade"   writes the site's files into a zip package
'   import  "url" "package" "ID:" "WP:" "SE:" "UV:" "IU:" "ST:" "OT:" "port" "isUpgrade" reads the package back into the site
'   size    "url" "PN:port" "ID:" "OT:" "DE:"                                         reports the bytes the site's files take
' DE:False keeps to the site's own folder, without sub folders. Progress goes to the agent as UpdateExportRequest(ID, message)
' at http://localhost:<port>/SPHost; when the agent no longer knows the request (or no longer answers) the run stops.
Imports System.ServiceModel

Public Module Program

    Private agent As IAgentProgress
    Private requestId As String
    Private reported As Boolean

    Public Function Main(ByVal args As String()) As Integer
        Dim values As New List(Of String)
        Dim options As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each arg As String In args
            If arg.Length >= 3 AndAlso arg(2) = ":"c AndAlso Char.IsUpper(arg(0)) AndAlso Char.IsUpper(arg(1)) Then
                options(arg.Substring(0, 2)) = arg.Substring(3)
            Else
                values.Add(arg)
            End If
        Next
        If values.Count = 0 OrElse Not options.ContainsKey("ID") Then
            Console.Error.WriteLine("Migrator stand-in: a site url and ID: are required.")
            Return 1
        End If
        requestId = options("ID")

        Dim port As String = Nothing
        If options.ContainsKey("PN") Then
            port = options("PN")
        ElseIf values.Count >= 3 Then
            port = values(2)
        End If
        Dim factory As New ChannelFactory(Of IAgentProgress)(New BasicHttpBinding(), New EndpointAddress("http://localhost:" & port & "/SPHost"))
        agent = factory.CreateChannel()

        Try
            Dim root As String = Environment.GetEnvironmentVariable("SP_STANDIN_ROOT")
            If String.IsNullOrEmpty(root) Then
                Throw New InvalidOperationException("SP_STANDIN_ROOT is not set.")
            End If
            Dim siteFolder As String = SiteFolderOf(root, values(0))
            Dim descendants As Boolean = Not options.ContainsKey("DE") OrElse Not String.Equals(options("DE"), "False", StringComparison.OrdinalIgnoreCase)

            If options.ContainsKey("PN") Then
                Dim bytes As Long = 0
                For Each file As String In SiteFiles(siteFolder, descendants)
                    bytes += New FileInfo(file).Length
                Next
                Report(bytes.ToString())
            ElseIf options.ContainsKey("WP") Then
                Import(values(1), siteFolder)
            Else
                Export(siteFolder, values(1), descendants)
            End If
            Return 0
        Catch ex As StoppedException
            Return 2
        Catch ex As Exception
            Try
                Report("Error: " & ex.Message)
            Catch stopped As StoppedException
            End Try
            Return 1
        End Try
    End Function

    Private Sub Export(ByVal siteFolder As String, ByVal package As String, ByVal descendants As Boolean)
        If Directory.Exists(package) Then
            package = Path.Combine(package, requestId & ".zip")
        End If
        Dim files As List(Of String) = SiteFiles(siteFolder, descendants)
        Using archive As ZipArchive = ZipFile.Open(package, ZipArchiveMode.Create)
            For i As Integer = 0 To files.Count - 1
                Dim relative As String = files(i).Substring(siteFolder.Length).TrimStart(Path.DirectorySeparatorChar).Replace(Path.DirectorySeparatorChar, "/"c)
                Report(String.Format("Exporting {0} of {1}: {2}", i + 1, files.Count, relative))
                archive.CreateEntryFromFile(files(i), relative)
            Next
        End Using
        Report(String.Format("Export completed: {0} items in {1}", files.Count, package))
    End Sub

    Private Sub Import(ByVal package As String, ByVal siteFolder As String)
        Using archive As ZipArchive = ZipFile.OpenRead(package)
            Dim entries As List(Of ZipArchiveEntry) = archive.Entries.Where(Function(e) Not e.FullName.EndsWith("/")).ToList()
            For i As Integer = 0 To entries.Count - 1
                Report(String.Format("Importing {0} of {1}: {2}", i + 1, entries.Count, entries(i).FullName))
                Dim target As String = Path.Combine(siteFolder, entries(i).FullName.Replace("/"c, Path.DirectorySeparatorChar))
                Directory.CreateDirectory(Path.GetDirectoryName(target))
                entries(i).ExtractToFile(target, True)
            Next
            Report(String.Format("Import completed: {0} items", entries.Count))
        End Using
    End Sub

    Private Function SiteFolderOf(ByVal root As String, ByVal url As String) As String
        Dim site As New Uri(url)
        Dim folder As String = FolderIn(root, site.Host)
        For Each segment As String In site.AbsolutePath.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            folder = FolderIn(folder, Uri.UnescapeDataString(segment))
        Next
        If Not Directory.Exists(folder) Then
            Throw New DirectoryNotFoundException("No site at " & url)
        End If
        Return folder
    End Function

    ''' <summary>
    ''' The sub folder of that name, whatever its case, when there is one.
    ''' </summary>
    Private Function FolderIn(ByVal parent As String, ByVal name As String) As String
        If Directory.Exists(parent) Then
            For Each existing As String In Directory.GetDirectories(parent)
                If String.Equals(Path.GetFileName(existing), name, StringComparison.OrdinalIgnoreCase) Then
                    Return existing
                End If
            Next
        End If
        Return Path.Combine(parent, name)
    End Function

    Private Function SiteFiles(ByVal siteFolder As String, ByVal descendants As Boolean) As List(Of String)
        Dim files As List(Of String) = Directory.GetFiles(siteFolder, "*", If(descendants, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)).ToList()
        files.Sort(StringComparer.Ordinal)
        Return files
    End Function

    ''' <summary>
    ''' Hands the message to the agent; a request that the agent no longer knows, or an agent that no longer answers, stops the run.
    ''' </summary>
    Private Sub Report(ByVal message As String)
        Dim known As Boolean
        Try
            known = agent.UpdateExportRequest(requestId, message)
            ' The agent records an export or import request just after it starts this program: the first report may
            ' come before that.
            Dim waited As Integer = 0
            While Not known AndAlso Not reported AndAlso waited < 3000
                Threading.Thread.Sleep(200)
                waited += 200
                known = agent.UpdateExportRequest(requestId, message)
            End While
        Catch ex As CommunicationException
            Throw New StoppedException()
        Catch ex As TimeoutException
            Throw New StoppedException()
        End Try
        If Not known Then
            Throw New StoppedException()
        End If
        reported = True
    End Sub

    Private Class StoppedException
        Inherits Exception
    End Class

End Module
