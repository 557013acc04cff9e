' Declares ole32 structured-storage entry points for opening or creating compound files. It also
' provides the interface ID that StgOpenStorageEx needs for an IPropertySetStorage. Each function
' returns a COM HRESULT, where 0 means success.
Imports System.Runtime.InteropServices.ComTypes
Imports System.Runtime.InteropServices

Namespace FileSystem
Friend Class StructuredStorage

    ''' <summary>
    ''' Parses the ID from a resource string on every call. Text that is not a valid GUID makes the
    ''' Guid constructor throw a FormatException.
    ''' </summary>
    Public Shared Function IID_IPropertySetStorage() As Guid
        Dim iid As New Guid(SR.GetString("NATIVEBINDINGSARTS2"))
        Return iid
    End Function

    ''' <summary>
    ''' riid must name the interface that ppObjectOpen is marshalled as, which is why it is paired
    ''' with IID_IPropertySetStorage.
    ''' </summary>
    <DllImportAttribute("ole32", CharSet:=CharSet.Unicode)> _
    Public Shared Function StgOpenStorageEx(<MarshalAs(UnmanagedType.LPWStr)> ByVal pwcsName As String, ByVal grfMode As FSFileOpenAttr.Type, _
                 ByVal stgfmt As StgFmt, ByVal grfAttrs As Integer, ByVal pStgOptions As Integer, ByVal reserved2 As Integer, _
                 ByRef riid As System.Guid, <MarshalAs(UnmanagedType.Interface)> ByRef ppObjectOpen As IPropertySetStorage) As Integer
    End Function

    <DllImport("ole32", CharSet:=CharSet.Unicode, ExactSpelling:=True, SetLastError:=True)> _
    Public Shared Function StgCreateDocfile(<MarshalAs(UnmanagedType.LPWStr)> ByVal Name As String, ByVal mode As Integer, _
                                     ByVal reserved As Integer, ByRef Stg As IStorage) As Integer
    End Function

    <DllImport("ole32", CharSet:=CharSet.Unicode, ExactSpelling:=True, SetLastError:=True)> _
    Public Shared Function StgOpenStorage _
        (<MarshalAs(UnmanagedType.LPWStr)> ByVal Name As String, _
         <MarshalAs(UnmanagedType.Interface)> ByVal Priority As IStorage, ByVal mode As Integer, _
        ByVal snbExclude As Integer, ByVal reserved As Integer, ByRef Stg As IStorage) As Integer
    End Function

End Class
End Namespace
