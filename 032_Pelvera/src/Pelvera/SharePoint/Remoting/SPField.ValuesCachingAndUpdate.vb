' Adds the value-level helpers of the partial SPField class. Static helpers normalize choice,
' user, link and image content. Column values are repaired by field type, and lookup text is
' resolved to an item ID through a local cache provider or a query against the lookup list.
' CacheLookupLocally or CacheReferenceLocally must run before the cached paths of
' GetCachedIDForColumnValue and GetIDForColumnValue can be taken, and UnmountCacheProvider
' releases both providers and their suspended collectors. Taxonomy methods forward to the field's
' TaxonomyServiceConsumer and yield Nothing when it is unset, and Update pushes the field XML to
' its parent list and then refreshes this object from it. Many methods catch exceptions, log them
' through ErrorLog and return a default instead of throwing.
#Region "Imports"

Imports System.Xml
Imports System.Web
Imports System.Text
Imports System.Web.Services.Protocols
Imports System.Collections.Generic
Imports System.Collections.Specialized

Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.ExceptionHandling
Imports Pelvera.Windows.Application.Text
Imports Pelvera.Windows.Application.Logging

#End Region

Namespace Pelvera.SharePoint.Remoting

	Partial Public Class SPField
		Implements ICloneable, IRemoteObject, ICopyable(Of SPField, FieldCreateSchema, FieldCreateSchema)

#Region "Member Variables"

		Private m_displayName As String
		Private m_parentFieldRef As String
		Private m_idColumnRef As String
		' unique ID
		Private m_readOnly As Boolean
		Private m_showInNewForm As Boolean
		Private m_enforceUniqueValues As Boolean
		Private m_showInFileDialog As Boolean
		Private m_showInEditForm As Boolean
		Private m_showInDisplayForm As Boolean

		' calculated field related member variables
		Private m_formulea As String
		Private m_formuleaText As String

		Private m_defaultAvailable As Boolean
		Private m_numberDecimals As String
		Private m_currencyLocaleId As String
		Private m_choiceValues As String
		''' <summary>
		''' Maps secondary BDC field names to their paired values; filled by GetBDCSecondaryFields
		''' or GetBDCSecondaryFields_2010, which pair the two split lists by position.
		''' </summary>
		Private m_bdcNamedProperty As Dictionary(Of String, String)
		''' <summary>
		''' Path given to CacheLookupLocally; the provider built from it is held in m_cacheProvider.
		''' </summary>
		Private m_lookupCacheLocalPath As String
		''' <summary>
		''' Path given to CacheReferenceLocally; the provider built from it is held in
		''' m_referenceCacheProvider.
		''' </summary>
		Private m_referenceCacheLocalPath As String
		''' <summary>
		''' When Nothing, every term-level method below returns Nothing.
		''' </summary>
		Private m_taxonomyFieldConsumer As TaxonomyServiceConsumer

#End Region

#Region "Public Shared Methods"

		''' <summary>
		''' Compares the trimmed target with each trimmed entry, ignoring case under the invariant
		''' culture. On a match, choiceValue gets the list's own spelling, e.g. " red " against
		''' "Red" gives True and "Red". A blank target counts as available and gives choiceValue
		''' empty. With no match the result is False and choiceValue keeps the trimmed target.
		''' </summary>
		Public Shared Function ContainsCaseInSensitive(ByVal values As StringCollection, ByVal targetValue As String, ByRef choiceValue As String) As Boolean

			Dim valueIsAvailable As Boolean = False
			Dim sourceValue As String

			targetValue = targetValue.Trim()
			choiceValue = targetValue

			If String.IsNullOrEmpty(targetValue) Then
				choiceValue = targetValue
				valueIsAvailable = True

			Else
				For Each sourceValue In values
					If String.Compare(sourceValue.Trim(), targetValue, _
						True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
						choiceValue = sourceValue.Trim()
						valueIsAvailable = True
						Exit For
					End If
				Next
			End If

			Return valueIsAvailable

		End Function

		Public Shared Function GetUserName(ByVal domainUserName As String) As String

			domainUserName = domainUserName.Trim()

			If domainUserName.Contains("\") AndAlso Not domainUserName.EndsWith("\") Then
				Return domainUserName.Substring(domainUserName.IndexOf("\") + 1)

			Else
				Return domainUserName
			End If

		End Function

		''' <summary>
		''' Wraps a bare URL in an anchor labelled with its last path segment, e.g.
		''' "site/docs/a.pdf" links to that path with text "a.pdf". Content already starting with
		''' "&lt;a " and ending with "&lt;/a&gt;" is returned trimmed, and null or empty content
		''' gives an empty string.
		''' </summary>
		Public Shared Function GetLinkFieldContent(ByVal content As String) As String

			Dim result As String = String.Empty
			Dim link As String

			If Not String.IsNullOrEmpty(content) Then

				result = content.Trim()

				Try

					If Not (result.StartsWith("<a ", StringComparison.InvariantCultureIgnoreCase) AndAlso _
					   result.EndsWith("</a>", StringComparison.InvariantCultureIgnoreCase)) Then

						link = content.Trim()

						' A trailing slash leaves no final segment to show, so the whole URL
						' becomes the link text.
						If Not link.EndsWith("/") Then

							If link.LastIndexOf("/") > -1 Then
								link = link.Substring(link.LastIndexOf("/") + 1)
							End If

						End If

						' The href is the quoted trimmed content; only the visible text is
						' shortened.
						result = "<a href=" & StringFormat.Quotes(content.Trim()) & ">" & link & "</a>"

					End If

				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog( _
					  "SPField", "GetLinkFieldContent", _
					  content, ex.Message)                    ' error message
				End Try

			End If

			Return result

		End Function

		''' <summary>
		''' Wraps a bare image URL in a self-closing img tag. Content already starting with "&lt;img
		''' " is returned trimmed, and null or empty content yields an empty string.
		''' </summary>
		Public Shared Function GetImageFieldContent(ByVal content As String) As String

			Dim result As String = String.Empty

			If Not String.IsNullOrEmpty(content) Then

				result = content.Trim()

				Try

					If Not result.StartsWith("<img ", StringComparison.InvariantCultureIgnoreCase) Then
						result = "<img src=" & StringFormat.Quotes(content.Trim()) & "/>"

					End If

				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog( _
					  "SPField", "GetImageFieldContent", _
					  content, ex.Message)                    ' error message
				End Try

			End If

			Return result

		End Function

#End Region

#Region "Internal Methods"

		''' <summary>
		''' Normalizes a column value by field type before it is written. For choice and lookup
		''' types, a value containing ";" that is not already wrapped in ";#" gets wrapped, e.g.
		''' "A;B" becomes ";#A;B ;#", while a value without ";" passes through. For taxonomy types,
		''' outer ";#" markers are removed and inner ones become ";". Other types, and any value
		''' that throws, come back unchanged.
		''' </summary>
		Public Function RepairValue(ByVal columnValue As String) As String

			Dim result As String = columnValue

			Try

				Select Case Me.Type
					Case "Choice", "MultiChoice", "Lookup", "LookupMulti"

						' A value wrapped at both ends is taken as already in multi-value form.
						If columnValue.StartsWith(";#") AndAlso columnValue.EndsWith(";#") Then
							result = columnValue

						Else

							If columnValue.IndexOf(";") >= 0 Then
								result = ";#" & columnValue & " ;#"

							Else
								result = columnValue

							End If

						End If


					Case "TaxonomyFieldType", "TaxonomyFieldTypeMulti"

						If columnValue.Trim().StartsWith(";#") Then
							' TrimStart runs before Substring so leading whitespace does not shift
							' the two characters removed.
							columnValue = columnValue.TrimStart().Substring(2)
						End If

						If columnValue.Trim().EndsWith(";#") Then
							' Removes only the last ";#", e.g. "T1;#T2;#" becomes "T1;#T2", and
							' the replace below then gives "T1;T2".
							columnValue = columnValue.Remove(columnValue.LastIndexOf(";#"), 2)
						End If

						If columnValue.Contains(";#") Then
							result = columnValue.Replace(";#", ";")

						Else
							result = columnValue

						End If

					Case Else
						result = columnValue

				End Select

			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog( _
				 "SPField", "RepairValue", ex.Message)

			End Try

			Return result

		End Function

		''' <summary>
		''' Builds a local cache provider over the lookup target field, only when lookup caching is
		''' required and a target field is known; otherwise nothing changes. That provider is what
		''' GetCachedIDForColumnValue and the cached branch of GetIDForColumnValue consult until
		''' UnmountCacheProvider releases it.
		''' </summary>
		Public Sub CacheLookupLocally(ByVal localCachePath As String)

			Try

				' verify whether caching is allowed.

				If IsLookupCachingRequired AndAlso m_lookupTargetField IsNot Nothing Then

					m_lookupCacheLocalPath = localCachePath
					m_cacheProvider = New LocalCacheProvider(m_lookupTargetField, localCachePath)

				End If

			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "CacheLookupLocally", ex.Message)
			End Try

		End Sub

		''' <summary>
		''' Builds a provider over this field itself, held apart from the lookup provider, when
		''' reference caching is required; otherwise it only logs that no cache is needed.
		''' </summary>
		Public Sub CacheReferenceLocally(ByVal localCachePath As String)

			Try

				If IsReferenceCachingRequired Then
					m_referenceCacheLocalPath = localCachePath
					m_referenceCacheProvider = New LocalCacheProvider(Me, localCachePath)

				Else
					ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "CacheReferenceLocally", _
					   "According to reference caching algorithm, there is no need of local cache for this field")

				End If

			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "CacheReferenceLocally", ex.Message)
			End Try

		End Sub

		''' <summary>
		''' Each provider present has its suspended collector cleaned up through the SOAP request
		''' manager before it is unmounted and cleared, so a second call finds nothing to do. Both
		''' share one Try, so a failure on the lookup provider skips the reference provider.
		''' </summary>
		Public Function UnmountCacheProvider()

			Try

				If m_cacheProvider IsNot Nothing Then
					ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "UnmountCacheProvider", "Unmounting suspended lookup collector")
					RequestManager.Soap.CleanupSuspendedCollector(m_cacheProvider.CollectorID)
					m_cacheProvider.Unmount()
					m_cacheProvider = Nothing
				End If

				If m_referenceCacheProvider IsNot Nothing Then
					ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "UnmountCacheProvider", "Unmounting suspended reference collector")
					RequestManager.Soap.CleanupSuspendedCollector(m_referenceCacheProvider.CollectorID)
					m_referenceCacheProvider.Unmount()
					m_referenceCacheProvider = Nothing
				End If

			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "UnmountCacheProvider", ex.Message)
			End Try

		End Function

		''' <summary>
		''' Sends the field's current FieldNode XML to its parent list and, on success, reloads this
		''' object's members from that node. Version families above 1 go through CSOM, others
		''' through the SOAP list service. Fields with no parent list are not sent.
		''' </summary>
		Public Function Update() As Boolean

			' cannot do anything for site column as site collection is
			' the entity to which the field belongs.

			If ParentList IsNot Nothing Then

				Try

					If ParentWeb.Version.Family > 1 Then


						If RequestManager.CSOM.UpdateListField(ParentWeb, Me.FieldNode.OuterXml, Me.ID, Me.ParentList.ID) Then
							' Members are refreshed only from XML the server has accepted.
							UpdateFieldInfoOnFieldNodeModification(Me.FieldNode)
							Return True
						End If

					Else

						If RequestManager.Soap.UpdateCustomizedListViewOrColumn( _
							 Me.ParentWeb.Url, Me.FieldNode.OuterXml, Me.ParentList.ID.ToString()) Then
							UpdateFieldInfoOnFieldNodeModification(Me.FieldNode)
							Return True
						End If

					End If

				Catch ex_soap As SoapException
					' SOAP faults carry their useful text in Detail, so it is logged when present,
					' falling back to the message.
					ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", _
					  "Update.", If(ex_soap.Detail IsNot Nothing, ex_soap.Detail.InnerText, ex_soap.Message))

					Return False

				Catch ex As Exception
					ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "Update", ex.Message)
					Return False
				End Try

			End If

		End Function

#End Region

#Region "Protected Methods"

		''' <summary>
		''' Sets members declared here and in other parts of the class to empty strings, Guid.Empty
		''' and False. The BDC map, cache paths, providers and taxonomy consumer are left as they
		''' are.
		''' </summary>
		Private Sub ResetMembersOfSPField()
			m_internalName = String.Empty
			m_displayName = String.Empty
			m_description = String.Empty
			m_fieldRef = String.Empty
			m_type = String.Empty
			m_idColumnRef = String.Empty
			m_choiceValues = String.Empty
			m_defaultValue = String.Empty
			m_numberDecimals = String.Empty
			m_formulea = String.Empty
			m_formuleaText = String.Empty
			m_id = Guid.Empty
			m_hidden = False
			m_required = False
			m_sealed = False
			m_readOnly = False
			m_showInNewForm = False
			m_showInEditForm = False
			m_showInDisplayForm = False
			m_enforceUniqueValues = False
			m_showInFileDialog = False
			m_filterable = False
			m_canToggleHidden = False
			m_fromBaseType = False
			m_indexed = False
			m_currencyLocaleId = String.Empty
			m_defaultAvailable = False
			m_parentFieldRef = String.Empty
		End Sub

		''' <summary>
		''' Splits colon-separated names and values and adds them to m_bdcNamedProperty pairwise,
		''' e.g. "A:B" with "Text:Int" maps A to Text and B to Int. Nothing is added when either
		''' input is empty or the counts differ. A name already in the map throws, which is logged,
		''' and pairs added earlier in this call stay.
		''' </summary>
		Private Sub GetBDCSecondaryFields(ByVal bdcNamedPropertyCollection As String, ByVal bdcNamedPropertyValues As String)

			Dim secondaryFieldNames As String() = Nothing
			Dim secondaryFieldTypes As String() = Nothing
			Dim index As Integer

			Try

				If Not String.IsNullOrEmpty(bdcNamedPropertyCollection) Then
					secondaryFieldNames = bdcNamedPropertyCollection.Split(New Char() {":"c}, _
					   StringSplitOptions.RemoveEmptyEntries)
				End If

				If Not String.IsNullOrEmpty(bdcNamedPropertyValues) Then
					secondaryFieldTypes = bdcNamedPropertyValues.Split(New Char() {":"c}, _
						StringSplitOptions.RemoveEmptyEntries)

				End If

				If m_bdcNamedProperty Is Nothing Then
					m_bdcNamedProperty = New Dictionary(Of String, String)()
				End If

				If secondaryFieldNames IsNot Nothing And _
				   secondaryFieldTypes IsNot Nothing Then

					If secondaryFieldNames.Length > 0 And _
					   secondaryFieldNames.Length = secondaryFieldTypes.Length Then

						If secondaryFieldNames.Length > 0 Then
							For index = 0 To secondaryFieldNames.Length - 1
								m_bdcNamedProperty.Add(secondaryFieldNames(index), secondaryFieldTypes(index))
							Next
						End If

					End If

				End If

			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetBDCSecondaryFields", ex.Message)
			End Try

		End Sub

		''' <summary>
		''' Decodes a URL-encoded, length-prefixed list. The last space-separated token gives the
		''' index where items start, the text before it lists item lengths, and each length counts
		''' the item plus one separator. For "3 2 ab c 4", the lengths are 3 and 2, the item text is
		''' "ab c" and the result is {"ab", "c"}. On any exception, logged as
		''' GetSecondaryFieldsNamesForBCS, the items found so far are returned.
		''' </summary>
		Private Function SplitValue(ByVal value As String) As String()

			Dim encodedFieldsList As New List(Of String)()
			Dim encodedFieldString As String
			Dim preStringLength, postStringLength As Integer
			Dim lengthFromString As Integer
			Dim length As Integer
			Dim trimmedValue As String
			Dim actualString As String
			Dim encodedFieldStartPosition, index As Integer
			Dim subString As String, actualStrings As String()

			Try

				trimmedValue = value.Trim()
				encodedFieldString = HttpUtility.UrlDecode(trimmedValue)

				encodedFieldStartPosition = 0
				postStringLength = 0
				preStringLength = 0

				If encodedFieldString.Contains(" ") Then
					encodedFieldStartPosition = encodedFieldString.LastIndexOf(" ") + 1
				End If

				preStringLength = encodedFieldString.Length

				If preStringLength >= encodedFieldStartPosition Then
					' The trailing number is both the start of the item text and one more than the
					' length of the length list.
					postStringLength = Integer.Parse(encodedFieldString.Substring(encodedFieldStartPosition).Trim())
				End If

				subString = String.Empty

				If postStringLength >= 1 Then
					subString = encodedFieldString.Substring(0, postStringLength - 1).Trim()
				End If

				actualStrings = subString.Split(New Char() {" "c})

				lengthFromString = 0

				' Item text runs from the start index up to the last space, e.g. 9 - 1 - 4 = 4
				' characters in the example.
				If encodedFieldStartPosition >= 1 AndAlso encodedFieldStartPosition - 1 >= postStringLength Then
					lengthFromString = encodedFieldStartPosition - 1 - postStringLength
				End If

				actualString = encodedFieldString.Substring(postStringLength, lengthFromString).Trim()

				preStringLength = 0
				length = 0

				For index = 0 To actualStrings.Length - 1

					If Not String.IsNullOrEmpty(actualStrings(index)) Then

						length = Integer.Parse(actualStrings(index))

						If length >= 1 Then
							' Each length includes one separator character, hence length - 1 here
							' and the full length added to the offset below.
							encodedFieldsList.Add(actualString.Substring(preStringLength, length - 1).Trim())
						End If

						preStringLength = preStringLength + length

					End If

				Next

			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetSecondaryFieldsNamesForBCS", ex.Message)
			End Try

			Return encodedFieldsList.ToArray()

		End Function

		''' <summary>
		''' Pairs names and values like GetBDCSecondaryFields, but both inputs are split by
		''' SplitValue's length-prefixed format. Each name is URL-encoded before it becomes the key,
		''' so readers of m_bdcNamedProperty must look up the encoded form.
		''' </summary>
		Private Sub GetBDCSecondaryFields_2010(ByVal bdcNamedPropertyCollection As String, ByVal bdcNamedPropertyValues As String)

			Dim secondaryFieldNames As String() = Nothing
			Dim secondaryFieldTypes As String() = Nothing
			Dim index As Integer
			Dim secondaryFieldDecodedValue As String

			Try

				If Not String.IsNullOrEmpty(bdcNamedPropertyCollection) Then
					secondaryFieldNames = SplitValue(bdcNamedPropertyCollection)
				End If

				If Not String.IsNullOrEmpty(bdcNamedPropertyValues) Then
					secondaryFieldTypes = SplitValue(bdcNamedPropertyValues)
				End If

				If m_bdcNamedProperty Is Nothing Then
					m_bdcNamedProperty = New Dictionary(Of String, String)()
				End If

				If secondaryFieldNames IsNot Nothing And _
				   secondaryFieldTypes IsNot Nothing Then

					If secondaryFieldNames.Length > 0 And _
					   secondaryFieldNames.Length = secondaryFieldTypes.Length Then

						If secondaryFieldNames.Length > 0 Then
							For index = 0 To secondaryFieldNames.Length - 1

								If secondaryFieldNames(index) IsNot Nothing AndAlso _
									secondaryFieldTypes(index) IsNot Nothing Then

									secondaryFieldDecodedValue = HttpUtility.UrlEncode(secondaryFieldNames(index).ToString())

									m_bdcNamedProperty.Add(secondaryFieldDecodedValue, secondaryFieldTypes(index))
								End If
							Next
						End If

					End If

				End If

			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetBDCSecondaryFields", ex.Message)
			End Try

		End Sub

		''' <summary>
		''' Searches the children of the first "Fields" element under fieldNode for one whose Type
		''' is "Note" and whose ID equals fieldID. It returns that child's Name, or an empty string
		''' when none matches. The search is the same in both version-family branches.
		''' </summary>
		Private Function GetTaxonomyHiddenNoteFieldInternalName(ByVal fieldID As String, ByVal fieldNode As XmlElement) As String

			Dim hiddenNoteFieldInternalName As String = String.Empty
			Dim fieldColumnRef As String
			Dim fieldColumnID As String

			Try

				If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then

					For Each col As XmlElement In fieldNode.GetElementsByTagName("Fields")(0)

						' A child missing Type, ID or Name is logged and skipped rather than
						' ending the search.
						Try

							fieldColumnRef = col.Attributes("Type").Value
							fieldColumnID = col.Attributes("ID").Value
							If fieldColumnRef = "Note" AndAlso fieldColumnID = fieldID Then
								hiddenNoteFieldInternalName = col.Attributes("Name").Value
								Exit For
							End If

						Catch ex As Exception
							ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetTaxonomyHiddenNoteFieldInternalName", "Inside loop", ex.Message)
						End Try

					Next

				Else

					For Each col As XmlElement In fieldNode.GetElementsByTagName("Fields")(0)

						Try

							fieldColumnRef = col.Attributes("Type").Value
							fieldColumnID = col.Attributes("ID").Value
							If fieldColumnRef = "Note" AndAlso fieldColumnID = fieldID Then
								hiddenNoteFieldInternalName = col.Attributes("Name").Value
								Exit For
							End If

						Catch ex As Exception
							ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetTaxonomyHiddenNoteFieldInternalName", "Inside loop", ex.Message)
						End Try

					Next

				End If

			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetTaxonomyHiddenNoteFieldInternalName", ex.Message)
			End Try

			Return hiddenNoteFieldInternalName

		End Function
		
		''' <summary>
		''' Returns an empty string both for a missing attribute and an empty one.
		''' </summary>
		Private Function GetAttributeValue(ByVal attributeName As String, ByVal fieldNode As XmlElement) As String

			Dim attributeValue As String = String.Empty

			If fieldNode.HasAttribute(attributeName) Then
				attributeValue = fieldNode.Attributes(attributeName).Value

			End If

			Return attributeValue

		End Function

		''' <summary>
		''' Boolean.TryParse accepts only "True" or "False", in any case and with surrounding
		''' whitespace. So "TRUE" gives True, while "1", "yes" or a missing attribute give False.
		''' </summary>
		Private Function GetAttributeValueAsBoolean(ByVal attributeName As String, _
			   ByVal fieldNode As XmlElement) As Boolean

			Dim result As Boolean = False
			Dim attributeValueAsString As String

			Try

				If fieldNode.HasAttribute(attributeName) Then

					attributeValueAsString = fieldNode.Attributes(attributeName).Value

					If Not Boolean.TryParse(attributeValueAsString, result) Then
						result = False
					End If

				End If

			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetAttributeValueAsBoolean", attributeName, ex.Message)
			End Try

			Return result

		End Function

#End Region

#Region "Value Level Methods"

		''' <summary>
		''' Resolves lookup text to an item ID through the local cache provider alone. The ID goes
		''' to id and any message is returned. When caching is not ready, id stays "-1" and the
		''' message explains why. A ready cache that still finds nothing returns an empty message
		''' with id "-1", so callers must check id as well.
		''' </summary>
		Public Function GetCachedIDForColumnValue(ByVal columnValue As String, ByRef id As String) As String

			Dim result As String = String.Empty

			id = "-1"

			' The provider must report its asynchronous collection complete before it is probed.
			If IsLookupCachingRequired AndAlso m_cacheProvider IsNot Nothing AndAlso m_cacheProvider.IsAsyncCollectionCompleted Then

				id = m_cacheProvider.ProbeCachedIDForAnItem(columnValue)

				If id = "-1" Then

					' On a miss the provider fetches values for this text, then either supplies a
					' unique ID directly or is probed again.
					m_cacheProvider.FetchLookupValues(columnValue)

					If m_cacheProvider.IsUniqueIDAvailable Then
						id = m_cacheProvider.UniqueID
					Else
						id = m_cacheProvider.ProbeCachedIDForAnItem(columnValue)
					End If

				End If

			Else
				result = "Unable to retrieve unique ID [" & DisplayName & "] [" & columnValue & "] due to insufficient information"

			End If

			Return result

		End Function

		''' <summary>
		''' Resolves lookup text to the ID of the matching item in the lookup list, returning it
		''' through id ("-1" when not found) and returning any error message. LookupListGuid and
		''' LookupShowField must both be set. A ready local cache is tried first; otherwise webs
		''' before SharePoint 2010 query the list's SOAP service, and later ones search through
		''' CSOM.
		''' </summary>
		Public Function GetIDForColumnValue(ByVal columnValue As String, ByRef id As String) As String


			Dim resultMsg As String = String.Empty
			Dim keyword As String = String.Empty
			Dim list As ListManagement.Lists = Nothing
			Dim querynode, col, queryOptions As XmlNode
			Dim result, queryResult As XmlDocument
			Dim result_node As XmlNode
			Dim result_element As XmlElement
			Dim result_data_element As XmlElement

			id = "-1"

			Try

				If String.IsNullOrEmpty(LookupListGuid) OrElse String.IsNullOrEmpty(LookupShowField) Then

					resultMsg = "Unable to retrieve unique ID [" & DisplayName & "] [" & columnValue & "] due to insufficient information"

				Else

					If IsLookupCachingRequired AndAlso m_cacheProvider IsNot Nothing AndAlso m_cacheProvider.IsAsyncCollectionCompleted Then

						id = m_cacheProvider.ProbeCachedIDForAnItem(columnValue)

						If id = "-1" Then

							m_cacheProvider.FetchLookupValues(columnValue)
							id = m_cacheProvider.ProbeCachedIDForAnItem(columnValue)

						End If

					Else

						' non cached mode
						If ParentWeb.Version.Family < SPVersionFamily.SharePoint2010 Then
							' build the query to get ID of the lookup item.

							result = New XmlDocument()
							queryResult = New XmlDocument()

							' HTML-encoding keeps characters such as < and & from breaking the
							' CAML built by concatenation below.
							keyword = HttpUtility.HtmlEncode(columnValue)

							' The query matches items whose show field equals the text and returns
							' only the ID column. RecursiveAll scope includes items inside
							' folders, and the row limit "1" below means at most one match is
							' read.
							querynode = result.CreateElement("Query")
							querynode.InnerXml = "<Where><Eq><FieldRef Name=""" & LookupShowField & _
								""" /><Value Type=""Text"">" & keyword & "</Value></Eq></Where>"

							col = result.CreateElement("ViewFields")
							col.InnerXml = "<FieldRef Name='ID' />"

							queryOptions = result.CreateElement("QueryOptions")
							queryOptions.InnerXml = "<IncludeMandatoryColumns>FALSE</IncludeMandatoryColumns>" & _
							  "<ViewAttributes Scope=""RecursiveAll"" />"

							list = New ListManagement.Lists()
							list.Url = String.Concat(ParentList.ParentWeb.Url, "/_vti_bin/lists.asmx")
							list.Credentials = ParentList.ParentWeb.RequestManager.Credentials

							ParentList.ParentWeb.RequestManager.AssociateCredentialConfiguration(list, ParentList.ParentWeb.Url)

							result_node = list.GetListItems(LookupListGuid, Nothing, _
							  querynode, col, "1", queryOptions, Nothing)

							' Reparsing into a fresh document lets the "rs:data" child be found by
							' name on the document element.
							queryResult.LoadXml("<?xml version='1.0' encoding='utf-8' ?>" & result_node.OuterXml)

							result_element = queryResult.DocumentElement("rs:data")

							' Takes the ID from the first result row only; with no rows id stays
							' "-1".
							For Each result_data_element In result_element.ChildNodes
								id = result_data_element.Attributes("ows_ID").Value
								Exit For
							Next

						Else

							keyword = HttpUtility.HtmlEncode(columnValue)

							' CSOM receives the same HTML-encoded text as the SOAP branch.
							id = ParentWeb.RequestManager.CSOM.SearchForUniqueIDForListColumnValue(keyword, ParentWeb, LookupListGuid, LookupShowField)

						End If

					End If

				End If


			Catch ex_soap As SoapException
				' The message combines the fault detail with the field name and value so the log
				' identifies which column failed.
				resultMsg = String.Concat(ex_soap.Detail.InnerText, " [", DisplayName, "] [", columnValue, "] ")
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetIDForColumnValue", resultMsg)

			Catch ex As Exception
				resultMsg = String.Concat(ex.Message, " [", DisplayName, "] [", columnValue, "] ")
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "GetIDForColumnValue", resultMsg)

			Finally
				' dispose the object list which retrieves required ID
				If list IsNot Nothing Then
					list.Dispose()
					list = Nothing
				End If

				result = Nothing
				queryResult = Nothing
				col = Nothing
				queryOptions = Nothing
				querynode = Nothing
				result_node = Nothing

			End Try

			Return resultMsg

		End Function

#End Region

#Region "Term Level Methods"

		''' <summary>
		''' Swaps two characters in the value for substitute characters, then asks the consumer for
		''' the term. A value containing "|" is searched as an absolute term path, otherwise by
		''' label. Success returns the consumer's TermSetDirectory. A blank value, no consumer, or a
		''' miss after the retries returns Nothing.
		''' </summary>
		Public Function GetTermDetails(ByVal value As String) As TaxonomyServiceConsumer.TermDetails

			Dim searchType As TaxonomyServiceSearchType
			Dim searchCharacter As Char = Convert.ToChar(&H26)
			Dim replaceToCharacter As Char = Convert.ToChar(&HFF06)
			Dim searchCharacter1 As Char = Convert.ToChar(&H22)
			Dim replaceToCharacter1 As Char = Convert.ToChar(&HFF02)

			value = value.Replace(searchCharacter, replaceToCharacter)
			value = value.Replace(searchCharacter1, replaceToCharacter1)

			If m_taxonomyFieldConsumer IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(value) Then

				searchType = TaxonomyServiceSearchType.SearchByLabel
				If value.IndexOf("|") >= 0 Then
					searchType = TaxonomyServiceSearchType.SearchByAbsoluteTermPath
				Else
					searchType = TaxonomyServiceSearchType.SearchByLabel
				End If

				If m_taxonomyFieldConsumer.GetTermSetLabelPathTraversalDirectory(value, searchType) Then
					Return m_taxonomyFieldConsumer.TermSetDirectory

				Else

					' When the consumer's m_cmpCalledFirstTime flag is set, its label-path
					' directory is filled and the same search is retried once.
					If m_taxonomyFieldConsumer.m_cmpCalledFirstTime Then

						m_taxonomyFieldConsumer.FillGuidLabelPathTraversalDirectory()

						If m_taxonomyFieldConsumer.GetTermSetLabelPathTraversalDirectory(value, searchType) Then
							Return m_taxonomyFieldConsumer.TermSetDirectory
						End If

					Else

						' Otherwise a path search is retried without its first segment, e.g.
						' "Set|Parent|Child" retried as "Parent|Child".
						If searchType = TaxonomyServiceSearchType.SearchByAbsoluteTermPath Then
							value = value.Substring(value.IndexOf("|") + 1)
							If m_taxonomyFieldConsumer.GetTermSetLabelPathTraversalDirectory(value, searchType) Then
								Return m_taxonomyFieldConsumer.TermSetDirectory
							End If
						End If

					End If

				End If

			End If

			Return Nothing

		End Function

		''' <summary>
		''' Returns the consumer's TermSetCollection when it reports terms for the label. A blank
		''' label, no consumer, or no result returns Nothing.
		''' </summary>
		Public Function CollectTerms(ByVal termLabel As String) As List(Of TaxonomyServiceConsumer.TermDetails)

			If m_taxonomyFieldConsumer IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(termLabel) Then
				If m_taxonomyFieldConsumer.CollectTerms(termLabel) Then
					Return m_taxonomyFieldConsumer.TermSetCollection
				End If
			End If

			Return Nothing


		End Function

		''' <summary>
		''' Passes through to the consumer; with no consumer the result is Nothing.
		''' </summary>
		Public Function GetTermPathByGuid(ByVal termId As String, ByVal termValue As String) As String

			Dim result As String

			If m_taxonomyFieldConsumer IsNot Nothing Then
				result = m_taxonomyFieldConsumer.GetTermLabelPathTraversalDirectory(termId, termValue)
			End If

			Return result

		End Function

		''' <summary>
		''' errorMessage is filled by the consumer and stays untouched when there is none.
		''' </summary>
		Public Function GetTermHierarchy(ByVal termId As String, ByVal termValue As String, ByRef errorMessage As String) As String

			Dim result As String

			If m_taxonomyFieldConsumer IsNot Nothing Then
				result = m_taxonomyFieldConsumer.GetTermSetSequenceTraversalDirectory(termId, termValue, errorMessage)
			End If

			Return result

		End Function

		''' <summary>
		''' Passes through to the consumer; with no consumer the result is Nothing.
		''' </summary>
		Public Function GetTermSetName(ByVal termsetID As String) As String

			Dim result As String

			If m_taxonomyFieldConsumer IsNot Nothing Then
				result = m_taxonomyFieldConsumer.GetTermSetNameByGUId(termsetID)
			End If

			Return result

		End Function

		''' <summary>
		''' Returns the term the consumer creates for the hierarchy, or Nothing when there is no
		''' consumer.
		''' </summary>
		Public Function AddTerm(ByVal termHierarchy As String) As TaxonomyServiceConsumer.TermDetails

			Dim term As TaxonomyServiceConsumer.TermDetails = Nothing

			If m_taxonomyFieldConsumer IsNot Nothing Then
				term = m_taxonomyFieldConsumer.AddTerm(Guid.Empty.ToString(), termHierarchy)
			End If

			Return term

		End Function

#End Region

	End Class

End Namespace
