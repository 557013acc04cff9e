' Holds the product's identity and licence details in shared fields and provides the installer
' actions run during setup. Product is filled by either InitializeProductInfo overload, from
' StringTable texts or from a FileVersionInfo, and ApplicationName assembles the display title
' from those fields. ProductInstaller stores two context parameters in the install state during
' Install. Commit reads one of them back as a folder path and grants modify rights on that folder
' through AddDirectorySecurity.
Imports System.IO
Imports System.Configuration.Install
Imports System.ComponentModel
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports App

Namespace Pelvera.FSMetaX
Public Class Product

    ''' <summary>
    ''' The members are numbered explicitly, and because Expired is 0, the shared EvalType field
    ''' reads Expired until something assigns it.
    ''' </summary>
    Enum EvalTypeEnum
        Expired = 0
        Eval = 1
        Full = 2
        NFRLicense = 3
        MultiServer = 4
        Consulting = 5
    End Enum

    Public Shared Name As String
    Public Shared FullName As String
    Public Shared ReadOnly Property ApplicationName() As String
        Get
            ' The title is FullName, then the edition suffix, ResourceText27 and Version, with
            ' ResourceText26 appended only for Eval and NFRLicense; IIf evaluates both of its
            ' branches before choosing.
            Return FullName & EditionName & StringTable.ResourceText27() & Version & IIf(EvalType = EvalTypeEnum.Eval Or EvalType = EvalTypeEnum.NFRLicense, StringTable.ResourceText26(), "")
        End Get
    End Property
    Public Shared ShortName As String
    Public Shared Version As String
    Public Shared DBVersion As String

    Public Shared ReadOnly Property EditionName() As String
        Get
            ' Yields ResourceText25 for the x64 build and an empty string otherwise, so on other
            ' builds the title has no edition part.
            Return IIf(IsX64Edition, StringTable.ResourceText25(), "")
        End Get
    End Property

    Public Shared CopyRight As String
    Public Shared Contact As String

    Public Shared EvalType As EvalTypeEnum
    Public Shared IsEvalPeriodExpired As Boolean
    Public Shared IsEvalPeriodStarted As Boolean

    Public Shared ValidUntilDisplayName As String
    Public Shared ValidUntilDate As String

    Public Shared ValidFromDisplayName As String
    Public Shared ValidFromDate As String

    Public Shared LicenseType As String
    Public Shared LicenseDescription As String
    Public Shared LicenseDisplayName As String

    Public Shared CustomerName As String

    Public Shared EvalMessage As String
    Public Shared EvalDayOnMessage As String

    Public Shared EvalNthDay As String
    Public Shared EvalTotalPeriod As String

    Public Shared IsX64Edition As Boolean

    Public Shared Sub InitializeProductInfo()
        ShortName = StringTable.ResourceText18()
        FullName = StringTable.ResourceText12()
        Version = StringTable.ResourceText23()
        CopyRight = StringTable.ResourceText24()
        Contact = StringTable.ResourceText22()
    End Sub

    ''' <summary>
    ''' This is an instance method, yet it writes the same shared fields as the parameterless
    ''' overload; a Nothing argument leaves all of them untouched.
    ''' </summary>
    Public Sub InitializeProductInfo(ByVal versionInfo As System.Diagnostics.FileVersionInfo)
        If Not versionInfo Is Nothing Then
            Name = versionInfo.ProductName
            ShortName = StringTable.ResourceText18()
            FullName = versionInfo.FileDescription & StringTable.ResourceText19()
            ' The build part appears only when it is nonzero, prefixed with ResourceText21; for
            ' build 0 the third format argument is an empty string, so only major and minor show.
            Version = String.Format(StringTable.ResourceText20(), versionInfo.ProductMajorPart, versionInfo.ProductMinorPart, IIf(versionInfo.ProductBuildPart <> 0, StringTable.ResourceText21() & versionInfo.ProductBuildPart, ""))
            CopyRight = versionInfo.LegalCopyright
            Contact = StringTable.ResourceText22()
        End If
    End Sub


End Class


<RunInstaller(True)> Public Class ProductInstaller

    Inherits System.Configuration.Install.Installer

#Region " Component Designer generated code "

    'Required by the Component Designer 
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer 
    'It can be modified using the Component Designer.  Do not modify it 
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    'Override dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Saves the user name and serialNumber parameters into stateSaver, which the installer
    ''' framework hands back to Commit as savedState.
    ''' </summary>
    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)

        Try

            Dim serialNumber As String
            Dim userName As String = CType(Context.Parameters.Item(StringTable.ResourceText14()), String)

            serialNumber = CType(Context.Parameters.Item(StringTable.ResourceText15()), String)

            Try
                ' When serialNumber starts with ResourceText16, is rooted, and its root is exactly
                ' ResourceText16, that prefix is added again. A Nothing parameter throws here, the
                ' error is swallowed, and the value is left as it is.
                If serialNumber.StartsWith(StringTable.ResourceText16()) And System.IO.Path.IsPathRooted(serialNumber) And System.IO.Path.GetPathRoot(serialNumber) = StringTable.ResourceText16() Then
                    serialNumber = StringTable.ResourceText16() & serialNumber
                End If
            Catch Ex As Exception

            End Try

            stateSaver.Add(StringTable.ResourceText17(), userName)
            stateSaver.Add(StringTable.ResourceText13(), serialNumber)
        Catch ex As Exception
            ' Any failure becomes an InstallException, which the framework treats as a failed
            ' install; the base Install in Finally still runs.
            Throw New InstallException(ex.Message)
        Finally
            MyBase.Install(stateSaver)
        End Try

    End Sub

    Public Overrides Sub Commit(ByVal savedState As System.Collections.IDictionary)
        Try
            ' The default target is a folder named by ResourceText12 under the common application
            ' data folder, used only when the install state lacks the ResourceText13 entry saved
            ' by Install.
            Dim ProductFolderPath As String = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), StringTable.ResourceText12())
            If savedState.Contains(StringTable.ResourceText13()) Then
                ProductFolderPath = savedState(StringTable.ResourceText13())
            End If

            ' A missing folder is skipped without an error, so Commit then finishes without
            ' changing any permissions.
            If Directory.Exists(ProductFolderPath) Then
                AddDirectorySecurity(ProductFolderPath)
            End If

        Catch ex As Exception
            Throw New InstallException(ex.Message)
        Finally
            MyBase.Commit(savedState)
        End Try
    End Sub

    Public Overrides Sub Rollback(ByVal savedState As System.Collections.IDictionary)
        MyBase.Rollback(savedState)
    End Sub

    'Just check/do not run any actions on Unistall


    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
        MyBase.Uninstall(savedState)
    End Sub

    ''' <summary>
    ''' Adds an Allow rule that gives the Everyone group (WorldSid) Modify rights. ContainerInherit,
    ''' ObjectInherit and InheritOnly make the rule apply to the subfolders and files beneath the
    ''' folder but not to the folder itself. The access list is read, extended and written back, so
    ''' the existing rules are kept.
    ''' </summary>
    Public Sub AddDirectorySecurity(ByVal folderPath As String)
        Dim dInfo As New DirectoryInfo(folderPath)
        Dim dSecurity As DirectorySecurity = dInfo.GetAccessControl()
        Dim UserAccount As New FileSystemAccessRule(New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing), FileSystemRights.Modify, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.InheritOnly, AccessControlType.Allow)
        dSecurity.AddAccessRule(UserAccount)
        dInfo.SetAccessControl(dSecurity)
    End Sub

End Class
End Namespace
