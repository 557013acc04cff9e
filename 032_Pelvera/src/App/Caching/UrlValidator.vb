' Checks whether a URL's host is acceptable, and defines the data holders and cache-entry types
' that travel with cached repository entries. IsValidUrlHost passes each regex match to
' ConvertHostToAscii, which turns the captured host into its ASCII (IDN) form and raises a shared
' flag when conversion fails. The converted URL is then tested against a second pattern.
' ParsedEntry and CacheItemInfo only carry values, and the conditional UrlCacheHelper block reads
' wininet's URL cache into a list of distinct URLs through a growable unmanaged buffer.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Pelvera.Windows.Application.UI

Namespace App.Caching
    Public Class UrlValidator
        ''' <summary>
        ''' The two methods communicate through this flag. IsValidUrlHost clears it, the
        ''' Regex.Replace callback sets it, and IsValidUrlHost reads it after Replace returns.
        ''' </summary>
        Private Shared invalidHost As Boolean = False

        ''' <summary>
        ''' Returns False for empty input or when any matched host fails IDN conversion. Otherwise
        ''' it returns the case-insensitive match result of the converted URL against the second
        ''' pattern.
        ''' </summary>
        Public Shared Function IsValidUrlHost(url As String) As Boolean
            ' The flag is Shared and keeps its value between calls. Without this reset, one bad
            ' URL would make every later call return False.
            invalidHost = False

            If String.IsNullOrEmpty(url) Then
                Return False
            End If

            ' First try to convert non-US ASCII domain names to ASCII
            url = Regex.Replace(url, X4McA.lg.hua(), AddressOf ConvertHostToAscii)

            ' One failing host among all the matches rejects the whole URL, whatever the second
            ' pattern would say.
            If invalidHost Then
                Return False
            Else
                ' The pattern is applied to the rewritten URL, so it sees hosts in their ASCII
                ' form.
                Return Regex.IsMatch(url, X4McA.lg.hub(), RegexOptions.IgnoreCase)
            End If
        End Function

        ''' <summary>
        ''' Runs once per match. Only groups 1 and 2 are kept, so any other text inside the match is
        ''' dropped, while text outside every match is left unchanged by Replace.
        ''' </summary>
        Private Shared Function ConvertHostToAscii(hostMatch As Match) As String
            Dim host As String
            ' A new IdnMapping with default settings is created for each match.
            Dim mapping As Globalization.IdnMapping = New Globalization.IdnMapping

            host = hostMatch.Groups(2).Value

            Try
                host = mapping.GetAscii(host)
            Catch ex As ArgumentException
                invalidHost = True
            End Try

            Return hostMatch.Groups(1).Value + host
        End Function
    End Class

    ''' <summary>
    ''' Stores the three constructor arguments as given, with no check for Nothing, and exposes them
    ''' through read-only properties.
    ''' </summary>
    Public Class ParsedEntry
        Private m_name As String
        Private m_source As EntrySource
        Private m_element As Xml.XmlElement

        Public Sub New(name As String, source As EntrySource, element As Xml.XmlElement)
            m_name = name
            m_source = source
            m_element = element
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_name
            End Get
        End Property

        Public ReadOnly Property Source As EntrySource
            Get
                Return m_source
            End Get
        End Property

        Public ReadOnly Property Element As Xml.XmlElement
            Get
                Return m_element
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Uses public fields that default to empty strings, so readers get "" rather than Nothing for
    ''' any field that was never set.
    ''' </summary>
    Public Class CacheItemInfo
        ' Url of the cache entry in repository
        Public Url As String = ""

        ' Local cached file name for the entry.
        Public LocalPath As String = ""

        ' Cached file name of the entry  without extension.
        Public CacheFileName As String = ""

        Public HeaderInfo As String = ""

        Public Title As String = ""

        Public LastAccessed As String = ""

        Public LastModifiedText As String = ""

        Public Metadata As String = ""

        Public Tag As String = ""

        ''' <summary>
        ''' Unknown is 0 in the flags enum, meaning that no type bit is set.
        ''' </summary>
        Public EntryType As Pelvera.SharePoint.Remoting.EntryType = Pelvera.SharePoint.Remoting.EntryType.Unknown
    End Class

' Repeat of 035's IEHistory (Pelvera/XPlica/IEHistory.cs, the same wininet cache reader), kept out of the build.
#If False Then
    ''' <summary>
    '''   Cleanup related PInvoke routines. Browser cache of Windows
    '''   Win32Apis example: http://stackoverflow.com/questions/1069103/how-to-get-a-list-of-cached-urls-in-c-sharp
    ''' </summary>
    Public Class UrlCacheHelper
        Private Const CacheGroupSearchAll As Integer = 0
        Private Const ErrorNoMoreItems As Integer = 259
        Private Const CacheGroupFlagNone As Integer = &H0
        Private Const CacheGroupFlagNonPurgeable As Integer = &H1
        Private Const CacheGroupFlagFlushUrlOnDelete As Integer = &H2 ' For mode to remove cache
        Private Const ErrorAccessDenied As Integer = 5
        Private Const ErrorInsufficientBuffer As Integer = 122
        Private Const MaxPath As Integer = 260
        Private Const DefaultBufferSize As Integer = 4096
        Private Const NoEntryFilter As Integer = &H0
        Private Const SearchFlagDefault As Integer = &H40
        Private Const CacheEntryFlag64 As Integer = &H40
        ''' <summary>
        ''' Equals UrlHistory (&amp;H200000) plus Normal (&amp;H1).
        ''' </summary>
        Private Const NormalAndHistoryFilter As Long = &H200001
        Private Const EditedCacheEntry As Integer = &H8
        Private Const TrackOfflineCacheEntry As Integer = &H10
        Private Const TrackOnlineCacheEntry As Integer = &H20
        Private Const InstalledCacheEntry As Integer = &H40
        Private Const SparseCacheEntry As Integer = &H10000
        Private Const CookieCacheEntry As Integer = &H100000
        Private Const UrlHistoryCacheEntry As Integer = &H200000
        ''' <summary>
        ''' &amp;H300071 is the sum of UrlHistory &amp;H200000, Cookie &amp;H100000, Installed
        ''' &amp;H40, TrackOnline &amp;H20, TrackOffline &amp;H10 and Normal &amp;H1.
        ''' </summary>
        Private Const DefaultFindFilter As Long = &H300071

        Private Declare Function FileTimeToLocalFileTime Lib "KERNEL32" Alias "FileTimeToLocalFileTime"( _
            ByRef sourceTime As FileTime,
            ByRef localTime As FileTime) As Integer

        Private Declare Function FileTimeToSystemTime Lib "KERNEL32" Alias "FileTimeToSystemTime"( _
            ByRef sourceTime As FileTime,
            ByRef result As SystemTime) As Integer

        Private Declare Auto Function FindFirstUrlCacheGroup Lib "wininet.dll" Alias "FindFirstUrlCacheGroup" ( _
            ByVal dwFlags As Integer, ByVal dwFilter As Integer, ByVal lpSearchCondition As IntPtr, ByVal dwSearchCondition As Integer, ByRef lpGroupID As Long, ByVal lpReserved As IntPtr) As IntPtr

        Private Declare Auto Function FindNextUrlCacheGroup Lib "wininet.dll" Alias "FindNextUrlCacheGroup" ( _
            ByVal hFind As IntPtr, ByRef lpGroupID As Long, ByVal lpReserved As IntPtr) As Boolean

        Private Declare Auto Function DeleteUrlCacheGroup Lib "wininet.dll" Alias "DeleteUrlCacheGroup" ( _
            ByVal GroupId As Long, ByVal dwFlags As Integer, ByVal lpReserved As IntPtr) As Boolean

        Public Declare Auto Function FindFirstUrlCacheEntryA Lib "wininet.dll" Alias "FindFirstUrlCacheEntryA" ( _
            <MarshalAs(UnmanagedType.LPStr)> _
            ByVal lpSearchPattern As String, ByVal lpFirstCacheEntryInfo As IntPtr, <MarshalAs(UnmanagedType.U4)> _
            ByRef lpdwFirstCacheEntryInfoBufferSize As Integer) As IntPtr

        Private Declare Auto Function FindNextUrlCacheEntryA Lib "wininet.dll" Alias "FindNextUrlCacheEntryA" ( _
            ByVal hFind As IntPtr, ByVal lpNextCacheEntryInfo As IntPtr, ByRef lpdwNextCacheEntryInfoBufferSize As Integer) As Boolean

        Private Declare Auto Function DeleteUrlCacheEntryA Lib "wininet.dll" Alias "DeleteUrlCacheEntryA" (ByVal lpszUrlName As IntPtr) As Boolean

        Private Declare Function FindCloseUrlCache Lib "wininet.dll" Alias "FindCloseUrlCache" (ByVal hEnumHandle As IntPtr) As Boolean

        ''' <summary>
        ''' Probes the cache groups, then asks FindFirstUrlCacheEntryA for the size of the first
        ''' entry and allocates that much. The loop reads each entry's UrlName as an ANSI string
        ''' until the enumeration reports no more items or the caller cancels. URLs are returned
        ''' once each, in the order they are first seen.
        ''' </summary>
        Public Shared Function ListCachedUrls(
            statusUpdater As ProcessStatusUpdater) As List(Of String)

            Dim buffer As IntPtr
            Dim bufferSize As Integer
            Dim requiredSize As Integer
            Dim findHandle As IntPtr
            Dim groupId As Long = 0
            Dim success As Boolean
            Dim entry As NativeCacheEntry
            Dim url As String
            Dim newSize As IntPtr
            Dim urls As List(Of String)

            success = False
            requiredSize = 0
            bufferSize = 0
            urls = New List(Of String)

            ' Probes the cache groups only. A group handle, if one was returned, is closed on both
            ' paths before the entries are enumerated.
            findHandle = FindFirstUrlCacheGroup(CacheGroupSearchAll, NoEntryFilter, IntPtr.Zero, 0, groupId, IntPtr.Zero)

            If Not findHandle.Equals(IntPtr.Zero) And _
               ErrorNoMoreItems.Equals(Marshal.GetLastWin32Error()) Then
                FindCloseUrlCache(findHandle)
                Return urls
            End If

            If Not findHandle.Equals(IntPtr.Zero) Then
                FindCloseUrlCache(findHandle)
            End If

            ' Passing a zero buffer makes the API write the needed size into requiredSize. The
            ' handle it returns here is not the one the loop uses.
            findHandle = FindFirstUrlCacheEntryA(Nothing, IntPtr.Zero, requiredSize)

            ' An empty cache gives an empty list.
            If findHandle.Equals(IntPtr.Zero) And _
               ErrorNoMoreItems.Equals(Marshal.GetLastWin32Error()) Then
                Return urls
            End If

            bufferSize = requiredSize
            buffer = Marshal.AllocHGlobal(bufferSize)
            findHandle = FindFirstUrlCacheEntryA(Nothing, buffer, requiredSize)

            While (True)
                entry = _
            CType(Marshal.PtrToStructure(buffer, GetType(NativeCacheEntry)), _
                   NativeCacheEntry)

                ' The API overwrites requiredSize with the size it needs, so it is reset to the
                ' real capacity before each next call.
                requiredSize = bufferSize
                url = Marshal.PtrToStringAnsi(entry.UrlName)

                ' Duplicates are skipped by a linear search, which keeps the first-seen order.
                If Not urls.Contains(url) Then
                    urls.Add(url)
                End If

                success = FindNextUrlCacheEntryA(findHandle, buffer, requiredSize)
                ' The loop ends only when the failure code is ERROR_NO_MORE_ITEMS (259). Other
                ' failures fall through to the buffer-growth check.
                If (Not success And ErrorNoMoreItems.Equals( _
                     Marshal.GetLastWin32Error())) Then
                    Exit While
                End If

                ' CanCancel is set on every pass, then the cancel request is polled.
                If statusUpdater IsNot Nothing Then
                    statusUpdater.CanCancel = True
                End If

                If statusUpdater IsNot Nothing AndAlso _
                statusUpdater.IsCancelRequested Then
                    Exit While
                End If

                ' For example, with a 4096-byte buffer and a next entry needing 5000 bytes,
                ' requiredSize becomes 5000. The buffer is reallocated to 5000 bytes and the same
                ' entry is fetched again.
                If ((Not success And (requiredSize > bufferSize))) Then
                    bufferSize = requiredSize
                    newSize = New IntPtr(bufferSize)
                    buffer = Marshal.ReAllocHGlobal(buffer, newSize)
                    success = FindNextUrlCacheEntryA(findHandle, buffer, requiredSize)
                End If
            End While

            ' The search handle is closed and the buffer freed only after the loop exits normally.
            If Not findHandle.Equals(IntPtr.Zero) Then
                FindCloseUrlCache(findHandle)
            End If

            Marshal.FreeHGlobal(buffer)

            Return urls
        End Function


        ''' <summary>
        ''' Converts the time to local time and then into SYSTEMTIME fields, dropping milliseconds.
        ''' The ByRef argument is overwritten with the local time, so the caller's variable changes.
        ''' </summary>
        Private Shared Function FileTimeToDate(ByRef value As FileTime) As Date
            Dim result As SystemTime
            result = New SystemTime()

            Dim localTime As FileTime
            FileTimeToLocalFileTime(value, localTime)
            value = localTime
            FileTimeToSystemTime(value, result)

            ' The result starts zeroed, so Year 0 means no conversion filled it. That case maps to
            ' Date.MinValue.
            If result.Year <> 0 Then
                Dim converted As New Date(result.Year, _
                                  result.Month, _
                                  result.Day, _
                                  result.Hour, _
                                  result.Minute, _
                                  result.Second)
                Return converted
            End If

            Return Date.MinValue
        End Function

        ''' <summary>
        ''' See http://msdn.microsoft.com/en-us/library/windows/desktop/ms724950
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Private Structure SystemTime
            ''' <summary>
            ''' Eight sequential 16-bit fields, 16 bytes in total, in SYSTEMTIME order.
            ''' </summary>
            Public Year As Short 'wYear
            Public Month As Short 'wMonth
            Public DayOfWeek As Short 'wDayOfWeek
            Public Day As Short 'wDay
            Public Hour As Short 'wHour
            Public Minute As Short 'wMinute
            Public Second As Short 'wSecond
            Public Milliseconds As Short 'wMilliseconds

        End Structure

        'http://msdn.microsoft.com/en-us/library/windows/desktop/aa363792(v=vs.85).aspx
        <StructLayout(LayoutKind.Explicit, Size:=80)>
        Private Structure NativeCacheEntry
            ''' <summary>
            ''' The explicit offsets treat every pointer as 4 bytes wide, placing the IntPtr fields
            ''' at 4, 8, 64 and 72 within 80 bytes.
            ''' </summary>
            <FieldOffset(0)>
            Public EntryStructSize As UInt32

            <FieldOffset(4)>
            Public UrlName As System.IntPtr

            <FieldOffset(8)>
            Public LocalFileName As System.IntPtr

            <FieldOffset(12)>
            Public CacheEntryType As UInt32

            <FieldOffset(16)>
            Public UseCount As UInt32

            <FieldOffset(20)>
            Public HitRate As UInt32

            <FieldOffset(24)>
            Public SizeLow As UInt32

            <FieldOffset(28)>
            Public SizeHigh As UInt32

            <FieldOffset(32)>
            Public LastModifiedTime As FileTime

            <FieldOffset(40)>
            Public ExpireTime As FileTime

            <FieldOffset(48)>
            Public LastAccessTime As FileTime

            <FieldOffset(56)>
            Public LastSyncTime As FileTime

            <FieldOffset(64)>
            Public HeaderInfoPointer As System.IntPtr

            <FieldOffset(68)>
            Public HeaderInfoSize As UInt32

            <FieldOffset(72)>
            Public FileExtension As System.IntPtr

            ''' <summary>
            ''' ExemptTime and ExemptDelta share offset 76, so both read the same four bytes.
            ''' </summary>
            <FieldOffset(76)>
            Public ExemptTime As UInt32

            <FieldOffset(76)>
            Public ExemptDelta As UInt32
        End Structure

        <StructLayout(LayoutKind.Sequential)>
        Private Structure FileTime
            ''' <summary>
            ''' Two 32-bit halves make 8 bytes, which is why the FileTime fields above sit 8 bytes
            ''' apart.
            ''' </summary>
            Public LowDateTime As Integer
            Public HighDateTime As Integer
        End Structure
    End Class
#End If
End Namespace
