Imports System.Runtime.InteropServices

Namespace FileSystem

''' <summary>
''' The STGFMT values of StgOpenStorageEx.
''' </summary>
Public Enum StgFmt
    Storage = 0
    File = 3
    Any = 4
    Docfile = 5
End Enum

''' <summary>
''' The structured storage HRESULTs that the readers name in their messages.
''' </summary>
Public Enum StorageHResults As Integer
    S_OK = 0
    STG_E_INVALIDFUNCTION = &H80030001
    STG_E_FILENOTFOUND = &H80030002
    STG_E_PATHNOTFOUND = &H80030003
    STG_E_TOOMANYOPENFILES = &H80030004
    STG_E_ACCESSDENIED = &H80030005
    STG_E_INVALIDHANDLE = &H80030006
    STG_E_INSUFFICIENTMEMORY = &H80030008
    STG_E_INVALIDPOINTER = &H80030009
    STG_E_NOMOREFILES = &H80030012
    STG_E_WRITEFAULT = &H8003001D
    STG_E_READFAULT = &H8003001E
    STG_E_SHAREVIOLATION = &H80030020
    STG_E_LOCKVIOLATION = &H80030021
    STG_E_FILEALREADYEXISTS = &H80030050
    STG_E_INVALIDPARAMETER = &H80030057
    STG_E_MEDIUMFULL = &H80030070
    STG_E_INVALIDHEADER = &H800300FB
    STG_E_INVALIDNAME = &H800300FC
    STG_E_UNKNOWN = &H800300FD
    STG_E_UNIMPLEMENTEDFUNCTION = &H800300FE
    STG_E_INVALIDFLAG = &H800300FF
    STG_E_OLDFORMAT = &H80030104
    STG_E_OLDDLL = &H80030105
    STG_E_NOTSIMPLEFORMAT = &H80030112
    E_NOINTERFACE = &H80004002
End Enum

''' <summary>
''' The property IDs of the SummaryInformation property set.
''' </summary>
Public Enum FSSummaryPropertyID As Integer
    PID_TITLE = 2
    PID_SUBJECT = 3
    PID_AUTHOR = 4
    PID_KEYWORDS = 5
    PID_COMMENTS = 6
    PID_TEMPLATE = 7
    PID_LASTAUTHOR = 8
    PID_REVNUMBER = 9
    PID_EDITTIME = 10
    PID_LASTPRINTED = 11
    PID_CREATE_DTM = 12
    PID_LASTSAVE_DTM = 13
    PID_PAGECOUNT = 14
    PID_WORDCOUNT = 15
    PID_CHARCOUNT = 16
    PID_THUMBNAIL = 17
    PID_APPNAME = 18
    PID_SECURITY = 19
End Enum

''' <summary>
''' The property IDs of the DocumentSummaryInformation property set.
''' </summary>
Public Enum FSAdvancedPropertyID As Integer
    PID_CATEGORY = 2
    PID_PRESFORMAT = 3
    PID_BYTECOUNT = 4
    PID_LINECOUNT = 5
    PID_PARCOUNT = 6
    PID_SLIDECOUNT = 7
    PID_NOTECOUNT = 8
    PID_HIDDENCOUNT = 9
    PID_MMCLIPCOUNT = 10
    PID_MANAGER = 14
    PID_COMPANY = 15
    PID_LINKSDIRTY = 16
    PID_CCHWITHSPACES = 17
End Enum

Public Enum PROPVARIANTDataType As Short
    VT_EMPTY = 0
    VT_NULL = 1
    VT_I2 = 2
    VT_I4 = 3
    VT_BOOL = 11
    VT_I8 = 20
    VT_LPSTR = 30
    VT_LPWSTR = 31
    VT_FILETIME = 64
    VT_BLOB = 65
    VT_CF = 71
End Enum

<StructLayout(LayoutKind.Sequential)> _
Public Structure PropSpec
    Public ulKind As Integer
    Public propertyID As IntPtr
End Structure

<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
Public Structure StatPropStg
    Public lpwstrName As IntPtr
    Public propid As Integer
    Public vt As Short
End Structure

''' <summary>
''' A PROPVARIANT as ReadMultiple fills it; the Get functions read its value by type.
''' </summary>
<StructLayout(LayoutKind.Explicit)> _
Public Structure [Variant]
    <FieldOffset(0)> Public vt As Short
    <FieldOffset(8)> Public pointerValue As IntPtr
    <FieldOffset(8)> Public longValue As Long

    Public Function GetAnsiString() As String
        Return Marshal.PtrToStringAnsi(pointerValue)
    End Function

    Public Function GetUniString() As String
        Return Marshal.PtrToStringUni(pointerValue)
    End Function

    Public Function GetInteger() As Integer
        Return BitConverter.ToInt32(BitConverter.GetBytes(longValue), 0)
    End Function

    Public Function GetBoolean() As Boolean
        Return (longValue And &HFFFF) <> 0
    End Function

    ''' <summary>
    ''' A FILETIME value as local time.
    ''' </summary>
    Public Function GetDate() As Date
        Return Date.FromFileTime(longValue)
    End Function

    ''' <summary>
    ''' A FILETIME that holds a duration (the total editing time) as a TimeSpan.
    ''' </summary>
    Public Function GetBinaryDate() As TimeSpan
        Return New TimeSpan(longValue)
    End Function
End Structure

<ComImport(), Guid("0000000B-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IStorage
End Interface

<ComImport(), Guid("00000139-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IEnumStatPropertyStorage
    <PreserveSig()> Function [Next](ByVal celt As Integer, ByRef rgelt As StatPropStg, ByRef pceltFetched As Integer) As Integer
End Interface

<ComImport(), Guid("00000138-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IPropertyStorage
    <PreserveSig()> Function ReadMultiple(ByVal cpspec As Integer, ByRef rgpspec As PropSpec, ByRef rgpropvar As [Variant]) As Integer
    <PreserveSig()> Function WriteMultiple(ByVal cpspec As Integer, ByRef rgpspec As PropSpec, ByRef rgpropvar As [Variant], ByVal propidNameFirst As Integer) As Integer
    <PreserveSig()> Function DeleteMultiple(ByVal cpspec As Integer, ByRef rgpspec As PropSpec) As Integer
    <PreserveSig()> Function ReadPropertyNames(ByVal cpropid As Integer, ByRef rgpropid As Integer, ByRef rglpwstrName As IntPtr) As Integer
    <PreserveSig()> Function WritePropertyNames(ByVal cpropid As Integer, ByRef rgpropid As Integer, ByRef rglpwstrName As IntPtr) As Integer
    <PreserveSig()> Function DeletePropertyNames(ByVal cpropid As Integer, ByRef rgpropid As Integer) As Integer
    <PreserveSig()> Function Commit(ByVal grfCommitFlags As Integer) As Integer
    <PreserveSig()> Function Revert() As Integer
    <PreserveSig()> Function [Enum](ByRef ppenum As IEnumStatPropertyStorage) As Integer
End Interface

<ComImport(), Guid("0000013A-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IPropertySetStorage
    <PreserveSig()> Function Create(ByRef rfmtid As Guid, ByVal pclsid As IntPtr, ByVal grfFlags As Integer, ByVal grfMode As Integer, ByRef ppprstg As IPropertyStorage) As Integer
    <PreserveSig()> Function Open(ByRef rfmtid As Guid, ByVal grfMode As Integer, ByRef ppprstg As IPropertyStorage) As Integer
End Interface

End Namespace
