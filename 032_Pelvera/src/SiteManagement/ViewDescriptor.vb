' Models a server's version number and a list view read from view XML. SiteVersion holds four
' version parts. It maps the major part to product and family enums and to a support check.
' ListView2 is built from a view element and its owning ListDefinition: the constructor resets
' defaults, then parses the element. Query, ViewFields, Url and Aggregations fetch the view XML
' again when their backing field is still Nothing. SaveFrom writes another view's settings to this
' view on the server, and Delete removes it. Both choose SOAP or the client service by the
' connection's communication mode.
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Logging

Namespace SiteManagement
	Public Class SiteVersion
		Private majorNumber As Integer
		Private minorNumber As Integer
		Private buildNumber As Integer
		Private revisionNumber As Integer
		''' <summary>
		''' Defaults to Site; only code in this assembly can change it, through the Friend setter of
		''' SiteType.
		''' </summary>
		Private siteTypeValue As Pelvera.SharePoint.Remoting.SPSiteType = Pelvera.SharePoint.Remoting.SPSiteType.Site
		Friend Sub New(majorPart As Integer, minorPart As Integer, buildPart As Integer, revisionPart As Integer)
			majorNumber = majorPart
			minorNumber = minorPart
			buildNumber = buildPart
			revisionNumber = revisionPart
		End Sub
		Public ReadOnly Property IsSupportedVersion As Boolean
			Get
				' Both tests must pass: a major below 16 fails at once, as does a revision whose
				' decimal text lacks the resource prefix. For example, 15.x.x.x is unsupported
				' whatever its revision.
				If majorNumber < 16 OrElse Not Revision.ToString().StartsWith(Resources2.MessageStrings.RevisionPrefix()) Then Return False
				Return True
			End Get
		End Property
		Public ReadOnly Property Major As Integer
			Get
				Return majorNumber
			End Get
		End Property
		Public ReadOnly Property Minor As Integer
			Get
				Return minorNumber
			End Get
		End Property
		Public ReadOnly Property Build As Integer
			Get
				Return buildNumber
			End Get
		End Property
		Public ReadOnly Property Revision As Integer
			Get
				Return revisionNumber
			End Get
		End Property
		Public ReadOnly Property ProductVersion As Pelvera.SharePoint.Remoting.SPVersionType
			Get
				' Only majors 6, 11, 12 and 14 have a case here.
				Select Case majorNumber
					Case 6 : Return Pelvera.SharePoint.Remoting.SPVersionType.WSS_Version_2
					Case 11 : Return Pelvera.SharePoint.Remoting.SPVersionType.SPS_2003
					Case 12 : Return Pelvera.SharePoint.Remoting.SPVersionType.WSS_Version_3
					Case 14 : Return Pelvera.SharePoint.Remoting.SPVersionType.SFS_Version_4
				End Select
			End Get
		End Property
		Public Overrides Function ToString() As String
			' Field order is major, minor, build, revision; the resource format string decides how
			' they are placed.
			Return String.Format(Resources2.MessageStrings.VersionFormat(), majorNumber, minorNumber, buildNumber, revisionNumber)
		End Function
		Public ReadOnly Property VersionFamily As Pelvera.SharePoint.Remoting.SPVersionFamily
			Get
				' Any major of 15 or more, such as 16, gives SharePoint2013. A major that is not
				' 12 or 14 and is below 15 gives SharePoint2003; for example, 13 falls through to
				' the Else branch.
				If majorNumber = 12 Then
					Return Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2007
				ElseIf majorNumber = 14 Then
					Return Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2010
				ElseIf majorNumber >= 15 Then
					Return Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2013
				Else
					Return Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2003
				End If
			End Get
		End Property
		Public Property SiteType As Pelvera.SharePoint.Remoting.SPSiteType
			Get
				Return siteTypeValue
			End Get
			Friend Set(value As Pelvera.SharePoint.Remoting.SPSiteType)
				siteTypeValue = value
			End Set
		End Property
	End Class
	Partial Public Class ListView2
		Private titleText As String
		Private idValue As Guid
		Private viewTypeText As String
		Private pathText As String
		''' <summary>
		''' Keeps the element passed to the constructor; the lazy getters parse fresh XML but never
		''' replace this reference.
		''' </summary>
		Private viewElement As System.Xml.XmlElement = Nothing
		Private defaultView As Boolean
		Private readOnlyView As Boolean
		Private personalView As Boolean
		Private positionValue As Integer
		Private rowLimitValue As Integer
		Private pagedView As Boolean
		Private personalOnlyView As Boolean
		Private folderText As String
		Private hiddenView As Boolean
		Private lockedView As Boolean
		Private auxiliaryText As String
		Private querySettings As ConnectionSettings
		Private viewFieldList As ViewFieldCollection2
		''' <summary>
		''' Created with the instance, so Messages returns a list rather than Nothing.
		''' </summary>
		Private messageList As New System.Collections.Generic.List(Of String)
		Private parentList As ListDefinition
		Private urlText As String
		Private aggregationsText As String
		Private reservedText As String
		Friend Sub New(ByVal viewXml As System.Xml.XmlElement, owner As ListDefinition)
			' Initialize must run before the assignments below, because it resets parentList to
			' Nothing and would otherwise discard the owner.
			Me.Initialize()
			viewElement = viewXml
			parentList = owner
			ParseViewXml(viewXml)
		End Sub
		Public ReadOnly Property Title As String
			Get
				Return titleText
			End Get
		End Property
		Public ReadOnly Property Id As Guid
			Get
				Return idValue
			End Get
		End Property
		Public ReadOnly Property ViewType As String
			Get
				Return viewTypeText
			End Get
		End Property
		Public ReadOnly Property Path As String
			Get
				Return pathText
			End Get
		End Property
		Public ReadOnly Property Element As System.Xml.XmlElement
			Get
				Return viewElement
			End Get
		End Property
		Public ReadOnly Property IsDefault As Boolean
			Get
				Return defaultView
			End Get
		End Property
		Public ReadOnly Property IsReadOnly As Boolean
			Get
				Return readOnlyView
			End Get
		End Property
		Public ReadOnly Property IsPersonal As Boolean
			Get
				Return personalView
			End Get
		End Property
		Public ReadOnly Property Position As Integer
			Get
				Return positionValue
			End Get
		End Property
		Public ReadOnly Property RowLimit As Integer
			Get
				Return rowLimitValue
			End Get
		End Property
		Public ReadOnly Property IsPaged As Boolean
			Get
				Return pagedView
			End Get
		End Property
		Public ReadOnly Property IsPersonalOnly As Boolean
			Get
				Return personalOnlyView
			End Get
		End Property
		Public ReadOnly Property Folder As String
			Get
				Return folderText
			End Get
		End Property
		Public ReadOnly Property IsHidden As Boolean
			Get
				Return hiddenView
			End Get
		End Property
		Public ReadOnly Property IsLocked As Boolean
			Get
				Return lockedView
			End Get
		End Property
		Public ReadOnly Property Query As ConnectionSettings
			Get
				' Lazy load: one server round trip, then ParseViewXml on the returned element.
				' Each access made while the field is still Nothing repeats the fetch.
				If querySettings Is Nothing Then
					Dim xmlNode As System.Xml.XmlElement
					' The test depends on the enum's numeric order: modes at or below Http use the
					' SOAP service with the site URL and a Guid id. Higher modes use the client
					' service with the context and the id as text.
					If List.Context.Connection.CommunicationMode <= Pelvera.SharePoint.Remoting.Networking.SPCommunicationMode.Http Then
						xmlNode = List.Context.Connection.SoapService.GetViewXml(List.Context.Url, List.ListId, Me.Id)
					Else
						xmlNode = List.Context.Connection.ClientService.GetViewXml(List.Context, List.ListId, Me.Id.ToString())
					End If
					ParseViewXml(xmlNode)
				End If
				Return querySettings
			End Get
		End Property
		Public ReadOnly Property ViewFields As ViewFieldCollection2
			Get
				' Same lazy fetch-and-parse as Query, keyed on viewFieldList being Nothing.
				If viewFieldList Is Nothing Then
					Dim xmlNode As System.Xml.XmlElement
					If List.Context.Connection.CommunicationMode <= Pelvera.SharePoint.Remoting.Networking.SPCommunicationMode.Http Then
						xmlNode = List.Context.Connection.SoapService.GetViewXml(List.Context.Url, List.ListId, Me.Id)
					Else
						xmlNode = List.Context.Connection.ClientService.GetViewXml(List.Context, List.ListId, Me.Id.ToString())
					End If
					ParseViewXml(xmlNode)
				End If
				Return viewFieldList
			End Get
		End Property
		Public ReadOnly Property Messages As System.Collections.Generic.List(Of String)
			Get
				Return messageList
			End Get
		End Property
		Public ReadOnly Property Url As String
			Get
				' Same lazy fetch as Query, keyed on urlText being Nothing.
				If urlText Is Nothing Then
					Dim xmlNode As System.Xml.XmlElement
					If List.Context.Connection.CommunicationMode <= Pelvera.SharePoint.Remoting.Networking.SPCommunicationMode.Http Then
						xmlNode = List.Context.Connection.SoapService.GetViewXml(List.Context.Url, List.ListId, Me.Id)
					Else
						xmlNode = List.Context.Connection.ClientService.GetViewXml(List.Context, List.ListId, Me.Id.ToString())
					End If
					ParseViewXml(xmlNode)
				End If
				Return urlText
			End Get
		End Property
		Public ReadOnly Property Aggregations As String
			Get
				' Same lazy fetch as Query, keyed on aggregationsText being Nothing.
				If aggregationsText Is Nothing Then
					Dim xmlNode As System.Xml.XmlElement
					If List.Context.Connection.CommunicationMode <= Pelvera.SharePoint.Remoting.Networking.SPCommunicationMode.Http Then
						xmlNode = List.Context.Connection.SoapService.GetViewXml(List.Context.Url, List.ListId, Me.Id)
					Else
						xmlNode = List.Context.Connection.ClientService.GetViewXml(List.Context, List.ListId, Me.Id.ToString())
					End If
					ParseViewXml(xmlNode)
				End If
				Return aggregationsText
			End Get
		End Property
		Public ReadOnly Property List As ListDefinition
			Get
				' The owner supplies the context and connection used by every lazy getter,
				' SaveFrom and Delete.
				Return parentList
			End Get
		End Property
		''' <summary>
		''' Sets the defaults that stand when parsing leaves a value untouched, including a row
		''' limit of 100.
		''' </summary>
		Private Sub Initialize()
			titleText = String.Empty
			idValue = Guid.Empty
			viewTypeText = String.Empty
			pathText = String.Empty
			personalView = False
			defaultView = False
			readOnlyView = False
			positionValue = 0
			rowLimitValue = 100
			pagedView = False
			viewFieldList = Nothing
			parentList = Nothing
		End Sub
		Private Function GetAttributeValue(ByVal attributeName As String, ByVal element As System.Xml.XmlElement) As String
			' A missing attribute yields an empty string, not Nothing.
			Dim value As String = String.Empty

			If element.HasAttribute(attributeName) = True Then value = element.Attributes(attributeName).Value

			Return value
		End Function
		Private Function GetAttributeFlag(ByVal attributeName As String, ByVal element As System.Xml.XmlElement) As Boolean
			Dim flag As Boolean = False
			If element.HasAttribute(attributeName) Then
				Dim str As String = element.Attributes(attributeName).Value
				' Case-insensitive match against the resource's true text. Any other value, or a
				' missing attribute, yields False.
				flag = (String.Compare(str, Resources2.MessageStrings.TrueText(), True) = 0)
			End If
			Return flag
		End Function
		''' <summary>
		''' Copies the field names, paging, default flag, type, query and aggregations of source
		''' into a ViewDescriptor, then sends it to the server under this view's Id.
		''' </summary>
		Public Sub SaveFrom(ByVal source As ListView2)
			Dim succeeded As Boolean
			Dim descriptor As ViewDescriptor
			Dim text As String = String.Empty
			succeeded = True
			Try
				descriptor = New ViewDescriptor
				' Reading source.ViewFields, Query and Aggregations may fetch source's view XML
				' from the server.
				For Each viewField As FieldDefinition In source.ViewFields
					descriptor.ViewFields.Add(New ViewLinkFieldSchema(viewField.Name))
				Next
				descriptor.RowLimit.Paged = source.IsPaged
				descriptor.MakeViewDefault = source.IsDefault
				descriptor.Type = source.ViewType
				descriptor.Query = source.Query.SiteUrl
				descriptor.Aggregations = source.Aggregations
			Catch ex As System.Exception
				succeeded = False
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.LogSource(), Resources2.MessageStrings.LogCategory(), ex.Message)
				Throw
			Finally
				' The server update runs only after the descriptor was built without error, so a
				' partial descriptor is never sent.
				If succeeded = True Then
					If parentList.Context.Connection.CommunicationMode <= Pelvera.SharePoint.Remoting.Networking.SPCommunicationMode.Http Then
						parentList.Context.Connection.SoapService.UpdateView(parentList.Context.Url, parentList.ListId.ToString(), Me.Id.ToString(), descriptor)
					Else
						' The client-service path passes the source view itself rather than the
						' descriptor, with this view's Id as the target.
						parentList.Context.Connection.ClientService.ApplyView(parentList, parentList.Context, source, Me.Id.ToString(), source.List, False)
					End If
				End If
			End Try
		End Sub
		''' <summary>
		''' Returns the service's result. Any exception is logged and swallowed, and the method
		''' returns False, so callers see no exception.
		''' </summary>
		Public Function Delete() As Boolean
			Dim deleted As Boolean = False
			Try
				If parentList.Context.Connection.CommunicationMode <= Pelvera.SharePoint.Remoting.Networking.SPCommunicationMode.Http Then
					' As elsewhere, modes at or below Http go through SOAP. The SOAP call takes
					' the list and view ids as text, while the client service takes the list id as
					' a Guid.
					deleted = parentList.Connection.SoapService.DeleteView(parentList.Context.Url, parentList.ListId.ToString(), Me.Id.ToString())
				Else
					deleted = parentList.Connection.ClientService.DeleteView(parentList.Context, parentList.ListId, Me.Id.ToString())
				End If
			Catch ex As System.Exception
				deleted = False
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.LogSource(), Resources2.MessageStrings.LogCategory(), ex.Message)
			End Try
			Return deleted
		End Function
	End Class
End Namespace
