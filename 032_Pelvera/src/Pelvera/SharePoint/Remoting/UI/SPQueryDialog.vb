' Modal dialog that hosts a query-building control for one list. The constructor hands the request
' manager, web URL and list GUID to the control, and the first activation makes the control load
' the list's fields. OK or Cancel sets DialogResult, and the caller then reads the finished query
' through ViewQuery.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.IO

Namespace Pelvera.SharePoint.Remoting.UI
Public Class SPQueryDialog

    Sub New(ByVal manager As HttpRequestManager, ByVal webUrl As String, ByVal listGuid As Guid)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.QueryControl.InitializeControl(manager, webUrl, listGuid)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        ' Writes the current query to TestFile.xml, relative to the process working directory,
        ' replacing any earlier copy.
        Using sw As New StreamWriter("TestFile.xml")
            sw.Write(Me.QueryControl.GetSPQueryString)
            sw.Close()
        End Using

    End Sub

    Private Sub SPQueryDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Static keeps this flag across Activated events, so fields load only on the first
        ' activation and not each time the form regains focus.
        Static LoadingFields As Boolean = False
        Me.Refresh()
        Me.Select()
        If LoadingFields = False Then
            LoadingFields = True
            Me.QueryControl.LoadFields()
        End If
    End Sub
    Public ReadOnly Property ViewQuery As String
        Get
            Return Me.QueryControl.GetSPQueryString
        End Get
    End Property
End Class
End Namespace
