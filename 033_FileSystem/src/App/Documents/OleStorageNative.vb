' Declares ole32 entry points for opening and creating OLE structured-storage (compound) files,
' plus a helper that builds the interface ID to request. Each function returns its HRESULT as an
' Integer and hands back the opened or created COM object through its last ByRef parameter.
' StgOpenStorageEx delivers an IPropertySetStorage, so the riid passed to it is expected to come
' from IID_IPropertySetStorage.
Imports FileSystem

Namespace App.Documents
Class OleStorageNative

#Region " Interface APIs "

    ''' <summary>
    ''' grfMode passes the FSFileOpenAttr.Type flags straight through as their underlying integer
    ''' value, and a zero return (S_OK) means ppObjectOpen was filled with a usable interface.
    ''' </summary>
    <Runtime.InteropServices.DllImport("ole32", _
         EntryPoint:="StgOpenStorageEx", _
         CharSet:=Runtime.InteropServices.CharSet.Unicode)> _
    Public Shared Function StgOpenStorageEx( _
             <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> _
             ByVal pwcsName As String, _
             ByVal grfMode As FSFileOpenAttr.Type, _
             ByVal stgfmt As StgFmt, _
             ByVal grfAttrs As Integer, _
             ByVal pStgOptions As Integer, _
             ByVal reserved2 As Integer, _
             ByRef riid As Guid, _
             <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Interface)> _
             ByRef ppObjectOpen As IPropertySetStorage) As Integer
    End Function

    ''' <summary>
    ''' SetLastError lets a caller read Marshal.GetLastWin32Error after a failed call, and the new
    ''' root storage comes back in Stg.
    ''' </summary>
    <Runtime.InteropServices.DllImport("ole32", _
        EntryPoint:="StgCreateDocfile", _
        ExactSpelling:=True, _
        SetLastError:=True, _
        CharSet:=Runtime.InteropServices.CharSet.Unicode)> _
    Public Shared Function StgCreateDocfile( _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> _
    ByVal Name As String, _
    ByVal mode As Integer, _
    ByVal reserved As Integer, _
    ByRef Stg As IStorage) As Integer
    End Function

    ''' <summary>
    ''' Priority is marshalled as a COM interface, so Nothing opens the file by Name alone.
    ''' </summary>
    <Runtime.InteropServices.DllImport("ole32", _
        EntryPoint:="StgOpenStorage", _
        ExactSpelling:=True, _
        SetLastError:=True, _
        CharSet:=Runtime.InteropServices.CharSet.Unicode)> _
    Public Shared Function StgOpenStorage( _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> _
    ByVal Name As String, _
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.Interface)> _
    ByVal Priority As IStorage, _
    ByVal mode As Integer, _
    ByVal snbExclude As Integer, _
    ByVal reserved As Integer, _
    ByRef Stg As IStorage) As Integer
    End Function

#End Region

    ''' <summary>
    ''' The GUID is parsed from StringTable text on every call, and the Guid constructor throws a
    ''' FormatException if that text is not a valid GUID.
    ''' </summary>
    Public Shared Function IID_IPropertySetStorage() As Guid
        Dim iid As Guid = New Guid(StringTable.PropertySetStorageIid())
        Return iid
    End Function

End Class
End Namespace
