' Lists domains, servers and shares through the Windows network management APIs, checks whether a
' path is shared, reads a share's permissions and finds a machine's NetBIOS domain. Each
' enumerating method asks the native call for one buffer of fixed-size records and walks it by
' adding the marshaled record size for each entry read. It copies out the strings it needs and
' frees the buffer with NetApiBufferFree in a Finally. The listing methods return a numeric code,
' 0 on success, and fill ByRef arrays, while GetSharePermissions reports failure through a message
' string and GetMachineNetBiosDomain throws. GetSharePermissions chains NetShareGetInfo, the DACL
' and ACE readers, SID conversion and TranslateAccountSid. Where a NetworkCredential is given,
' only the native call itself runs inside a Using block on Impersonate.
Imports System.Net
Imports System.Text
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Security.Principal

Public Class Network


#Region "DCLs"

    ''' <summary>
    ''' Server type bits passed to NetServerEnum as its filter; &amp;H80000000 makes it list domains
    ''' instead of servers.
    ''' </summary>
    Const SV_TYPE_SERVER As Int32 = &H2
    Const SV_TYPE_DOMAIN_ENUM As Int32 = &H80000000
    Const SV_TYPE_DOMAIN_CTRL As Int32 = &H8
    Const SV_TYPE_DOMAIN_BAKCTRL As Int32 = &H10
    ''' <summary>
    ''' Enumerating calls return 234 when not every entry fit; the callers treat it as success and
    ''' read the entriesRead records that did come back.
    ''' </summary>
    Const ERROR_MORE_DATA As Int32 = 234
    Const ERROR_SUCCESS As Int32 = 0
    ''' <summary>
    ''' Not a member of NET_API_STATUS, so GetSharePermissions compares it with the status cast to
    ''' Integer.
    ''' </summary>
    Const NERR_NetNameNotFound As Int32 = 2310

    Private Shares As String()

    ''' <summary>
    ''' Status codes from NetShareGetInfo; GetSharePermissions turns some of them, plus
    ''' NERR_NetNameNotFound, into errorMessage text.
    ''' </summary>
    Public Enum NET_API_STATUS As Integer
        NERR_Success = 0
        ERROR_ACCESS_DENIED = 5
        ERROR_INVALID_PARAMETER = 87
        ERROR_INVALID_NAME = 123
        ERROR_INVALID_LEVEL = 124
        NERR_UnknownDevDir = 2116
        NERR_RedirectedPath = 2117
        NERR_DuplicateShare = 2118
        NERR_BufTooSmall = 2123
    End Enum

    ''' <summary>
    ''' Level 100 record of NetServerEnum. Field order and sequential layout must match the native
    ''' record, because GetDomains steps through the buffer by Marshal.SizeOf of this type: 16 bytes
    ''' in a 64-bit process, 8 in a 32-bit one.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure SERVER_INFO_100
        Public sv100_platform_id As Int32
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public sv100_name As String
    End Structure

    ''' <summary>
    ''' Level 101 record read by EnumServers. Only the name is used, but every field must stay so
    ''' the computed size (40 bytes in 64-bit, 24 in 32-bit) lands on the next record.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure SERVER_INFO_101
        Public sv101_platform_id As Int32
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public sv101_name As String
        Public sv101_version_major As Int32
        Public sv101_version_minor As Int32
        Public sv101_Type As Int32
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public sv101_commment As String
    End Structure

    ''' <summary>
    ''' Filter passed to GetSharesInServer. The values are matched there by equality, not combined
    ''' as flags, so 5, 6 and 7 each follow their own rule.
    ''' </summary>
    Public Enum ShareFolderType As Integer
        SHARES_ADMIN = 3
        SHARES_ALL = 0
        SHARES_HIDDEN = 2
        SHARES_SPECIAL = 4
        SHARES_VISIBLE = 1
        ' 027's share selection dialog names the visible disk shares so.
        ShareDisk = SHARES_VISIBLE
        SHARES_VISIBLE_HIDDEN = 5
        SHARES_VISIBLE_HIDDEN_ADMIN = 6
        SHARES_VISIBLE_HIDDEN_ADMIN_SPECIAL = 7
    End Enum

    ''' <summary>
    ''' Level 1 share record; GetSharesInServer reads netname and FShareType and advances by its
    ''' marshaled size, 24 bytes in 64-bit or 12 in 32-bit.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure SHARE_INFO_1
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public netname As String
        Public FShareType As Integer
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public Remark As String
    End Structure

    ''' <summary>
    ''' Level 2 share record used by IsShareExists, which needs shi2_path, the local folder behind
    ''' the share, to match non-UNC paths.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
Public Structure SHARE_INFO_2
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi2_netname As String
        Public shi2_type As Integer
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi2_remark As String
        Public shi2_permissions As Integer
        Public shi2_max_uses As Integer
        Public shi2_current_uses As Integer
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi2_path As String
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi2_passwd As String
    End Structure

    ''' <summary>
    ''' Level 502 record from NetShareGetInfo; beyond the level 2 fields it holds a pointer to the
    ''' share's security descriptor, which GetSharePermissions walks for its DACL.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
Private Structure SHARE_INFO_502
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi502_netname As String
        Public shi502_type As UInteger
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi502_remark As String
        Public shi502_permissions As Integer
        Public shi502_max_uses As Integer
        Public shi502_current_uses As Integer
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi502_path As String
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public shi502_passwd As String
        Public shi502_reserved As Integer
        Public shi502_security_descriptor As IntPtr
    End Structure

    ''' <summary>
    ''' Selects what GetAclInformation writes; only AclSizeInformation is used, to learn how many
    ''' ACEs to read.
    ''' </summary>
    Public Enum ACL_INFORMATION_CLASS As Integer
        AclRevisionInformation = 1
        AclSizeInformation = 2
    End Enum

    Public Structure ACL_SIZE_INFORMATION
        Public AceCount As UInteger
        Public AclBytesInUse As UInteger
        Public AclBytesFree As UInteger
    End Structure

    ''' <summary>
    ''' Named forms of the masks that GetSharePermissions compares as decimal literals: 2032127 is
    ''' &amp;H1F01FF and 1245631 is &amp;H1301BF.
    ''' </summary>
    Private Enum ACCESS_MASK As UInteger
        GENERIC_ALL = &H1F01FFUI
        GENERIC_CHANGE = &H1301BFUI
        GENERIC_READ = &H1200A9UI

    End Enum

    ''' <summary>
    ''' Only the header, the mask and the offset of SidStart are used. The SID begins at SidStart
    ''' and runs past the end of this structure, so its length comes from GetLengthSid.
    ''' </summary>
    Private Structure ACCESS_ALLOWED_ACE
        Public Header As ACE_HEADER
        Public Mask As Integer
        Public SidStart As Integer
    End Structure

    ''' <summary>
    ''' Four bytes long (two Bytes and a Short), which puts ACCESS_ALLOWED_ACE.Mask at offset 4 and
    ''' SidStart at offset 8.
    ''' </summary>
    Private Structure ACE_HEADER
        Public AceType As Byte
        Public AceFlags As Byte
        Public AceSize As Short
    End Structure

    ''' <summary>
    ''' GetSharePermissions requests level 502; bufptr receives a buffer that the caller releases
    ''' with NetApiBufferFree.
    ''' </summary>
    <DllImport("netapi32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
Private Shared Function NetShareGetInfo( _
        <[In](), MarshalAs(UnmanagedType.LPWStr)> ByVal servername As String, _
        <[In](), MarshalAs(UnmanagedType.LPWStr)> ByVal netName As String, _
        ByVal level As UInt32, _
        <Out()> ByRef bufptr As IntPtr) As NET_API_STATUS
    End Function

    ''' <summary>
    ''' Gives a pointer to the DACL inside the descriptor; daclPresent False means the descriptor
    ''' carries none.
    ''' </summary>
    <DllImport("advapi32.dll")> _
   Public Shared Function GetSecurityDescriptorDacl(ByVal pSecurityDescriptor As System.IntPtr, _
              <Out()> ByRef daclPresent As Boolean, _
              <Out()> ByRef pDacl As System.IntPtr, _
              <Out()> ByRef daclDefaulted As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' Returns a pointer to the ACE at aceIndex inside the ACL, so the ACE lives in the same memory
    ''' as the ACL.
    ''' </summary>
    <DllImport("advapi32.dll")> _
    Public Shared Function GetAce(ByVal aclPtr As IntPtr, ByVal aceIndex As Integer, <Out()> ByRef acePtr As System.IntPtr) As Integer
    End Function
    <DllImport("advapi32.dll")> _
   Public Shared Function GetLengthSid(ByVal pSID As System.IntPtr) As Integer
    End Function

    <DllImport("advapi32.dll")> _
   Public Shared Function GetAclInformation(ByVal pAcl As System.IntPtr, ByRef pAclInformation As ACL_SIZE_INFORMATION, ByVal nAclInformationLength As UInteger, ByVal dwAclInformationClass As ACL_INFORMATION_CLASS) As Integer
    End Function

    ''' <summary>
    ''' The string it allocates is released by the caller with Marshal.FreeHGlobal.
    ''' </summary>
    <DllImport("advapi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
Public Shared Function ConvertSidToStringSid(ByVal pSID As Byte(), ByRef ptrSid As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' With prefmaxbufferlen -1 the call allocates one buffer for all entries; resume_handle starts
    ''' at 0 and is not passed back, so each lookup makes a single call.
    ''' </summary>
    <DllImport("netapi32.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function NetShareEnum( _
   <[In](), MarshalAs(UnmanagedType.LPWStr)> ByVal servername As String, _
       ByVal level As Int32, ByRef BufPtr As IntPtr, ByVal prefmaxbufferlen As Int32, _
       ByRef entriesread As Int32, ByRef totalentries As Int32, _
       ByRef resume_handle As Int32 _
        ) As Int32


    End Function
    ''' <summary>
    ''' Two overloads exist; every call in this class passes an IntPtr and binds to this one.
    ''' </summary>
    <DllImport("netapi32.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function NetApiBufferFree(ByVal BufPtr As IntPtr) As Int64

    End Function

    <DllImport("netapi32.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function NetApiBufferFree(ByVal lpBuffer As Integer) As Integer
    End Function

    ''' <summary>
    ''' A zero Servername runs the query on the local machine, and a zero Domain means the primary
    ''' domain.
    ''' </summary>
    <DllImport("netapi32.dll", CharSet:=CharSet.Unicode)> _
    Private Shared Function NetServerEnum(ByVal Servername As IntPtr, ByVal Level As Int32, ByRef bufptr As IntPtr, ByVal PrefMaxLen As Int32, ByRef entriesread As Int32, ByRef TotalEntries As Int32, ByVal serverType As Int32, ByVal Domain As IntPtr, ByVal ResumeHandle As IntPtr) As Int32
    End Function

    ''' <summary>
    ''' Level 100 workstation record; GetMachineNetBiosDomain reads only wki100_langroup, the domain
    ''' or workgroup the machine belongs to.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
Public Class WKSTA_INFO_100
        Public wki100_platform_id As Int32
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public wki100_computername As String
        <MarshalAs(UnmanagedType.LPWStr)> _
        Public wki100_langroup As String
        Public wki100_ver_major As Int32
        Public wki100_ver_minor As Int32
    End Class

    <DllImport("netapi32.dll", CharSet:=CharSet.Auto)> _
    Public Shared Function NetWkstaGetInfo(ByVal server As String, ByVal level As Int32, ByRef info As IntPtr) As Int32

    End Function
    <DllImport("kernel32", CharSet:=CharSet.Auto, EntryPoint:="lstrcpyA", SetLastError:=True)> _
    Private Shared Function CopyPointer2String(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef NewString As String, ByVal OldString As Int32) As Int32

    End Function

    ''' <summary>
    ''' ANSI entry point. VBByRefStr lets the API write the account and domain names back into the
    ''' VB strings passed in, which TranslateAccountSid sizes beforehand.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="LookupAccountSidA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Public Shared Function LookupAccountSid(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef systemName As String, ByVal psid As Byte(), <MarshalAs(UnmanagedType.VBByRefStr)> ByRef accountName As String, ByRef cbAccount As Int32, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef domainName As String, ByRef cbDomainName As Int32, ByRef use As Int32) As Boolean
    End Function

    <DllImport("mpr.dll", EntryPoint:="WNetGetConnectionA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
   Public Shared Function WNetGetConnection(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef localName As String, ByVal remoteName As System.Text.StringBuilder, ByRef length As Int32) As Int32

    End Function

#End Region


#Region "Methods"


    ''' <summary>
    ''' Lists the domains visible from this machine into DomainNames. Returns 0 on success, the
    ''' native status on failure (DomainNames then left as it was), or the VB error number if
    ''' reading the buffer throws.
    ''' </summary>
    Public Function GetDomains(ByRef DomainNames As String()) As Int32

        Dim buffer As IntPtr
        Dim entriesRead As Int32, totalEntries As Int32, i As Int32

        Dim pBuffer As IntPtr ' current pointer into buffer
        Dim servers As SERVER_INFO_100
        ' -1 lets NetServerEnum allocate as much as the full list needs.
        Dim preferedMax As Int32 = -1
        Dim level As Int32 = 100
        Dim retVal As Int32 'NET_API_STATUS
        ' Never assigned, so it stays IntPtr.Zero and is passed as both the server and the domain
        ' argument.
        Dim servername As IntPtr
        Dim retValue As Int32
        Try


            buffer = New IntPtr()
            retVal = NetServerEnum(servername, level, buffer, preferedMax, entriesRead, totalEntries, SV_TYPE_DOMAIN_ENUM, servername, IntPtr.Zero)

            If ((retVal = ERROR_SUCCESS) OrElse (retVal = ERROR_MORE_DATA)) Then
                Try
                    ' Array.Resize also creates the array when DomainNames is Nothing; with
                    ' entriesRead 0 it becomes empty.
                    Array.Resize(DomainNames, entriesRead)

                    pBuffer = buffer

                    For i = 0 To entriesRead - 1
                        servers = CType(Marshal.PtrToStructure(pBuffer, GetType(SERVER_INFO_100)), SERVER_INFO_100)
                        DomainNames(i) = servers.sv100_name
                        ' Example in a 64-bit process: with 3 entries the records start at buffer,
                        ' buffer+16 and buffer+32.
                        pBuffer = CType(pBuffer.ToInt64 + Marshal.SizeOf(servers), IntPtr)

                    Next i
                Catch ex As Exception
                    retValue = Err.Number
                End Try

            Else
                retValue = retVal
            End If
        Catch ex As Exception
            retValue = Err.Number
        Finally
            ' Runs on every path out of the Try, so the native buffer is released even when
            ' reading it threw.
            If (IntPtr.Zero <> buffer) Then

                NetApiBufferFree(buffer)

            End If

        End Try


        Return retValue

    End Function

    ''' <summary>
    ''' Lists plain servers (type bit &amp;H2) of DomainName through EnumServers and returns its
    ''' code, 0 meaning success.
    ''' </summary>
    Public Function GetServersInDomain(ByVal DomainName As String, _
                         ByRef ServerNames As String()) As Int32
        Dim errorCode As Int32 = 0
        Try

            Dim err As Int32
            err = EnumServers(DomainName, SV_TYPE_SERVER, ServerNames)
            If (err <> 0) Then
                errorCode = err
            End If


        Catch ex As Exception
            errorCode = Information.Err().Number
        End Try
        Return errorCode
    End Function
    ''' <summary>
    ''' Shared worker for both server listings. ServerType goes straight through as the
    ''' NetServerEnum filter, names come from level 101 records, and the result code follows the
    ''' same rules as GetDomains.
    ''' </summary>
    Private Function EnumServers(ByVal DomainName As String, _
                         ByVal ServerType As Int32, ByRef ServerNames As String()) As Int32

        Dim buffer As IntPtr = IntPtr.Zero
        Dim entriesRead As Int32, totalEntries As Int32, i As Int32

        Dim pBuffer As IntPtr ' current pointer into buffer
        Dim servers As SERVER_INFO_101

        Dim servername As IntPtr
        Dim retVal As Int32

        Dim retValue As Int32
        Dim preferedMax As Int32 = -1
        Dim level As Int32 = 101
        Dim domainPtr As IntPtr = IntPtr.Zero

        Try


            buffer = New IntPtr()
            ' The import takes an IntPtr, so the name is copied to unmanaged memory; a Nothing
            ' DomainName gives IntPtr.Zero, which NetServerEnum takes as the primary domain.
            domainPtr = Marshal.StringToHGlobalAuto(DomainName)
            retVal = NetServerEnum(servername, level, buffer, preferedMax, entriesRead, totalEntries, ServerType, domainPtr, IntPtr.Zero)
            If ((retVal = ERROR_SUCCESS) OrElse (retVal = ERROR_MORE_DATA)) Then
                Try
                    Array.Resize(ServerNames, entriesRead)

                    pBuffer = buffer

                    For i = 0 To entriesRead - 1
                        servers = CType(Marshal.PtrToStructure(pBuffer, GetType(SERVER_INFO_101)), SERVER_INFO_101)
                        ServerNames(i) = servers.sv101_name.ToString

                        pBuffer = CType(pBuffer.ToInt64 + Marshal.SizeOf(servers), IntPtr)

                    Next i
                Catch ex As Exception
                    retValue = Err.Number
                End Try

            Else
                retValue = retVal
            End If
        Catch ex As Exception
            retValue = Err.Number
        Finally
            If (IntPtr.Zero <> buffer) Then

                NetApiBufferFree(buffer)

            End If

        End Try


        ' Placed after the Finally so it runs after success and handled errors alike; freeing
        ' IntPtr.Zero does nothing.
        Marshal.FreeHGlobal(domainPtr)
        Return retValue
    End Function

    ''' <summary>
    ''' Passes 8 Or &amp;H10 (= &amp;H18) so one enumeration covers both primary and backup domain
    ''' controller types; error handling matches GetServersInDomain.
    ''' </summary>
    Public Function GetDomainControllersInDomain(ByVal DomainName As String, ByRef ServerNames As String()) As Int32
        Dim errorCode As Int32 = 0
        Try

            Dim err As Int32
            err = EnumServers(DomainName, SV_TYPE_DOMAIN_CTRL Or SV_TYPE_DOMAIN_BAKCTRL, ServerNames)
            If (err <> 0) Then
                errorCode = err
            End If


        Catch ex As Exception
            errorCode = Information.Err().Number
        End Try
        Return errorCode
    End Function




    ''' <summary>
    ''' Fills ShareColl with the share names on ServerName that pass the SharedType filter, in the
    ''' order NetShareEnum returns them. Returns 0 on success, the native status when enumeration
    ''' fails (ShareColl then unchanged), or the VB error number on an exception.
    ''' </summary>
    Public Function GetSharesInServer(ByVal ServerName As String, _
                                    ByVal SharedType As ShareFolderType, _
                                            ByRef ShareColl() As String) As Int32

        Const MAX_PREFERRED_LENGTH As Int32 = -1
        Const NO_ERROR As Int32 = 0
        Dim level As Int32 = 1
        Dim dwEntriesRead As Int32
        Dim dwTotalEntries As Int32
        Dim dwResumeHandle As Int32 = 0
        Dim dwRetVal As Int32
        Dim shi1 As SHARE_INFO_1
        Dim nStructSize As Int32
        Dim bufPtr As System.IntPtr = IntPtr.Zero
        Dim i As Integer = 0
        Dim errorCode As Int32 = 0
        Dim shareList As List(Of String)
        Try
            ' Level 1 records carry name, type and remark, which is enough for every filter below.
            dwRetVal = NetShareEnum(ServerName, level, bufPtr, MAX_PREFERRED_LENGTH, dwEntriesRead, dwTotalEntries, dwResumeHandle)
            If ((dwRetVal = NO_ERROR) OrElse (dwRetVal = ERROR_MORE_DATA)) Then
                Dim lpItem As System.IntPtr
                Dim type As Type
                Dim lpItem2 As Int64
                type = GetType(SHARE_INFO_1)
                nStructSize = Marshal.SizeOf(type)
                ' The address is kept as an Int64 so the same arithmetic works in 32- and 64-bit
                ' processes; each pass rebuilds the IntPtr from it.
                lpItem2 = bufPtr.ToInt64
                shareList = New List(Of String)
                While ((i < dwEntriesRead))
                    lpItem = New System.IntPtr(lpItem2)

                    shi1 = CType(Marshal.PtrToStructure(lpItem, type), SHARE_INFO_1)

                    ' SHARES_ALL and SHARES_VISIBLE_HIDDEN_ADMIN_SPECIAL both return every entry.
                    ' SHARES_VISIBLE, SHARES_HIDDEN and SHARES_VISIBLE_HIDDEN keep only entries
                    ' whose type is 0; SHARES_HIDDEN keeps those named with a trailing "$",
                    ' SHARES_VISIBLE the others.
                    If ((SharedType = ShareFolderType.SHARES_ALL) Or (SharedType = ShareFolderType.SHARES_VISIBLE_HIDDEN_ADMIN_SPECIAL)) Then
                        shareList.Add(shi1.netname)
                    ElseIf ((SharedType = ShareFolderType.SHARES_VISIBLE) Or (SharedType = ShareFolderType.SHARES_HIDDEN) Or (SharedType = ShareFolderType.SHARES_VISIBLE_HIDDEN)) Then
                        If (shi1.FShareType = 0 AndAlso (SharedType = ShareFolderType.SHARES_VISIBLE_HIDDEN OrElse (SharedType = ShareFolderType.SHARES_HIDDEN) = shi1.netname.EndsWith("$"))) Then
                            shareList.Add(shi1.netname)
                        End If
                    ElseIf ((SharedType = ShareFolderType.SHARES_ADMIN) And CType(shi1.FShareType, Int64) = CType(-2147483648, Int64)) Then
                        shareList.Add(shi1.netname)
                    ElseIf ((SharedType = ShareFolderType.SHARES_SPECIAL) And CType(shi1.FShareType, Int64) = CType(-2147483645, Int64)) Then
                        shareList.Add(shi1.netname)
                    ElseIf ((SharedType = (ShareFolderType.SHARES_VISIBLE_HIDDEN_ADMIN)) And CType(shi1.FShareType, Int64) <> CType(-2147483645, Int64)) Then
                        shareList.Add(shi1.netname)
                    End If
                    i += 1
                    lpItem2 += nStructSize
                End While
                ' An empty result still yields a zero-length array rather than Nothing.
                Array.Resize(ShareColl, shareList.Count)
                shareList.CopyTo(ShareColl)
            Else
                errorCode = dwRetVal
            End If
        Catch ex As Exception
            errorCode = Err.Number
        Finally

            If (System.IntPtr.Zero <> bufPtr) Then

                Network.NetApiBufferFree(bufPtr)


            End If

        End Try

        Return errorCode

    End Function

    ''' <summary>
    ''' Reads the share's DACL and returns a dictionary from lower-cased account name to "Full
    ''' Control", "Change" or "Read", one entry for each access-allowed ACE whose SID converts.
    ''' Nothing is thrown: native status codes and exceptions become errorMessage text, and the
    ''' entries gathered so far are returned. errorMessage is written only on failure, so callers
    ''' should clear it first.
    ''' </summary>
    Public Function GetSharePermissions(ByVal serverName As String, _
                                        ByVal shareName As String, _
                                            ByVal context As System.Net.NetworkCredential, _
                                                       ByRef errorMessage As String) As System.Collections.Generic.Dictionary(Of String, String)
        Dim shareInfo As SHARE_INFO_502
        Dim err As NET_API_STATUS
        Dim retVal As New Dictionary(Of String, String)
        Dim result As IntPtr = IntPtr.Zero
        ' Only NetShareGetInfo runs inside the Using block on Impersonate built from context; the
        ' buffer it returns is read after the block ends.
        If (context Is Nothing) Then
            err = NetShareGetInfo(serverName, shareName, 502, result)
        Else
            Using impersonator As New Impersonate(context.UserName, context.Password, context.Domain)
                err = NetShareGetInfo(serverName, shareName, 502, result)
            End Using 'impersonator disposed here.  
        End If

        Try
            If (err = NET_API_STATUS.NERR_Success) Then

                ' The security descriptor pointer, the DACL and every ACE are reached through
                ' result's buffer, so all reads below must finish before the Finally frees it.
                shareInfo = CType(Marshal.PtrToStructure(result, GetType(SHARE_INFO_502)), SHARE_INFO_502)
                Dim pACL As System.IntPtr = System.IntPtr.Zero
                Dim aclPresent, aclDefaulted As Boolean
                Try
                    GetSecurityDescriptorDacl(shareInfo.shi502_security_descriptor, aclPresent, pACL, aclDefaulted)
                Catch ex As Exception


                    errorMessage = ex.Message
                    Return retVal
                End Try
                ' A descriptor without a DACL yields an empty dictionary and no errorMessage.
                If Not aclPresent Then
                    Return retVal
                End If
                Dim acl As New ACL_SIZE_INFORMATION()
                Try

                    GetAclInformation(pACL, acl, CType(Marshal.SizeOf(GetType(ACL_SIZE_INFORMATION)), UInteger), ACL_INFORMATION_CLASS.AclSizeInformation)
                Catch ex As Exception
                    errorMessage = ex.Message
                    Return retVal
                End Try

                Dim i As System.Int32 = 0
                ' AceCount is UInteger, so AceCount - 1 is computed as Long; with 0 ACEs the bound
                ' is -1 and the loop does not run.
                While i <= acl.AceCount - 1
                    Dim SID As IntPtr
                    Dim ptrSID As IntPtr
                    Dim acePtr As IntPtr
                    err = CType(GetAce(pACL, i, acePtr), Network.NET_API_STATUS)

                    Dim dacl As Network.ACCESS_ALLOWED_ACE
                    dacl = CType(Marshal.PtrToStructure(acePtr, GetType(ACCESS_ALLOWED_ACE)), ACCESS_ALLOWED_ACE)

                    ' SidStart sits 8 bytes into the ACE (4-byte header, 4-byte mask), so the SID
                    ' begins at acePtr + 8.
                    SID = CType(CType(acePtr, Long) + CType(System.Runtime.InteropServices.Marshal.OffsetOf(GetType(Network.ACCESS_ALLOWED_ACE), "SidStart"), Long), IntPtr)

                    Dim lengthSid As Integer = Int32.Parse(GetLengthSid(SID))
                    ' The SID is copied into an array of exactly its length, e.g. 28 bytes for a
                    ' SID with five sub-authorities (8 + 5 × 4).
                    Dim bytesSid As Byte() = New Byte(lengthSid - 1) {}
                    Marshal.Copy(SID, bytesSid, 0, lengthSid)
                    Dim strid As String
                    Dim accountName As String
                    If (ConvertSidToStringSid(bytesSid, ptrSID)) Then
                        ' The string form is read before the native copy is freed, then parsed
                        ' into a SecurityIdentifier for TranslateAccountSid.
                        strid = Marshal.PtrToStringAuto(ptrSID)
                        Marshal.FreeHGlobal(ptrSID)

                        If ConvertSidToStringSid(bytesSid, ptrSID) Then Marshal.FreeHGlobal(ptrSID)

                        Dim sid1 As SecurityIdentifier = New SecurityIdentifier(strid)
                        Dim accounttype As String = ""
                        Dim domain As String = ""
                        ' Argument order matters: accounttype receives TranslateAccountSid's
                        ' username output and domain its Type argument, while the returned domain
                        ' buffer lands in accountName.
                        accountName = Me.TranslateAccountSid(sid1, serverName, accounttype, domain)
                        Dim strPermissions As String = String.Empty
                        Dim accessMask As Int32 = Int32.Parse(dacl.Mask.ToString)
                        ' 2032127 is &H1F01FF (ACCESS_MASK.GENERIC_ALL) and 1245631 is &H1301BF
                        ' (GENERIC_CHANGE). Only exact matches count, so any other mask, including
                        ' one with extra bits, is reported as "Read".
                        If (accessMask = 2032127) Then
                            strPermissions = "Full Control"
                        ElseIf (accessMask = 1245631) Then
                            strPermissions = "Change"
                        Else
                            strPermissions = "Read"
                        End If
                        ' AceType 0 is the access-allowed ACE type; ACEs of other types are read
                        ' but not added.
                        If (String.Equals(dacl.Header.AceType.ToString, "0", StringComparison.InvariantCultureIgnoreCase)) Then
                            ' The key is the account name that TranslateAccountSid writes into its
                            ' username argument. Dictionary.Add throws on a repeated key; the
                            ' Catch below puts that in errorMessage, and the caller gets the
                            ' entries added before the repeat.
                            retVal.Add(accounttype.ToLower.Trim, strPermissions)
                        End If
                    End If
                    i += 1
                End While

                'err contains error information
            ElseIf ((err = NET_API_STATUS.ERROR_ACCESS_DENIED)) Then
                ' These branches only set errorMessage; any other failing status leaves it
                ' untouched and the caller gets an empty dictionary.
                errorMessage = "The user does not have access to the requested information."

            ElseIf ((err = NET_API_STATUS.ERROR_INVALID_LEVEL)) Then
                errorMessage = "The value specified for the level parameter is not valid."

            ElseIf ((err = NET_API_STATUS.ERROR_INVALID_PARAMETER)) Then
                errorMessage = "The specified parameter is not valid."

            ElseIf ((CInt(err) = NERR_NetNameNotFound)) Then
                errorMessage = "The share name does not exist."

            End If
        Catch ex As Exception
            errorMessage = ex.Message
        Finally
            ' The early Returns above sit inside this Try, so the NetShareGetInfo buffer is freed
            ' on those paths too.
            If (IntPtr.Zero <> result) Then
                NetApiBufferFree(result)
            End If
        End Try

        Return retVal

    End Function

    ''' <summary>
    ''' Parses StrPath as a Uri. For "\\host\share\dir" serverName becomes "host" and the result is
    ''' True; for a local path such as "C:\dir" serverName becomes empty and the result is False. A
    ''' relative path makes the Uri constructor throw.
    ''' </summary>
    Public Function GetServerName(ByVal StrPath As String, ByRef serverName As String) As Boolean

        Dim o1 As New System.Uri(StrPath)
        serverName = o1.Host
        Return o1.IsUnc

    End Function


    ''' <summary>
    ''' Returns True with shareName set when ServerName has a disk share (type 0) matching path. A
    ''' path starting with "\" is compared with "\\" + ServerName + "\" + share name, any other path
    ''' with the share's local folder, both ignoring case. Example: ServerName "host" and path
    ''' "\\HOST\data" match a share named "Data", but a trailing "\" would not. Returns False when
    ''' nothing matches, the enumeration fails or an exception occurs, leaving shareName as it was.
    ''' </summary>
    Public Function IsShareExists(ByVal ServerName As String, ByVal path As String, ByVal context As System.Net.NetworkCredential, ByRef shareName As String) As Boolean
        Const MAX_PREFERRED_LENGTH As Int32 = -1
        Const NO_ERROR As Int32 = 0
        Dim level As Int32 = 2
        Dim dwEntriesRead As Int32
        Dim dwTotalEntries As Int32
        Dim dwResumeHandle As Int32 = 0
        Dim dwRetVal As Int32
        Dim shi1 As SHARE_INFO_2
        Dim nStructSize As Int32
        Dim bufPtr As System.IntPtr = IntPtr.Zero
        Dim i As Integer = 0
        Dim errorCode As Int32 = 0
        Dim shareList As List(Of String)
        Try
            If (context Is Nothing) Then

                dwRetVal = NetShareEnum(ServerName, level, bufPtr, MAX_PREFERRED_LENGTH, dwEntriesRead, dwTotalEntries, dwResumeHandle)

            Else
                ' Only the enumeration runs inside the Using block; the returned buffer is read
                ' after it ends.
                Using impersonator As New Impersonate(context.UserName, context.Password, context.Domain)
                    dwRetVal = NetShareEnum(ServerName, level, bufPtr, MAX_PREFERRED_LENGTH, dwEntriesRead, dwTotalEntries, dwResumeHandle)
                End Using 'impersonator disposed here.  
            End If


            If ((dwRetVal = NO_ERROR) OrElse (dwRetVal = ERROR_MORE_DATA)) Then
                Dim lpItem As System.IntPtr
                Dim type As Type
                Dim lpItem2 As Int64
                type = GetType(SHARE_INFO_2)
                nStructSize = Marshal.SizeOf(type)
                lpItem2 = bufPtr.ToInt64
                shareList = New List(Of String)
                While ((i < dwEntriesRead))
                    lpItem = New System.IntPtr(lpItem2)

                    shi1 = CType(Marshal.PtrToStructure(lpItem, type), SHARE_INFO_2)
                    If (path.StartsWith("\")) Then
                        If (shi1.shi2_type = 0 AndAlso String.Equals(String.Format("\\{0}\{1}", ServerName, shi1.shi2_netname), path, StringComparison.InvariantCultureIgnoreCase)) Then
                            shareName = shi1.shi2_netname
                            ' Returning from inside the Try still runs the Finally, so the buffer
                            ' is freed before the caller sees True.
                            Return True

                        End If
                    Else

                        If (shi1.shi2_type = 0 AndAlso String.Equals(shi1.shi2_path, path, StringComparison.InvariantCultureIgnoreCase)) Then
                            shareName = shi1.shi2_netname
                            Return True


                        End If


                    End If


                    i += 1
                    lpItem2 += nStructSize
                End While
            Else
                errorCode = dwRetVal
                Return False
            End If
        Catch ex As Exception
            errorCode = Err.Number
            Return False
        Finally

            If (System.IntPtr.Zero <> bufPtr) Then

                Network.NetApiBufferFree(bufPtr)


            End If

        End Try
        Return errorCode <> 0

    End Function

    ''' <summary>
    ''' Resolves sid on systemname with the two-call LookupAccountSid pattern: the first call, with
    ''' zero lengths, reports the sizes needed, the strings are padded to those sizes plus one, and
    ''' the second call fills them. username receives "domain\name", the bare name when the domain
    ''' is empty, or "Unknown Account" when both are empty. The function returns the domain buffer,
    ''' and on an exception username stays empty.
    ''' </summary>
    Public Function TranslateAccountSid(ByVal sid As System.Security.Principal.SecurityIdentifier, _
                         ByVal systemname As String, ByRef username As String, ByRef Type As String) As String


        ' Holds 101 bytes for GetBinaryForm to write the SID at offset 0; a SID longer than that
        ' makes GetBinaryForm throw, which the Catch absorbs.
        Dim SIDBytes(100) As Byte

        Dim cbUsername As Int32
        Dim cbDomainName As Int32
        Dim use As Int64
        Dim NRet As Int64
        Dim Domain_User_Name As String = "" ' Domain\User name

        Dim szName As String = String.Empty
        Dim szDomain As String = String.Empty
        cbUsername = 0
        cbDomainName = 0
        Try
            username = ""
            sid.GetBinaryForm(SIDBytes, 0) 'Get a byte array to store the SID

            NRet = LookupAccountSid(systemname, SIDBytes, szName, cbUsername, szDomain, cbDomainName, use)
            szName = StrDup(cbUsername + 1, " ") 'Allocate space.
            szDomain = StrDup(cbDomainName + 1, " ") 'Allocate space.
            NRet = LookupAccountSid(systemname, SIDBytes, szName, cbUsername, szDomain, cbDomainName, use) 'Get the info
            ' After the second call the counts hold the lengths written, so Substring cuts off the
            ' space padding; e.g. cbDomainName 0 and cbUsername 6 give "\" followed by the
            ' six-character name.
            Domain_User_Name = szDomain.Substring(0, cbDomainName) & "\" & szName.Substring(0, cbUsername)    'Convert to a string

            ' An empty domain leaves a leading backslash: "\name" becomes "name", and a lone "\"
            ' (both parts empty) becomes "", which leads to "Unknown Account".
            If Domain_User_Name.StartsWith("\") Then
                Domain_User_Name = Trim(Domain_User_Name.Replace("\", ""))
            End If

            If String.IsNullOrEmpty(Domain_User_Name) Then
                username = "Unknown Account"


            Else
                username = Domain_User_Name

            End If
            Return szDomain

        Catch ex As Exception
            Domain_User_Name = ""
            Return szDomain

        Finally

        End Try
    End Function

    ''' <summary>
    ''' Returns wki100_langroup from NetWkstaGetInfo level 100 for DCname, where Nothing queries the
    ''' local machine, and throws Win32Exception with the native code when the call fails. With
    ''' context, only the native call runs inside the Using block on Impersonate.
    ''' </summary>
    Public Function GetMachineNetBiosDomain(ByVal DCname As String, ByVal context As System.Net.NetworkCredential) As String

        'Make a call to the API funtion to get the info
        Dim pinfo As IntPtr = IntPtr.Zero
        Dim rCode As Int32 = -1
        If context Is Nothing Then

            rCode = NetWkstaGetInfo(DCname, 100, pinfo)
        Else

            Using impersonator As New Impersonate(context.UserName, context.Password, context.Domain)
                rCode = NetWkstaGetInfo(DCname, 100, pinfo)
            End Using


        End If
        'We will throw an exception if an error occurs
        If (rCode <> 0) Then

            ' Thrown before pinfo is read, so callers see a failure as an exception rather than as
            ' an empty name.
            Throw New Win32Exception(rCode)
        End If

        'Marshal the returned struct into the public class structure
        Dim info As WKSTA_INFO_100 = CType(Marshal.PtrToStructure(pinfo, GetType(WKSTA_INFO_100)), WKSTA_INFO_100)

        'Return the NetBios domain name
        GetMachineNetBiosDomain = info.wki100_langroup

        'Clean up
        NetApiBufferFree(pinfo)

    End Function
#End Region


End Class
