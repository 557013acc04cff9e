' Holds the SPRoleDefinition objects of one web and sends role-definition changes for that web to
' SharePoint. The list fills when the request manager calls OnCollect with each
' RoleDefinitionRequestResult, with Family and Url naming the version and web to query, or through
' AddToCollection; the default Item property looks roles up by name. Delete, both Add overloads
' and UpdateRole send SOAP calls to the top-level site and leave the local list as it is, while
' AddCSOM and UpDateRoleCSOM hand the work to the CSOM manager.
#Region "Imports"

Imports System
Imports System.Collections.Generic
Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

#End Region

Namespace Pelvera.SharePoint.Remoting
    ''' <summary>
    ''' Represents a collection of role definitions
    ''' </summary>
    Public NotInheritable Class SPRoleDefinitionCollection
        Inherits CollectionBase
        Implements System.IDisposable, Pelvera.SharePoint.Remoting.RequestManagement.IRoleDefinitionCollectRequest

#Region "Private members"

        ''' <summary>
        ''' Supplies the request manager, the URLs and the version family for every member; it is
        ''' set only by the constructor.
        ''' </summary>
        Private _containingWeb As SPWeb
        Private _disposed As Boolean = False

#End Region

#Region "Constructor"

        Friend Sub New(ByVal containingWeb As SPWeb)
            Me._containingWeb = containingWeb
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Gets the Web which contains this instance of the collection.
        ''' </summary>
        Public ReadOnly Property ContainingWeb() As SPWeb
            Get
                Return _containingWeb
            End Get
        End Property

        ''' <summary>
        ''' Scans in list order and returns the first role whose name matches ignoring case, or
        ''' Nothing if none does; for example "readers" finds a role named "Readers".
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal roleName As String) As SPRoleDefinition
            Get
                Dim position As SPRoleDefinition = Nothing
                Dim role As SPRoleDefinition
                For Each role In InnerList
                    ' String.Compare treats two Nothing values as equal, so a Nothing roleName
                    ' matches only a role whose Name is also Nothing.
                    If String.Compare(role.Name, roleName, True) = 0 Then
                        position = role
                        Exit For
                    End If
                Next
                Return position
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Deletes the given role definition from the current web site, if the given role exists.
        ''' </summary>
        ''' <param name="definition">role definition to delete</param>
        ''' <param name="errorMessage">if there is any error, this string is filled with error message</param>
        ''' <returns>true in case function succeeds, false otherwise</returns>
        Public Function Delete(ByVal definition As SPRoleDefinition, ByRef errorMessage As String) As Boolean
            Dim result As Boolean = False
            Dim soap As SoapRequestManager = Nothing
            Dim topSiteUrl As String = String.Empty
            ' Cleared first, so success and a Nothing definition both leave an empty message; a
            ' Nothing definition returns False without any request.
            errorMessage = String.Empty
            If Not definition Is Nothing Then
                Try

                    soap = ContainingWeb.RequestManager.Soap

                    'call delete role definition method from the request manager
                    topSiteUrl = SPSite.GetTopSiteUrl(ContainingWeb.Url, ContainingWeb.RequestManager)
                    ' Deletes by name at the top-level site URL resolved through
                    ' SPSite.GetTopSiteUrl from this web's URL; the role stays in this collection.
                    soap.DeleteRoleDefinition(topSiteUrl, definition.Name)

                    result = True
                Catch requestException As Exception
                    ' Failures are logged and reported as False plus the exception message instead
                    ' of being thrown.
                    result = False
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPRoleDefinitionCollection", "Delete", requestException.Message)
                    errorMessage = requestException.Message
                End Try
            End If
            Return result
        End Function


        ''' <summary>
        ''' Adds locally without a request and without checking for Nothing or a repeated name; Item
        ''' then returns the earliest of the duplicates.
        ''' </summary>
        Public Sub AddToCollection(ByVal role As SPRoleDefinition)
            Me.InnerList.Add(role)
        End Sub

        ''' <summary>
        ''' Removes at most one entry, the first whose Name equals role; when no name matches
        ''' nothing changes, and an exception during the scan is logged, not rethrown.
        ''' </summary>
        Public Sub RemoveFromCollection(ByVal role As String)
            Try
                For Each roleDef As SPRoleDefinition In Me.InnerList
                    If roleDef.Name = role Then
                        ' Exit For right after Remove is needed, since changing InnerList while
                        ' enumerating it would make the next step of the For Each throw.
                        Me.InnerList.Remove(roleDef)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SProleDefinitionCollection", "RoemoveFromCollection", ex.Message)
            End Try
        End Sub
#End Region

#Region "Methods"

        ''' <summary>
        ''' Sends the role's name, description and base permissions to the top-level site; a failure
        ''' comes back in errorMessage prefixed with "Could not add role [name]" rather than as an
        ''' exception.
        ''' </summary>
        Public Overloads Sub Add(ByVal roleDef As SPRoleDefinition, ByRef errorMessage As String)
            Dim soap As SoapRequestManager
            Try
                Dim topSiteUrl As String = String.Empty
                errorMessage = String.Empty
                soap = ContainingWeb.RequestManager.Soap
                ' Uses the web's TopSiteUrl property, while Delete resolves the URL through
                ' SPSite.GetTopSiteUrl.
                topSiteUrl = ContainingWeb.TopSiteUrl
                soap.AddRoleDefinition(topSiteUrl, roleDef.Name, roleDef.Description, roleDef.BasePermissions)
            Catch requestException As Exception
                errorMessage = "Could not add role [" + roleDef.Name + "] " + requestException.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPRoleDefinitionCollection", "Add", errorMessage, requestException.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Adds a new role definition to this web.
        ''' </summary>
        ''' <param name="roleName">Name of the role definition</param>
        ''' <param name="description">Description of the role definition</param>
        ''' <param name="permission">Base  permission mask of the role definition</param>
        ''' <param name="errorMessage">In case of error, error message is returned in this parameter</param>
        Public Overloads Sub Add(ByVal roleName As String, ByVal description As String, ByVal permission As SPBasePermission, ByRef errorMessage As String)
            Dim soap As SoapRequestManager
            Try
                Dim topSiteUrl As String = String.Empty
                errorMessage = String.Empty
                soap = ContainingWeb.RequestManager.Soap
                topSiteUrl = ContainingWeb.TopSiteUrl
                ' Same request as the other overload but from separate values, logged under
                ' "Add-overload" so the two can be told apart in the log.
                soap.AddRoleDefinition(topSiteUrl, roleName, description, permission)
            Catch requestException As Exception
                errorMessage = "Could not add role [" + roleName + "] " + requestException.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPRoleDefinitionCollection", "Add-overload", errorMessage, requestException.Message)
            End Try
        End Sub

        ''' <summary>
        ''' There is no Try here, so an exception from the CSOM call reaches the caller; otherwise
        ''' errorMessage is whatever the CSOM manager sets.
        ''' </summary>
        Public Sub AddCSOM(ByVal roledef As SPRoleDefinition, ByRef errorMessage As String)
            ContainingWeb.RequestManager.CSOM.AddRoleDefinition(Me.ContainingWeb, roledef, errorMessage)
        End Sub

        ''' <summary>
        ''' Updates a role definition
        ''' </summary>
        ''' <param name="roleName">Name of the role definition to be edited</param>
        ''' <param name="roleDescription">Description of the role definition to be edited</param>
        ''' <param name="basePermissions">Base permission of the role definition to be edited</param>
        ''' <param name="errorMessage">In case of error, error message is returned in this parameter</param>
        Public Sub UpdateRole(ByVal roleName As String, ByVal roleDescription As String, ByVal basePermissions As SPBasePermission, ByRef errorMessage As String)
            ' Failures are logged and returned in errorMessage with a "Could not update role
            ' [name]" prefix; the local entry is not changed.
            Try
                Dim topSiteUrl As String = String.Empty
                errorMessage = String.Empty
                Dim soap As SoapRequestManager = ContainingWeb.RequestManager.Soap
                topSiteUrl = ContainingWeb.TopSiteUrl
                soap.UpdateRoleDefinition(topSiteUrl, roleName, roleName, roleDescription, basePermissions)
            Catch requestException As Exception
                errorMessage = "Could not update role [" + roleName + "] " + requestException.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPRoleDefinitionCollection", "UpdateRole", errorMessage, requestException.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Same delegation as AddCSOM: no Try, and errorMessage is filled by the CSOM manager.
        ''' </summary>
        Public Sub UpDateRoleCSOM(ByVal roledef As SPRoleDefinition, ByRef errorMessage As String)
            ContainingWeb.RequestManager.CSOM.UpdateRoleDefinition(Me.ContainingWeb, roledef, errorMessage)
        End Sub


#End Region

#Region "IRoleDefinitionCollectRequest Members"

        ''' <summary>
        ''' Called with one result per collected role; each becomes a new SPRoleDefinition appended
        ''' without a duplicate check. For a SharePoint 2003 web that is not a portal subsite,
        ''' building it also starts that role's member collection, and a result of the wrong type
        ''' makes CType throw to the caller.
        ''' </summary>
        Public Sub OnCollect(ByVal result As Pelvera.SharePoint.Remoting.RequestManagement.RequestResult) Implements Pelvera.SharePoint.Remoting.RequestManagement.IRoleDefinitionCollectRequest.OnCollect
            Me.InnerList.Add(New SPRoleDefinition(_containingWeb, CType(result, Pelvera.SharePoint.Remoting.RequestManagement.RoleDefinitionRequestResult)))
        End Sub

        Public ReadOnly Property Family() As SPVersionFamily Implements Pelvera.SharePoint.Remoting.RequestManagement.IRoleDefinitionCollectRequest.Family
            Get
                ' Read from the web on each call rather than stored.
                Return Me._containingWeb.Version.Family
            End Get
        End Property

        Public ReadOnly Property Url() As String Implements Pelvera.SharePoint.Remoting.RequestManagement.IRoleDefinitionCollectRequest.Url
            Get
                ' This web's own URL, not the top-level site URL the SOAP changes use.
                Return Me._containingWeb.Url
            End Get
        End Property


#End Region

#Region "IDisposable Members"

        ''' <summary>
        ''' The managed-cleanup branch is empty, so this only marks the collection as disposed;
        ''' repeated calls leave the flag True.
        ''' </summary>
        Protected Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not _disposed Then
                If disposing Then

                End If
            End If
            _disposed = True
        End Sub

        Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
