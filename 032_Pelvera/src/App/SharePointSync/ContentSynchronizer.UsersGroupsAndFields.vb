' Works with SharePoint through the client object model to create alerts and site groups, add
' users to groups, add fields to webs, lists and content types, and read list items and field
' schema. Most methods open their own client context from the web's SiteConnection and SiteUrl and
' dispose it when done. LoadSiteUsers instead disposes the web's ClientContext, and
' AddUsersToGroup works on a context its caller owns. Requests are queued on the context and only
' sent by ExecuteQuery, so objects fetched before a round trip hold no data until it runs.
' AddFieldToContentType, GetFirstListItemId and FindListItemFieldValue let exceptions propagate;
' the other methods log failures and hand back error text.
Imports SiteManagement
Imports Microsoft.SharePoint.Client
Imports Pelvera.Windows.Application.Logging
Imports System.Xml

Namespace App.SharePointSync
Partial Public Class ContentSynchronizer

#Region "Internal functions & methods"

    ''' <summary>
    ''' Creates an alert on a list or list item
    ''' </summary>
    Friend Function CreateAlert(ByVal odata As SharePointWeb, ByVal listId As Guid, ByVal ItemId As Integer, ByVal title As String, ByVal alertKind As Integer, ByVal ddchannel As Integer, ByVal eventtype As Integer, ByVal template As String, ByVal frequency As Integer, ByVal alerttime As String, ByVal alwayNotify As Boolean, ByVal userid As Integer) As String
        ' An empty string means success; on failure this holds the exception message, so callers
        ' test it rather than catch.
        Dim output As String = ""
        Dim spContext As Object = Nothing
        Try
            ' Declared outside the Try so the Finally block can dispose it even when a later step
            ' throws.
            spContext = odata.SiteConnection.yv(odata.SiteUrl)
            Dim ocList As List = spContext.Web.Lists.GetById(listId)
            spContext.Load(ocList)
            ' The list must be loaded before it can be assigned to the alert and before an item
            ' can be fetched from it.
            spContext.ExecuteQuery()
            Dim alertInfo As New AlertCreationInformation()
            ' A positive ItemId makes this an alert on one item; zero or a negative value leaves
            ' Item unset, giving an alert on the whole list.
            If ItemId > 0 Then
                Dim alertItem As Object = ocList.GetItemById(ItemId)
                spContext.Load(alertItem)
                spContext.ExecuteQuery()
                alertInfo.Item = alertItem
            End If
            alertInfo.Title = title
            ' The integer arguments are cast straight to the client enums, so callers must pass
            ' values those enums define.
            alertInfo.AlertType = CType(alertKind, AlertType)
            alertInfo.List = ocList
            alertInfo.DeliveryChannels = CType(ddchannel, AlertDeliveryChannel)
            alertInfo.AlertTemplateName = template
            alertInfo.EventType = CType(eventtype, AlertEventType)
            alertInfo.AlertFrequency = CType(frequency, AlertFrequency)
            ' The alert time is only set when text is supplied, and it is parsed with the
            ' invariant culture so the result does not depend on the machine's regional settings.
            If String.IsNullOrEmpty(alerttime) = False Then
                alertInfo.AlertTime = Convert.ToDateTime(alerttime, System.Globalization.CultureInfo.InvariantCulture)
            End If
            alertInfo.AlwaysNotify = Convert.ToBoolean(alwayNotify)
            alertInfo.User = spContext.Web.GetUserById(userid)
            ' Reaches a member of the web through two property gets and one method call, whose
            ' names come from ResourceStrings, and passes alertInfo to that method; the following
            ' ExecuteQuery sends the request.
            CallByName(CallByName(CallByName(spContext.Web, SharePointDefinition.ResourceStrings.eht(), CallType.Get), SharePointDefinition.ResourceStrings.ehu(), CallType.Get), SharePointDefinition.ResourceStrings.Ћ(), CallType.Method, alertInfo)
            spContext.ExecuteQuery()
        Catch ex As Exception
            ' The log entry records the item, title and user so a failed alert can be traced
            ' without the returned message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.ehv(), ItemId, title, userid, ex.Message)
            output = ex.Message
        Finally
            If spContext IsNot Nothing Then
                spContext.Dispose()
            End If
        End Try
        Return output
    End Function

    ''' <summary>
    ''' No exception is caught here, so a missing list, field or content type reaches the caller
    ''' after the Using block has disposed the context.
    ''' </summary>
    Friend Function AddFieldToContentType(ByVal listInfo As ListDefinition, ByVal NameOfTheField As String, ByVal contentTypeId As String)
        Using spContext = listInfo.Context.SiteConnection.yv(listInfo.Context.SiteUrl)
            Dim lists As ListCollection = spContext.Web.Lists
            spContext.Load(spContext.Web.ContentTypes)
            spContext.Load(spContext.Web.AvailableFields)
            spContext.Load(lists)
            ' The web-level fields must be loaded because the field to link is looked up among
            ' AvailableFields, which includes fields inherited from parent webs.
            spContext.ExecuteQuery()
            ' The list to which a column needs to be added
            Dim targetList As List = lists.GetById(listInfo.ListId)
            ' Load the related content types
            spContext.Load(targetList)
            spContext.ExecuteQuery()
            ' The content type is found among the list's own content types, so contentTypeId must
            ' be the id of the list's copy, not of the site content type.
            Dim olistContentTypes = targetList.ContentTypes
            spContext.Load(olistContentTypes)
            spContext.ExecuteQuery()
            Dim fieldLinkInfo As New FieldLinkCreationInformation()
            fieldLinkInfo.Field = spContext.Web.AvailableFields.GetByInternalNameOrTitle(NameOfTheField)
            olistContentTypes.GetById(contentTypeId).FieldLinks.Add(fieldLinkInfo)
            ' Update(False) saves the new field link on this content type without pushing the
            ' change to content types that inherit from it.
            olistContentTypes.GetById(contentTypeId).Update(False)
            spContext.ExecuteQuery()
        End Using
    End Function

    '' get all site users
    Friend Function LoadSiteUsers(ByVal targetWeb As SharePointWeb, ByRef errMsg As String)
        Try
            Using spContext = targetWeb.ClientContext
                Dim userInfoList As List = spContext.Web.SiteUserInfoList
                Dim qry As CamlQuery = CamlQuery.CreateAllItemsQuery()
                Dim collection As ListItemCollection = userInfoList.GetItems(qry)
                spContext.Load(collection)
                spContext.ExecuteQuery()
                For Each userItem As ListItem In collection
                Next

            End Using
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.egi(), ex.Message, targetWeb.SiteUrl)
            ' errMsg is set only on failure, so callers should clear it before the call if they
            ' test it afterwards.
            errMsg = ex.Message
        End Try
    End Function


    ''' <summary>
    ''' Returns True once the group exists on the site; failures in the later role and member steps
    ''' do not change the result and are only reported through errMsg.
    ''' </summary>
    Friend Function CreateGroup(ByVal targetWeb As SharePointWeb, ByVal securityGroup As SecurityGroup2, ByVal breakRoleInheritance As Boolean, ByVal members As List(Of NameValuePair), ByRef errMsg As String) As Boolean
        Dim result As Boolean = False
        Using spContext = targetWeb.SiteConnection.yv(targetWeb.SiteUrl)
            Try
                Dim groupCreationInfo As GroupCreationInformation = New GroupCreationInformation()
                ' The group's description is taken from the Email value and its title from
                ' LoginName; the lookup by name further down depends on that title.
                groupCreationInfo.Description = securityGroup.Email
                groupCreationInfo.Title = securityGroup.LoginName
                spContext.Web.SiteGroups.Add(groupCreationInfo)
                spContext.ExecuteQuery()
                ' result turns True only after the server has accepted the group, and the Finally
                ' block uses it to skip role and member setup when creation failed.
                result = True
            Catch ex As Exception
                errMsg = SharePointDefinition.ResourceStrings.ega() & securityGroup.LoginName & SharePointDefinition.ResourceStrings.egb() & ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.efw(), SharePointDefinition.ResourceStrings.egc(), errMsg)
            Finally
                If result Then
                    Try
                        ' Roles are bound only when breakRoleInheritance is set; otherwise the new
                        ' group gets no role assignment on this web.
                        If breakRoleInheritance Then
                            Dim bindingCollection As New RoleDefinitionBindingCollection(spContext)
                            For Each roleItem As RoleDefinitionItem In securityGroup.Roles
                                ' Hidden role definitions are left out of the binding.
                                If Not roleItem.Hidden Then
                                    bindingCollection.Add(spContext.Web.RoleDefinitions.GetByName(roleItem.Name))
                                End If
                            Next
                            spContext.Web.RoleAssignments.Add(spContext.Web.SiteGroups.GetByName(securityGroup.LoginName), bindingCollection)
                            spContext.ExecuteQuery()
                        End If
                        ' Members are added through the same context before the Using block
                        ' disposes it.
                        AddUsersToGroup(securityGroup.Members, securityGroup.Group, spContext, members, errMsg)
                    Catch ex As Exception
                        errMsg = SharePointDefinition.ResourceStrings.efy() & securityGroup.LoginName & SharePointDefinition.ResourceStrings.efj()
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.efw(), SharePointDefinition.ResourceStrings.egd(), errMsg, ex.Message)
                    End Try
                End If
            End Try
        End Using
        Return result
    End Function



    ''' <summary>
    ''' Each member is added in a separate round trip, so one failing user is logged and skipped
    ''' without stopping the rest; errMsg keeps only the last error.
    ''' </summary>
    Friend Sub AddUsersToGroup(ByVal members As List(Of SiteUser), ByVal oGroup As Group, ByVal spContext As ClientContext, ByVal ofilteredmembers As List(Of NameValuePair), Optional ByRef errMsg As String = "")
        Try
            For Each memberUser As SiteUser In members
                Try
                    Dim login As String = memberUser.LoginName
                    ' A member's login can be replaced from ofilteredmembers: for a member whose
                    ' LoginName is "a" and a pair with YJfqh "a" and Value "b", the user ensured
                    ' is "b"; with no match the member's own LoginName is used.
                    Dim ffiltered = ofilteredmembers.Where(Function(i) i.YJfqh = memberUser.LoginName).Select(Function(i) i)
                    If ffiltered.Count > 0 Then
                        Dim pair = ffiltered.First()
                        login = pair.Value
                    End If
                    ' EnsureUser resolves the login and adds the user to the site if needed, so
                    ' users not yet on the site can still join the group.
                    Dim UserAccount As User = spContext.Web.EnsureUser(login)
                    ' We call load queries at a later stage
                    If UserAccount IsNot Nothing Then
                        Dim gpLoginName = oGroup.LoginName
                        ' The group is looked up again by oGroup's LoginName on this context, so
                        ' that name must match a group that exists on the web.
                        spContext.Web.SiteGroups.GetByName(gpLoginName).Users.AddUser(UserAccount)
                        spContext.ExecuteQuery()
                    Else
                        errMsg = memberUser.Title & SharePointDefinition.ResourceStrings.efv()
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.efw(), SharePointDefinition.ResourceStrings.efx(), errMsg)
                    End If
                Catch ex As Exception
                    errMsg = SharePointDefinition.ResourceStrings.efy() & oGroup.LoginName & SharePointDefinition.ResourceStrings.efj()
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.efw(), SharePointDefinition.ResourceStrings.efx(), errMsg, ex.Message)
                End Try
            Next
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.efw(), SharePointDefinition.ResourceStrings.efz(), errMsg, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The result is the first matching item's Id as text, or the value from eds() when the query
    ''' returns no items.
    ''' </summary>
    Friend Function GetFirstListItemId(ByVal targetWeb As SharePointWeb, ByVal listId As String, ByVal filterValue As String) As String
        Using spContext = targetWeb.SiteConnection.yv(targetWeb.SiteUrl)
            Dim ItemID = SharePointDefinition.ResourceStrings.eds()
            Dim ocWeb As Web = spContext.Web
            Dim ocListCollection As ListCollection = ocWeb.Lists
            Dim ocList As List = ocListCollection.GetById(New Guid(listId))
            Dim cqOCamlQuery As CamlQuery = New CamlQuery()
            ' filterValue is inserted into the view XML as is, so it must already be valid XML
            ' text in that position.
            cqOCamlQuery.ViewXml = SharePointDefinition.ResourceStrings.ecm() + filterValue + SharePointDefinition.ResourceStrings.efu()
            Dim oListItemCollection As ListItemCollection = ocList.GetItems(cqOCamlQuery)
            spContext.Load(oListItemCollection)
            spContext.ExecuteQuery()
            ' Only the first item is used; the loop exits after reading it.
            For Each oListItem In oListItemCollection
                ItemID = oListItem.Id
                Exit For
            Next
            Return ItemID
        End Using
    End Function

    ''' <summary>
    ''' Returns the first non-null value of strFieldName among the matching items, or an empty
    ''' string when no item has one.
    ''' </summary>
    Friend Function FindListItemFieldValue(ByVal filterValue As String, ByVal targetWeb As SharePointWeb, ByVal listId As String, ByVal strFieldName As String) As String
        Using spContext = targetWeb.SiteConnection.yv(targetWeb.SiteUrl)
            Dim fieldValue As String = String.Empty
            ' get the list and view data which is specified.
            Dim ocWeb As Web = spContext.Web
            Dim ocListCollection As ListCollection = ocWeb.Lists
            Dim ocList As List = ocListCollection.GetById(New Guid(listId))
            Dim cqOCamlQuery As CamlQuery = New CamlQuery()

            ' As in GetFirstListItemId, filterValue becomes part of the query XML unchanged.
            cqOCamlQuery.ViewXml = SharePointDefinition.ResourceStrings.efs() + filterValue + SharePointDefinition.ResourceStrings.eft()

            Dim oListItemCollection As ListItemCollection = ocList.GetItems(cqOCamlQuery)
            spContext.Load(oListItemCollection)
            spContext.ExecuteQuery()
            '' load the item
            For Each oListItem As ListItem In oListItemCollection
                ' Each item is loaded again on its own, which costs one round trip per item until
                ' a value is found.
                spContext.Load(oListItem)
                spContext.ExecuteQuery()
                If oListItem(strFieldName) IsNot Nothing Then
                    fieldValue = oListItem(strFieldName).ToString()
                    Exit For
                End If
            Next
            Return fieldValue
        End Using
    End Function

    ''' <summary>
    ''' Returns one message per failure; an empty lstWrapper or a batch with no errors yields an
    ''' empty array, and with an empty list no connection is opened.
    ''' </summary>
    Friend Function AddFieldsFromXml(ByVal lstWrapper As List(Of SchemaBinding), ByVal targetWeb As SharePointWeb, ByVal cclistId As Guid) As String()
        Dim lsterror As New List(Of String)

        Dim bcontinue As Boolean = True

        If lstWrapper.Count > 0 Then
            Using spContext = targetWeb.SiteConnection.yv(targetWeb.SiteUrl)

                Dim spWeb As Web = spContext.Web
                Dim clent As List = Nothing
                ' A non-empty list id sends the fields to that list; Guid.Empty sends them to the
                ' web's own field collection.
                If Not cclistId.Equals(Guid.Empty) Then
                    Try
                        spContext.Load(spWeb)
                        spContext.Load(spWeb.Lists)
                        spContext.ExecuteQuery()
                        clent = spWeb.Lists.GetById(cclistId)
                        spContext.Load(clent)
                        spContext.ExecuteQuery()
                    Catch ex As Exception
                        ' When the list cannot be loaded, no field is queued and an error message
                        ' is added.
                        lsterror.Add(SharePointDefinition.ResourceStrings.efr() & ex.Message + SharePointDefinition.ResourceStrings.efj())
                        ' Stops all field processing, because the fields would otherwise be added
                        ' to a list that could not be loaded.
                        bcontinue = False
                    End Try
                End If
                If bcontinue Then
                    For Each fieldObj As SchemaBinding In lstWrapper
                        Dim oField = fieldObj.Schema
                        Dim fieldType = fieldObj.TargetNamespace
                        Dim strRequiredField = fieldObj.Location
                        If cclistId.Equals(Guid.Empty) Then
                            ' For each schema, TargetNamespace decides the second AddFieldAsXml
                            ' argument, which adds the field to the default view, and Location
                            ' decides whether it is added to all content types; both are compared
                            ' with the value from dyn().
                            Try
                                If String.Equals(fieldType, SharePointDefinition.ResourceStrings.dyn()) Then
                                    If String.Equals(strRequiredField, SharePointDefinition.ResourceStrings.dyn()) Then
                                        spWeb.Fields.AddFieldAsXml(oField.OuterXml, True, AddFieldOptions.AddToAllContentTypes)
                                    Else
                                        spWeb.Fields.AddFieldAsXml(oField.OuterXml, True, AddFieldOptions.AddFieldToDefaultView)
                                    End If
                                Else
                                    If String.Equals(strRequiredField, SharePointDefinition.ResourceStrings.dyn()) Then
                                        spWeb.Fields.AddFieldAsXml(oField.OuterXml, False, AddFieldOptions.AddToAllContentTypes)
                                    Else
                                        spWeb.Fields.AddFieldAsXml(oField.OuterXml, False, AddFieldOptions.DefaultValue)
                                    End If
                                End If
                            Catch ex As Exception
                                ' The per-field catch only sees errors raised while queuing;
                                ' server-side rejections surface later at the single ExecuteQuery.
                                lsterror.Add(SharePointDefinition.ResourceStrings.efm() _
                                             + oField.Attributes(SharePointDefinition.ResourceStrings.efn()).Value + SharePointDefinition.ResourceStrings.efo() _
                                             + ex.Message + SharePointDefinition.ResourceStrings.efj())
                            End Try
                        Else
                            ' The list branch mirrors the web branch above, but adds to the loaded
                            ' list's Fields and uses a list-specific message prefix.
                            Try
                                If String.Equals(fieldType, SharePointDefinition.ResourceStrings.dyn()) Then
                                    If String.Equals(strRequiredField, SharePointDefinition.ResourceStrings.dyn()) Then
                                        clent.Fields.AddFieldAsXml(oField.OuterXml, True, AddFieldOptions.AddToAllContentTypes)
                                    Else
                                        clent.Fields.AddFieldAsXml(oField.OuterXml, True, AddFieldOptions.AddFieldToDefaultView)
                                    End If
                                Else
                                    If String.Equals(strRequiredField, SharePointDefinition.ResourceStrings.dyn()) Then
                                        clent.Fields.AddFieldAsXml(oField.OuterXml, False, AddFieldOptions.AddToAllContentTypes)
                                    Else
                                        clent.Fields.AddFieldAsXml(oField.OuterXml, False, AddFieldOptions.DefaultValue)
                                    End If
                                End If
                            Catch ex As Exception
                                lsterror.Add(SharePointDefinition.ResourceStrings.efp() _
                                             + oField.Attributes(SharePointDefinition.ResourceStrings.efn()).Value + SharePointDefinition.ResourceStrings.efo() _
                                             + ex.Message + SharePointDefinition.ResourceStrings.efj())
                            End Try
                        End If
                    Next
                    Try
                        ' Every queued field is sent in this one round trip, so a server error is
                        ' reported as a single message for the whole batch.
                        spContext.ExecuteQuery()
                    Catch ex As Exception
                        If cclistId.Equals(Guid.Empty) Then
                            lsterror.Add(SharePointDefinition.ResourceStrings.efq() & ex.Message + SharePointDefinition.ResourceStrings.efj())
                        Else
                            lsterror.Add(SharePointDefinition.ResourceStrings.efr() & ex.Message + SharePointDefinition.ResourceStrings.efj())
                        End If
                    End Try
                End If

            End Using
        End If
        Return lsterror.ToArray()
    End Function

    ''' <summary>
    ''' When loading or parsing fails, the error is logged and the function ends without a Return,
    ''' so the caller receives Nothing.
    ''' </summary>
    Friend Function GetFieldSchemaXml(ByVal targetWeb As SharePointWeb) As XmlNode
        Try
            Using spContext = targetWeb.SiteConnection.yv(targetWeb.SiteUrl)
                Dim oWeb As Web = spContext.Web
                spContext.Load(oWeb)
                ' Only SchemaXml is requested for the field collection, which keeps the response
                ' to the one property used below.
                spContext.Load(oWeb.AvailableFields, Function(i) i.SchemaXml)
                spContext.ExecuteQuery()

                Dim doc As New System.Xml.XmlDocument()
                ' The collection's SchemaXml is one XML document holding all available fields, and
                ' its root element is what the caller receives.
                doc.LoadXml(oWeb.AvailableFields.SchemaXml)
                Dim node As System.Xml.XmlNode = doc.DocumentElement
                Return node
            End Using
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.efl(), ex.Message)
        End Try
    End Function

#End Region

End Class
End Namespace
