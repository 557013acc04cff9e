' Holds matching predicates for SharePoint client objects. Each class keeps a value in a public
' field, and its Boolean functions compare a candidate content type, field, field link or user
' mapping against that value, so an instance can serve as a per-item test. The field must be
' assigned before any function is called, because reading a member of a Nothing object field
' throws. Every comparison ignores case under the invariant culture.
Option Strict Off

Imports System.Web
Imports System.Data
Imports System.Xml.XPath
Imports System.Text.RegularExpressions

Imports Microsoft.SharePoint.Client

Imports Pelvera.Windows.Application
Imports System.ServiceModel
Imports System.Security.Permissions
Imports System.DirectoryServices.AccountManagement

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class CSOMRequestManager

        Partial Friend Class bb
            ''' <summary>
            ''' Both cro and crp read this content type, so it must be set first.
            ''' </summary>
            Public crn As SPContentType
            Public Function cro(ByVal w As Microsoft.SharePoint.Client.ContentType) As Boolean
                Return String.Equals(w.Name, crn.Name, StringComparison.InvariantCultureIgnoreCase)
            End Function
            Public Function crp(ByVal w As Microsoft.SharePoint.Client.ContentType) As Boolean
                ' Matches against the parent content type's name, so crn.Parent must not be
                ' Nothing.
                Return String.Equals(w.Name, Me.crn.Parent.Name, StringComparison.InvariantCultureIgnoreCase)
            End Function

            Friend Class bc
                ''' <summary>
                ''' Shared by crr, crs and crt. Fields are matched on Title and field links on Name.
                ''' If both strings are Nothing, String.Equals returns True.
                ''' </summary>
                Public crq As String
                Public Function crr(ByVal w As Microsoft.SharePoint.Client.Field) As Boolean
                    Return String.Equals(w.Title, crq, StringComparison.InvariantCultureIgnoreCase)
                End Function

                Public Function crs(ByVal w As Microsoft.SharePoint.Client.FieldLink) As Boolean
                    Return String.Equals(w.Name, crq, StringComparison.InvariantCultureIgnoreCase)
                End Function
                Public Function crt(ByVal w As Microsoft.SharePoint.Client.Field) As Boolean
                    Return String.Equals(w.Title, crq, StringComparison.InvariantCultureIgnoreCase)
                End Function
            End Class

        End Class


        Friend Class bd
            Public cru As String
            Public Function crv(ByVal w As Microsoft.SharePoint.Client.ContentType) As Boolean
                Return String.Equals(w.Name, Me.cru, StringComparison.InvariantCultureIgnoreCase)
            End Function
        End Class


        Friend Class be
            Public crw As SharePointUser
            ''' <summary>
            ''' Compares the mapping's source user with the login name of crw. For example,
            ''' "Domain\Ann" matches "DOMAIN\ann".
            ''' </summary>
            Public Function crx(ByVal map As UserMapped) As Boolean
                Return String.Equals(map.SourceUser, Me.crw.LoginName, StringComparison.InvariantCultureIgnoreCase)
            End Function
        End Class

        Friend Class bf
            Public cry As String
            Friend Class bg
                ''' <summary>
                ''' Points back to the owning bf so that csb and csd can read its cry. Both csa and
                ''' crz must be set before use.
                ''' </summary>
                Public csa As bf
                Public crz As Microsoft.SharePoint.Client.Field
                Public Function csb(ByVal w As Microsoft.SharePoint.Client.Field) As Boolean
                    Return String.Equals(Me.csa.cry, w.Title, StringComparison.InvariantCultureIgnoreCase)
                End Function
                Public Function csc(ByVal w As Microsoft.SharePoint.Client.Field) As Boolean
                    ' Both Ids are compared as text, ignoring case, so the same Guid written with
                    ' different letter case still matches.
                    Return String.Equals(Me.crz.Id.ToString, w.Id.ToString, StringComparison.InvariantCultureIgnoreCase)
                End Function
                Public Function csd(ByVal w As Microsoft.SharePoint.Client.Field) As Boolean
                    ' Uses And rather than AndAlso, so both tests always run. The result is True
                    ' only when the title matches and the field's group is not "_Hidden".
                    Return String.Equals(Me.csa.cry, w.Title, StringComparison.InvariantCultureIgnoreCase) And Not String.Equals(w.Group, "_Hidden", StringComparison.InvariantCultureIgnoreCase)
                End Function
            End Class
        End Class

    End Class
End Namespace
