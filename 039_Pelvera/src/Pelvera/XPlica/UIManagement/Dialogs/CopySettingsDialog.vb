' Defines two enums for copy-settings confirmation choices and field origins, plus a SharePoint
' member collector that gathers user login names. Membercollection receives a URL, version family
' and definition type in its constructor and returns them unchanged through its interface
' properties. Each OnCollect call logs the member's login and display name and appends the login
' to one list, readable through the public field or the userList property.
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement.Dialogs
#Region " Confirmation Dialog "
    ''' <summary>
    ''' Because the values are set explicitly, LeaveAsIs (0) is also what an uninitialized variable
    ''' of this type holds.
    ''' </summary>
    Public Enum SettingsCopierConfirmationType
        LeaveAsIs = 0
        CopySettings = 1
        MoveSettings = 2
    End Enum
#End Region
#Region " FieldComeFrom "
    ''' <summary>
    ''' MetadataFile (0) is the default value of an unassigned FieldComeFrom.
    ''' </summary>
    Public Enum FieldComeFrom
        MetadataFile = 0
        SharePointSystemFields = 1
        UserDefinedFields = 2
    End Enum
#End Region

    Public Class Membercollection
        Implements Pelvera.SharePoint.Remoting.IMemberCollector
        Private urll As String
        Private sharepointfamily As SPVersionFamily
        ''' <summary>
        ''' The only constructor always overwrites this initial 0.
        ''' </summary>
        Private typp As DefinitionType = 0
        ''' <summary>
        ''' The field and the userList property expose the same list instance.
        ''' </summary>
        Public _userList As List(Of String) = New List(Of String)
        Public Sub New(ByVal url As String, ByVal fmly As Pelvera.SharePoint.Remoting.SPVersionFamily, ByVal type As Pelvera.SharePoint.Remoting.DefinitionType)
            urll = url
            sharepointfamily = fmly
            typp = type
        End Sub
        Public Sub OnCollect(result As Pelvera.SharePoint.Remoting.MemberResult) Implements Pelvera.SharePoint.Remoting.IMemberCollector.OnCollect
            ' This conversion relies on every collected result being an SPServiceUser.
            Dim users As Pelvera.SharePoint.Remoting.SPServiceUser = result

            ErrorLog.ActiveErrorLogWriter.WriteToLog("", "", New Object() {users.LoginName, users.Name})
            ' Logins are kept in arrival order, duplicates included, and the list is never
            ' cleared, so reusing one instance accumulates users across collections.
            _userList.Add(users.LoginName)
        End Sub
        Public Sub OnEndCollect() Implements Pelvera.SharePoint.Remoting.IMemberCollector.OnEndCollect
        End Sub
        Public Sub OnPrepareCollect(ByVal total As Integer) Implements Pelvera.SharePoint.Remoting.IMemberCollector.OnPrepareCollect
        End Sub
        Public ReadOnly Property Name As String Implements Pelvera.SharePoint.Remoting.IMemberCollector.Name
        Public ReadOnly Property Type As Pelvera.SharePoint.Remoting.DefinitionType Implements Pelvera.SharePoint.Remoting.IMemberCollector.Type
            Get
                Return typp
            End Get
        End Property
        Public ReadOnly Property Family As Pelvera.SharePoint.Remoting.SPVersionFamily Implements Pelvera.SharePoint.Remoting.IMemberCollector.Family
            Get
                Return sharepointfamily
            End Get
        End Property
        Public ReadOnly Property Url As String Implements Pelvera.SharePoint.Remoting.IMemberCollector.Url
            Get
                Return urll
            End Get
        End Property
        Public ReadOnly Property userList As List(Of String)
            Get
                Return _userList
            End Get
        End Property
    End Class

End Namespace
