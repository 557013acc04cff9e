' Reads a list's folder-level default metadata, fetched once as XML when the object is built, and
' works out which defaults apply to a given folder. Each overload first looks for an a element
' whose href matches the URL-encoded folder path. If there is none, it falls back to the nearest
' ancestor that has one. It then walks up the ancestors again, adding only field names not yet
' seen, so the closest definition of a field wins. Both walks stop at the list's own root folder,
' and any failure is logged and returns whatever was gathered so far.
Imports System.Xml
Imports Pelvera.Windows.Application.Logging
Imports System.Web
Namespace Pelvera.SharePoint.Remoting

    Public Class MetadataDefaults
        Private _list As SPList = Nothing
        ''' <summary>
        ''' Holds the fetched defaults XML; it stays Nothing if loading failed, and then both
        ''' lookups return an empty dictionary.
        ''' </summary>
        Private xmlDoc As XmlDocument
        Public Sub New(ByVal list As SPList)
            _list = list
            ' Defaults are fetched only here, so later server-side changes are not seen by this
            ' instance.
            LoadDefaults()
        End Sub

        ''' <summary>
        ''' The direct lookup uses the supplied server-relative URL instead of the folder's own
        ''' path, while both ancestor walks still start from folder.
        ''' </summary>
        Public Function GetDefaultMetadata(ByVal serverRelativeUrl As String, ByVal folder As SPFolder) As Dictionary(Of String, String)
            Dim tempfolder As SPFolder = folder
            Dim metadataDict As New Dictionary(Of String, String)()
            Try
                If (xmlDoc IsNot Nothing) Then
                    'Get all the defaults for the current folder
                    Dim fieldNodes As XmlNode = xmlDoc.SelectSingleNode("/MetadataDefaults/a[@href=" & XPathLiteral(HttpUtility.UrlPathEncode(serverRelativeUrl)) & "]")
                    ' A matching a element holds one child per field, keyed by its FieldName
                    ' attribute with the default value as its text. A FieldName repeated inside
                    ' one element makes Dictionary.Add throw; the catch logs it and the entries
                    ' added so far are returned.
                    If (fieldNodes IsNot Nothing AndAlso fieldNodes.HasChildNodes) Then
                        For Each fieldNode As XmlElement In fieldNodes
                            metadataDict.Add(fieldNode.GetAttribute("FieldName"), fieldNode.InnerText)
                        Next
                    Else
                        ' With no defaults on the folder itself, this climbs until a parent has
                        ' defaults. It stops once the current folder is the list root or has a URL
                        ' shorter than the list's, which keeps the search inside the list.
                        While folder.ParentFolder IsNot Nothing
                            fieldNodes = xmlDoc.SelectSingleNode("/MetadataDefaults/a[@href=" & XPathLiteral(HttpUtility.UrlPathEncode(folder.ParentFolder.RelativeUrl)) & "]")
                            If (fieldNodes IsNot Nothing AndAlso fieldNodes.HasChildNodes) Then
                                Exit While
                            End If
                            If (folder Is Nothing) Then
                                Exit While
                            End If
                            ' The length test also ends the walk for a folder above the list,
                            ' whose URL is a shorter prefix of the list URL.
                            If folder.AbsoluteUrl = _list.AbsoluteUrl OrElse folder.AbsoluteUrl.Length < _list.AbsoluteUrl.Length Then
                                Exit While
                            End If
                            'Move one level up
                            folder = folder.ParentFolder
                        End While

                        ' fieldNodes now holds the nearest ancestor's element, or whatever the
                        ' last probe returned if the walk stopped at the root.
                        If (fieldNodes IsNot Nothing AndAlso fieldNodes.HasChildNodes) Then
                            For Each fieldNode As XmlElement In fieldNodes
                                metadataDict.Add(fieldNode.GetAttribute("FieldName"), fieldNode.InnerText)
                            Next
                        End If

                    End If

                    ' This second pass, from the starting folder upward, merges every ancestor's
                    ' defaults and skips fields already set, so nearer folders override farther
                    ' ones. Example: with X={Dept=HR} and root Docs={Dept=All, Region=EU}, for
                    ' folder Docs/X/Y the first pass finds X and adds Dept=HR; this pass skips
                    ' Dept and adds Region=EU.
                    While tempfolder.ParentFolder IsNot Nothing
                        fieldNodes = xmlDoc.SelectSingleNode("/MetadataDefaults/a[@href=" & XPathLiteral(HttpUtility.UrlPathEncode(tempfolder.ParentFolder.RelativeUrl)) & "]")
                        If (fieldNodes IsNot Nothing AndAlso fieldNodes.HasChildNodes) Then
                            For Each fieldNode As XmlElement In fieldNodes
                                If (Not metadataDict.ContainsKey(fieldNode.GetAttribute("FieldName"))) Then
                                    metadataDict.Add(fieldNode.GetAttribute("FieldName"), fieldNode.InnerText)
                                End If
                            Next
                        End If
                        If (tempfolder Is Nothing) Then
                            Exit While
                        End If
                        ' The parent lookup above runs before this check, so when tempfolder is
                        ' the list root, the root's own parent is still consulted once before the
                        ' loop exits.
                        If tempfolder.AbsoluteUrl = _list.AbsoluteUrl OrElse tempfolder.AbsoluteUrl.Length < _list.AbsoluteUrl.Length Then
                            Exit While
                        End If
                        'Move one level up
                        tempfolder = tempfolder.ParentFolder
                    End While
                End If
            Catch ex As Exception
                ' Errors are logged rather than raised; the caller receives the partially or
                ' wholly empty dictionary.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "GetDefaultMetadata", "FetchingMetadata values", ex.Message)
            End Try
            Return metadataDict
        End Function

        ''' <summary>
        ''' Resolves defaults for folder, using its own RelativeUrl for the direct lookup; otherwise
        ''' the steps match the URL overload.
        ''' </summary>
        Public Function GetDefaultMetadata(ByVal folder As SPFolder) As Dictionary(Of String, String)
            Dim tempfolder As SPFolder = folder
            Dim metadataDict As New Dictionary(Of String, String)()
            Try
                If (xmlDoc IsNot Nothing) Then
                    'Get all the defaults for the current folder
                    Dim fieldNodes As XmlNode = xmlDoc.SelectSingleNode("/MetadataDefaults/a[@href=" & XPathLiteral(HttpUtility.UrlPathEncode(folder.RelativeUrl)) & "]")
                    If (fieldNodes IsNot Nothing AndAlso fieldNodes.HasChildNodes) Then
                        For Each fieldNode As XmlElement In fieldNodes
                            metadataDict.Add(fieldNode.GetAttribute("FieldName"), fieldNode.InnerText)
                        Next
                    Else
                        While folder.ParentFolder IsNot Nothing
                            fieldNodes = xmlDoc.SelectSingleNode("/MetadataDefaults/a[@href=" & XPathLiteral(HttpUtility.UrlPathEncode(folder.ParentFolder.RelativeUrl)) & "]")
                            If (fieldNodes IsNot Nothing AndAlso fieldNodes.HasChildNodes) Then
                                Exit While
                            End If
                            If (folder Is Nothing) Then
                                Exit While
                            End If
                            If folder.AbsoluteUrl = _list.AbsoluteUrl OrElse folder.AbsoluteUrl.Length < _list.AbsoluteUrl.Length Then
                                Exit While
                            End If
                            'Move one level up
                            folder = folder.ParentFolder
                        End While

                        If (fieldNodes IsNot Nothing AndAlso fieldNodes.HasChildNodes) Then
                            For Each fieldNode As XmlElement In fieldNodes
                                metadataDict.Add(fieldNode.GetAttribute("FieldName"), fieldNode.InnerText)
                            Next
                        End If

                    End If

                    While tempfolder.ParentFolder IsNot Nothing
                        fieldNodes = xmlDoc.SelectSingleNode("/MetadataDefaults/a[@href=" & XPathLiteral(HttpUtility.UrlPathEncode(tempfolder.ParentFolder.RelativeUrl)) & "]")
                        If (fieldNodes IsNot Nothing AndAlso fieldNodes.HasChildNodes) Then
                            For Each fieldNode As XmlElement In fieldNodes
                                If (Not metadataDict.ContainsKey(fieldNode.GetAttribute("FieldName"))) Then
                                    metadataDict.Add(fieldNode.GetAttribute("FieldName"), fieldNode.InnerText)
                                End If
                            Next
                        End If
                        If (tempfolder Is Nothing) Then
                            Exit While
                        End If
                        If tempfolder.AbsoluteUrl = _list.AbsoluteUrl OrElse tempfolder.AbsoluteUrl.Length < _list.AbsoluteUrl.Length Then
                            Exit While
                        End If
                        'Move one level up
                        tempfolder = tempfolder.ParentFolder
                    End While
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "GetDefaultMetadata", "FetchingMetadata values", ex.Message)
            End Try
            Return metadataDict
        End Function

        Private Sub LoadDefaults()
            Try
                ' The fetch is delegated to the parent web's request manager. If it throws, the
                ' error is logged and xmlDoc stays Nothing.
                xmlDoc = _list.ParentWeb.RequestManager.FetchDefaults(_list)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MetadataDefaults", "LoadDefaults", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Builds an XPath string literal for the href comparison, since XPath has no escape for
        ''' quotes inside a literal. Text without a single quote is wrapped in single quotes, and
        ''' text without a double quote in double quotes. Text containing both is split at each
        ''' single quote into concat: a'b"c becomes concat('a',"'",'b"c').
        ''' </summary>
        Private Shared Function XPathLiteral(ByVal value As String) As String
            If value Is Nothing Then value = String.Empty
            If Not value.Contains("'") Then Return "'" & value & "'"
            If Not value.Contains("""") Then Return """" & value & """"
            Return "concat('" & value.Replace("'", "',""'"",'") & "')"
        End Function
    End Class
End Namespace
