' The SharePoint sites (tenants) the site dashboard completes a typed address from (AppHost.TenantSettings), declared
' nowhere in the first commit and written from its caller (MetadataViewer.SiteConnectorForm): in its plainest working
' form, the addresses listed one a line in AllowedTenants.txt of the configuration folder; none when there is no list.
Imports System.IO
Imports Pelvera.XPlica

Namespace AppHost

    Public NotInheritable Class TenantSettings

        Private Sub New()
        End Sub

        Public Shared Function PrepareAllowedTenantList() As List(Of String)
            Dim tenants As New List(Of String)
            Dim listFile As String = Path.Combine(TaskManagerBase.ConfigFolderPath, "AllowedTenants.txt")
            If File.Exists(listFile) Then
                For Each line As String In File.ReadAllLines(listFile)
                    If line.Trim().Length > 0 Then tenants.Add(line.Trim())
                Next
            End If
            Return tenants
        End Function

    End Class

End Namespace
