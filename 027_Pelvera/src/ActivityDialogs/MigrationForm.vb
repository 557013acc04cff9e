' Holds the migration dialog's part of the task-form contract, plus two shell helpers.
' Tasksettings, FieldsList and Web keep whatever the caller last assigned in private fields, with
' no checks. GetFileIcon and GetKnownFolderPath call native shell functions and copy each result
' into a managed value before releasing the native memory.
Imports System.IO
Imports Pelvera.DocKIT.Importing
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

Namespace ActivityDialogs
Partial Public Class MigrationForm
    Implements App2.ITaskForm
    Implements MappingWizard.ILocalizable

    Public Property Tasksettings As App2.TaskSettings2 Implements App2.ITaskForm.Tasksettings
        Get
            Return taskSettingsField
        End Get
        Set(ByVal value As App2.TaskSettings2)
            taskSettingsField = value
        End Set
    End Property
    Private taskSettingsField As App2.TaskSettings2

    Public Property FieldsList As Generic.Dictionary(Of String, Pelvera.SharePoint.Remoting.SPFieldCollection) Implements App2.ITaskForm.FieldsList
        Get
            Return fieldsListField
        End Get
        Set(ByVal value As Generic.Dictionary(Of String, Pelvera.SharePoint.Remoting.SPFieldCollection))
            fieldsListField = value
        End Set
    End Property
    Private fieldsListField As Generic.Dictionary(Of String, Pelvera.SharePoint.Remoting.SPFieldCollection)

    Public Property Web As ImportResult Implements App2.ITaskForm.Web
        Get
            Return webField
        End Get
        Set(ByVal value As ImportResult)
            webField = value
        End Set
    End Property
    Private webField As ImportResult

    ''' <summary>
    ''' Used to get fileicon for specified file type
    ''' </summary>
    Public Shared Function GetFileIcon(ByVal path As String) As Icon
        Dim nIcon As IntPtr
        Dim shfileinfo As New SHFILEINFO()
        Dim icon__1 As Icon = Nothing
        Try
            ' Asks the shell for an icon for the path. Any exception falls through to the retry
            ' below, which uses different attribute and flag values.
            nIcon = SHGetFileInfo(path, 0UI, shfileinfo, CUInt(Marshal.SizeOf(shfileinfo)), 257UI)

            ' Cloning gives an Icon that stays valid after DestroyIcon releases the shell's handle
            ' on the next line.
            icon__1 = DirectCast(Icon.FromHandle(shfileinfo.hIcon).Clone(), Icon)

            DestroyIcon(shfileinfo.hIcon)
        Catch innerEx As System.Exception
            Try
                nIcon = SHGetFileInfo(path, 128UI, shfileinfo, CUInt(Marshal.SizeOf(shfileinfo)), 273UI)
                icon__1 = DirectCast(Icon.FromHandle(shfileinfo.hIcon).Clone(), Icon)
                DestroyIcon(shfileinfo.hIcon)
            Catch ex As System.Exception
                ' If both attempts fail, the error is logged and Nothing is returned, so callers
                ' must allow for a missing icon.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.dre(), TaskWizard.ResourceStrings.dzm(), ex.Message)
            End Try
        End Try

        Return icon__1


    End Function

    Public Function GetKnownFolderPath(ByVal rfid As System.Guid) As String
        Dim folderpath As IntPtr
        ' Zero means success, and only then is folderpath filled.
        If SHGetKnownFolderPath(rfid, 0UI, IntPtr.Zero, folderpath) = 0 Then
            Dim path As String = Marshal.PtrToStringUni(folderpath)
            ' The string is copied first, then the shell-allocated buffer is freed so it does not
            ' leak.
            Marshal.FreeCoTaskMem(folderpath)
            Return path
        End If
        ' Any nonzero result returns Nothing rather than throwing.
        Return Nothing
    End Function
End Class
End Namespace
