' Builds a read-only list of SharePoint web parts for one page file from an XML node whose
' children each carry an ID attribute. The constructor stores the XML, web and file URL, then
' loads at once. Loading fetches each part's document over SOAP and tags it V3 or V2 by the node's
' namespace. It also attaches a zone entry when one matches the part's ID. Lookups return the
' first part matching by position, Guid or title.
Imports System.Xml
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting
Partial Public Class SPWebPartCollection
    Inherits CollectionBase
#Region "Private Variables"
    Private mwebPartsXMLFromWE As XmlNode
    Private mwebRef As SPWeb
    Private mcurFileUrl As String = String.Empty
    Private mWebPartZoneCollection As New List(Of WebPartZoneDetails)
#End Region

#Region "Constructor"
    Friend Sub New(ByVal webPartsXML As XmlNode, ByVal webRef As SPWeb, ByVal fileUrl As String)
        mwebRef = webRef
        mwebPartsXMLFromWE = webPartsXML
        mcurFileUrl = fileUrl
        ' Must run last, because loading reads all three fields set above.
        LoadWebParts()
    End Sub
#End Region

#Region "Methods"
    Private Sub LoadWebParts()
        Try
            If mwebPartsXMLFromWE IsNot Nothing Then
                ClearWebParts()
                Dim node As XmlNode
                For Each node In mwebPartsXMLFromWE
                    Dim spID As String = node.Attributes("ID").Value
                    ' Parts whose fetched document is null or empty are skipped, so the count can
                    ' be lower than the number of child nodes.
                    Dim wpReader As String = mwebRef.RequestManager.Soap.GetWebPartDocument(mwebRef.Url, mcurFileUrl, spID)
                    If Not String.IsNullOrEmpty(wpReader) Then
                        Dim objWebPart As SPWebPart = Nothing
                        Dim xdoc As New XmlDocument
                        Dim versiontype As SPWebPartVersionType = SPWebPartVersionType.Unknown
                        xdoc.LoadXml(wpReader)
                        ' Only these two namespaces, compared case-insensitively, give V3; any
                        ' other namespace, including an empty one, falls to V2.
                        If (node.NamespaceURI.Equals("http://schemas.microsoft.com/WebPart/v3", StringComparison.InvariantCultureIgnoreCase) Or node.NamespaceURI.Equals("http://microsoft.com/sharepoint/webpartpages", StringComparison.InvariantCultureIgnoreCase)) Then
                            versiontype = SPWebPartVersionType.V3
                        Else
                            versiontype = SPWebPartVersionType.V2
                        End If
                        ' Matches on the zone entry's WebPartID as a string, ignoring case; if
                        ' several match, only the first is used.
                        Dim zoneID = From t In mWebPartZoneCollection Where String.Equals(t.WebPartID.ToString, spID, StringComparison.InvariantCultureIgnoreCase)

                        If zoneID IsNot Nothing AndAlso zoneID.Count > 0 Then
                            objWebPart = New SPWebPart(xdoc.Clone, spID, mwebRef, mcurFileUrl, zoneID.First, versiontype)
                        Else
                            objWebPart = New SPWebPart(xdoc.Clone, spID, mwebRef, mcurFileUrl, versiontype)
                        End If
                        MyBase.InnerList.Add(objWebPart)
                    End If
                Next
            End If

        Catch ex As Exception
            ' Any failure ends loading and only its message is logged; parts added before the
            ' failure stay in the list.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWebPartCollection", "LoadWebParts", ex.Message)
        End Try
    End Sub
#End Region

#Region "Public Properties"
    Default Public ReadOnly Property Item(ByVal index As Integer) As SPWebPart
        Get
            ' An index outside 0 to Count - 1 throws rather than returning Nothing.
            Return MyBase.InnerList.Item(index)
        End Get
    End Property


    Default Public ReadOnly Property Item(ByVal ID As Guid) As SPWebPart
        Get
            Dim objWebPart As SPWebPart = Nothing
            For Each wp As SPWebPart In MyBase.InnerList
                ' Boxed Guids compare by value here; the first match wins, and Nothing is returned
                ' if none match.
                If Object.Equals(wp.ID, ID) Then
                    objWebPart = wp
                    Exit For
                End If
            Next
            Return objWebPart
        End Get
    End Property


    Default Public ReadOnly Property Item(ByVal title As String) As SPWebPart
        Get
            Dim objWebPart As SPWebPart = Nothing
            For Each wp As SPWebPart In MyBase.InnerList
                ' The string comparison is ordinal and case-sensitive, so "News" does not find
                ' "news"; it returns Nothing if there is no match.
                If Object.Equals(wp.Title, title) Then
                    objWebPart = wp
                    Exit For
                End If
            Next
            Return objWebPart
        End Get
    End Property

    Public ReadOnly Property FileUrl() As String
        Get
            Return mcurFileUrl
        End Get
    End Property
#End Region

End Class
End Namespace
