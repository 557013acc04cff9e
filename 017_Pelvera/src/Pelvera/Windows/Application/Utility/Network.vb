Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Pelvera.Windows.Application.Logging
Namespace Pelvera.Windows.Application.Utility
    ''' <summary>
    ''' Every public method catches its own exceptions and logs them. Callers get an empty list,
    ''' False, an empty string or an error code instead of an exception.
    ''' </summary>
    Public Class Network
        ''' <param name = "servername">server from which shares need to be listed</param>
        ''' <param name = "level">Determines the structure that the buffer will contain.</param>
        ''' <param name = "BufPtr">The address of a pointer in to which the network data is returned.</param>
        ''' <param name = "prefmaxbufferlen">Specifies the preferred maximum length, in bytes, of returned data.</param>
        ''' <param name = "entriesread">Contains a value that receives a count of the returned elements.
        ''' This will contain the actual number of elements written
        ''' if the call succeeds, or the number of available elements
        ''' if the supplied buffer was not large enough for the call
        ''' to succeed. If 234 is returned indicates that there is more data available and that more iterations of NetShareEnum are necessary to retrieve all the data.</param>
        ''' <param name = "totalentries">On return, it contains the total number of elements
        ''' that might have been enumerated from the current resume
        ''' position.</param>
        ''' <param name = "resume_handle"> On input, this contains either zero (0) to start a
        ''' new enumeration, or contains a resume handle to continue
        ''' an existing enumeration. On output, it indicates the
        ''' next resume handle to continue the enumeration if all
        ''' can not be enumerated.</param>
        ''' <returns>If the function succeeds then it will return a value 0.</returns>
        <DllImport("netapi32.dll", CharSet:=CharSet.Unicode)> _
        Private Shared Function NetShareEnum(<[In]> _
        <MarshalAs(UnmanagedType.LPWStr)> ByVal servername As String, ByVal level As Integer, ByRef BufPtr As IntPtr, ByVal prefmaxbufferlen As Integer, ByRef entriesread As Integer, ByRef totalentries As Integer, ByRef resume_handle As Integer) As Integer
        End Function
        <DllImport("netapi32.dll", CharSet:=CharSet.Unicode)> _
        Private Shared Function NetServerEnum(ByVal Servername As IntPtr, ByVal Level As Integer, ByRef bufptr As IntPtr, ByVal PrefMaxLen As Integer, ByRef entriesread As Integer, ByRef TotalEntries As Integer, ByVal serverType As Integer, ByVal Domain As IntPtr, ByVal ResumeHandle As IntPtr) As Integer
        End Function
        ''' <summary>
        ''' Structure to store Server information
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure SERVER_INFO_100
            ''' <summary>
            ''' The field order and types must match the native SERVER_INFO_100: a platform id
            ''' followed by a name pointer.
            ''' </summary>
            Public serverPlatformId As Integer
            <MarshalAs(UnmanagedType.LPWStr)> _
            Public serverName As String
        End Structure 'SERVER_INFO_100
        ''' <summary>
        ''' Structure to store Server information
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure SERVER_INFO_101
            Public sv101_platform_id As Integer
            <MarshalAs(UnmanagedType.LPWStr)> _
            Public sv101_name As String
            Public sv101_version_major As Integer
            Public sv101_version_minor As Integer
            Public sv101_Type As Integer
            <MarshalAs(UnmanagedType.LPWStr)> _
            Public sv101_commment As String
        End Structure 'SERVER_INFO_101
        ''' <summary>
        ''' platform_id
        ''' From version 500 of Windows NT, this function enumerates both APIs and BDCs.
        ''' </summary>
        Private Const SV_TYPE_SERVER As Integer = &H2
        ''' <summary>
        ''' This hex literal sets the sign bit, so the Integer is negative in VB. NetServerEnum
        ''' reads only the bit pattern.
        ''' </summary>
        Private Const SV_TYPE_DOMAIN_ENUM As Integer = &H80000000
        Private Const SV_TYPE_DOMAIN_CTRL As Integer = &H8
        Private Const SV_TYPE_DOMAIN_BAKCTRL As Integer = &H10
        ''' <summary>
        ''' Callers treat this code as success and read only the entries already returned.
        ''' </summary>
        Private Const ERROR_MORE_DATA As Integer = 234
        Private Const ERROR_SUCCESS As Integer = 0
        ''' <summary>
        ''' This will retrieve network information about share such as name, path, remark, etc from server.
        ''' </summary>
        ''' <param name = "ServerName">server name i.e machinename</param>
        ''' <param name = "ShareFolderType">ShareFolderType</param>
        ''' <returns>List(Of String), containing the names of shares</returns>
        Public Function GetSharesInServer(ByVal ServerName As String, ByVal ShareFolderType As ShareFolderType) As List(Of String)

            Dim UseLevel As Integer = 1
            'for share permissions use 502
            Dim PtrToInfo As IntPtr
            Dim shareInfo As IntPtr
            Dim ResumeHandle As Integer = 0
            Dim [Resume] As Integer = 0
            PtrToInfo = IntPtr.Zero
            Dim Entries As Integer, Entries2 As Integer = 0
            Dim SharesList As New List(Of String)()
            Dim rslt As Integer = 0
            Try
                ' -1 as the preferred length lets the API allocate a buffer large enough for all
                ' entries. A resume handle of 0 starts a new enumeration.
                rslt = NetShareEnum(ServerName, UseLevel, PtrToInfo, -1, Entries, Entries2, ResumeHandle)
                ' ERROR_MORE_DATA still returns a filled buffer. Only the Entries records in it
                ' are read, and no second call is made.
                If rslt = 0 OrElse rslt = ERROR_MORE_DATA Then
                    Dim psi As Type = GetType(SHARE_INFO_1)
                    ' Entries are packed back to back, and each record is SizeOf bytes apart. With
                    ' 4-byte pointers SHARE_INFO_1 is 12 bytes, so the fourth entry starts at the
                    ' base plus 36.
                    Dim size As Integer = Marshal.SizeOf(psi)
                    Dim USi As Integer = PtrToInfo.ToInt32()
                    SharesList = New List(Of String)()
                    ' [Resume] counts the records already read. It is not the API resume handle.
                    While [Resume] < Entries

                        shareInfo = New IntPtr(CInt(USi))
                        Dim rShare As SHARE_INFO_1 = DirectCast(Marshal.PtrToStructure(shareInfo, psi), SHARE_INFO_1)
                        ' These two filters add every share with no type check.
                        If ShareFolderType = ShareFolderType.SHARES_ALL Or ShareFolderType = ShareFolderType.SHARES_VISIBLE_HIDDEN_ADMIN_SPECIAL Then
                            SharesList.Add(rShare.netname)
                        ElseIf ShareFolderType = Network.ShareFolderType.SHARES_VISIBLE Or ShareFolderType = Network.ShareFolderType.SHARES_HIDDEN _
                            Or ShareFolderType = Network.ShareFolderType.SHARES_VISIBLE_HIDDEN Then
                            ' Type 0 is an ordinary disk share. The type does not tell visible
                            ' shares from hidden ones, so a trailing $ in the name marks a
                            ' hidden share.
                            If rShare.FShareType = 0 AndAlso (ShareFolderType = Network.ShareFolderType.SHARES_VISIBLE_HIDDEN _
                                OrElse rShare.netname.EndsWith("$") = (ShareFolderType = Network.ShareFolderType.SHARES_HIDDEN)) Then
                                SharesList.Add(rShare.netname)
                            End If
                            'Administration Share
                        ElseIf ShareFolderType = Network.ShareFolderType.SHARES_ADMIN And rShare.FShareType = &H80000000 Then
                            SharesList.Add(rShare.netname)
                            'Special Share 
                        ElseIf ShareFolderType = Network.ShareFolderType.SHARES_SPECIAL And rShare.FShareType = &H80000003 Then
                            SharesList.Add(rShare.netname)
                        ElseIf ShareFolderType = Network.ShareFolderType.SHARES_VISIBLE_HIDDEN_ADMIN And rShare.FShareType <> &H80000003 Then
                            SharesList.Add(rShare.netname)
                        End If
                        [Resume] += 1
                        USi += size
                    End While
                Else
                    'API call failed
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLGSI, My.Resources.EvvsLGSSGenericError, New System.ComponentModel.Win32Exception(rslt).Message)
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLGSI, Err.Number, ex.Message)
            Finally
                ' Need to call Windows to free the buffer
                If Not PtrToInfo = IntPtr.Zero Then
                    NetApiBufferFree(PtrToInfo.ToInt32())
                End If
            End Try
            ' On any failure the caller gets an empty list, never Nothing.
            Return SharesList
        End Function
        ''' <summary>
        ''' Returns the host name of the given path.
        ''' </summary>
        ''' <param name = "StrPath">UNC path or URI</param>
        ''' <returns>string containing name of the server</returns>
        Public Function GetServerName(ByVal StrPath As String) As String
            ' For a UNC path such as \\srv\share, Host is "srv". A relative or malformed path
            ' throws UriFormatException, which is not caught here.
            Dim MySourceURI As New Uri(StrPath)
            Return MySourceURI.Host
        End Function
        ''' <summary>
        ''' Structure to store share information.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure SHARE_INFO_1
            <MarshalAs(UnmanagedType.LPWStr)> _
            Public netname As String
            Public FShareType As Integer
            <MarshalAs(UnmanagedType.LPWStr)> _
            Public Remark As String
        End Structure

        <StructLayout(LayoutKind.Sequential)> _
        Private Structure SHARE_INFO_2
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
        ''' The security descriptor pointer points into the same NetShareGetInfo buffer. Read the
        ''' DACL and its ACEs before pBuffer is freed in the Finally.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure SHARE_INFO_502
            <MarshalAs(UnmanagedType.LPWStr)> _
            Public shi502_netname As String
            Public shi502_type As UInt32
            <MarshalAs(UnmanagedType.LPWStr)> _
            Public shi502_remark As String
            Public shi502_permissions As Int32
            Public shi502_max_uses As Int32
            Public shi502_current_uses As Int32
            <MarshalAs(UnmanagedType.LPWStr)> _
            Public shi502_path As String
            <MarshalAs(UnmanagedType.LPWStr)> _
            Public shi502_passwd As String
            Public shi502_reserved As Int32
            ' The following will point to a SECURITY_DESCRIPTOR, which is opaque
            ' to us; thus, we specify it as a pointer to void.
            Public shi502_security_descriptor As IntPtr
        End Structure
        ''' <summary>
        ''' Only GENERIC_ALL and GENERIC_CHANGE get their own permission text. Any other mask value,
        ''' read included, maps to the Case Else resource.
        ''' </summary>
        Private Enum ACCESS_MASK As UInt32
            GENERIC_ALL = &H1F01FFUI
            GENERIC_CHANGE = &H1301BFUI
            GENERIC_READ = &H1200A9UI
        End Enum
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure ACE_HEADER
            Public AceType As [Byte]
            Public AceFlags As [Byte]
            Public AceSize As Int16
        End Structure
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure ACCESS_ALLOWED_ACE
            Public Header As ACE_HEADER
            Public Mask As Int32
            Public SidStart As Int32
        End Structure
        ''' <summary>
        ''' The numbering starts at 1 so that AclSizeInformation is 2, matching the value the Win32
        ''' API expects.
        ''' </summary>
        Enum ACL_INFORMATION_CLASS
            AclRevisionInformation = 1
            AclSizeInformation
        End Enum 'ACL_INFORMATION_CLASS
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure ACL_SIZE_INFORMATION
            Public AceCount As UInt32
            Public AclBytesInUse As UInt32
            Public AclBytesFree As UInt32
        End Structure 'ACL_SIZE_INFORMATION
        ''' <summary>
        ''' Will share permissions for given share in specified server.
        ''' </summary>
        ''' <param name = "serverName">Server in which this share persist. Should be other than current machine.</param>
        ''' <param name = "shareName">Share name from which permissions has to be collected.</param>
        ''' <param name = "context">Windows credentials to impersonate.</param>
        ''' <param name = "PermissionsList">Containing the user or string usernames or groups as Key and permission as Value.</param>
        ''' <returns>If function will return failure, it will contain the failure message else it will be empty</returns>
        Public Function GetSharePermissions(ByVal serverName As String, ByVal shareName As String,
                                            ByVal context As System.Net.NetworkCredential,
                                            ByRef PermissionsList As Dictionary(Of String, String)) As String


            Dim SIDPtr As IntPtr
            Dim pBuffer As IntPtr
            Dim retVal As NET_API_STATUS

            Dim pShareInfo As New SHARE_INFO_502()
            pBuffer = IntPtr.Zero
            If context Is Nothing Then
                retVal = NetShareGetInfo(serverName, shareName, 502, pBuffer)
            Else
                ' Impersonation is needed only for the call. The Using block ends it before the
                ' buffer is parsed, so the ACL walk and SID translation run under the process
                ' identity.
                Using td As Impersonation = New Impersonation(context.UserName, context.Password, context.Domain)
                    retVal = NetShareGetInfo(serverName, shareName, 502, pBuffer)
                End Using
            End If
            Try
                ' Every exit below, including the early Returns inside the nested Catch blocks,
                ' passes through the Finally that frees pBuffer.
                If retVal = NET_API_STATUS.NERR_Success Then
                    pShareInfo = CType(Marshal.PtrToStructure(pBuffer, GetType(SHARE_INFO_502)), SHARE_INFO_502)
                    'Get the SecurityDesriptor information.
                    Dim pDacl As IntPtr = IntPtr.Zero
                    Dim AcePtr As IntPtr
                    Dim isDaclDefaulted, isDaclPresent As Boolean
                    Try
                        ' pDacl points into the share buffer and is valid only until
                        ' NetApiBufferFree.
                        GetSecurityDescriptorDacl(pShareInfo.shi502_security_descriptor, isDaclPresent, pDacl, isDaclDefaulted)
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLSNa, My.Resources.EvvsLGSIWhileChk, ex.Message)
                        Return ex.Message
                    End Try
                    ' When no DACL is present, the method logs the condition and returns an empty
                    ' string without adding any entries.
                    If isDaclPresent Then
                        Dim DACLSizeInformation As New ACL_SIZE_INFORMATION()
                        ' AceCount is UInt32, so AceCount - 1 widens to Long. With 0 entries the
                        ' bound is -1 and the loop body never runs, leaving PermissionsList
                        ' unchanged.
                        Dim ACLEntryCount As Integer
                        Try
                            'Retrieves the size of the DACL Entries that is defined in the SecurityDescriptor
                            GetAclInformation(pDacl, DACLSizeInformation, CUInt(Marshal.SizeOf(GetType(ACL_SIZE_INFORMATION))), ACL_INFORMATION_CLASS.AclSizeInformation)
                        Catch ex As Exception
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLSNa, My.Resources.EvvsLSNSize, ex.Message)
                            Return ex.Message
                        End Try
                        'Loop through the ACLs to get the Access List Entries(ACEs)
                        For ACLEntryCount = 0 To DACLSizeInformation.AceCount - 1
                            'Retrieves information on the assigned share permissions.
                            retVal = CType(GetAce(pDacl, ACLEntryCount, AcePtr), NET_API_STATUS)
                            Dim pAllowedAccessEntry As New ACCESS_ALLOWED_ACE()
                            pAllowedAccessEntry = CType(Marshal.PtrToStructure(AcePtr, GetType(ACCESS_ALLOWED_ACE)), ACCESS_ALLOWED_ACE)
                            Dim SIDEntryPtr As IntPtr
                            ' The SID is variable length and continues past the end of
                            ' ACCESS_ALLOWED_ACE, so its address is computed from the ACE pointer
                            ' plus the field offset instead of being read from the marshaled copy.
                            ' OffsetOf throws ArgumentException if the resource string names no
                            ' field of ACCESS_ALLOWED_ACE.
                            SIDEntryPtr = CType(CLng(AcePtr) + CLng(Marshal.OffsetOf(GetType(ACCESS_ALLOWED_ACE), My.Resources.EvvsOSi)), IntPtr)
                            'Get length of the SID
                            Dim SIDLength As Integer = Integer.Parse(CStr(GetLengthSid(SIDEntryPtr)))
                            ' The array holds exactly the SID length. A SID is 8 bytes plus 4 per
                            ' sub-authority, so one with 5 sub-authorities is 28 bytes.
                            Dim SIDbytes() As Byte = New [Byte](SIDLength - 1) {}
                            'Copy the SID into a managed memory object
                            Marshal.Copy(SIDEntryPtr, SIDbytes, 0, SIDLength)
                            ' If conversion fails, this ACE adds nothing.
                            If ConvertSidToStringSid(SIDbytes, SIDPtr) Then
                                Dim SIDString As String = Marshal.PtrToStringAuto(SIDPtr)
                                LocalFree(SIDPtr)
                                SIDPtr = IntPtr.Zero
                                'this will retrieve the sid in string format.
                                ConvertSidToStringSid(SIDbytes, SIDPtr)
                                LocalFree(SIDPtr)
                                SIDPtr = IntPtr.Zero
                                'Converts the SID to Account.
                                Dim sid As New System.Security.Principal.SecurityIdentifier(SIDString)
                                Dim Type As String = "", UserName As String = ""
                                Dim IsTranslated As String = TranslateAccountSid(sid, serverName, Type, UserName)
                                Dim permission As String = String.Empty
                                ' The mask is compared for exact equality, so an ACE whose mask
                                ' adds or lacks any bit falls to Case Else. For example,
                                ' GENERIC_ALL is &H1F01FF (2032127).
                                Select Case Integer.Parse(pAllowedAccessEntry.Mask.ToString())
                                    Case CInt(ACCESS_MASK.GENERIC_ALL)
                                        permission = My.Resources.GENERIC_ALL
                                    Case CInt(ACCESS_MASK.GENERIC_CHANGE)
                                        permission = My.Resources.ChangeReadPermission
                                    Case Else
                                        permission = My.Resources.EnumShareNone
                                End Select
                                ' AceType is a Byte, so ToString gives its decimal text, for
                                ' example "0". Only ACEs whose type text matches the resource
                                ' string add an entry.
                                If String.Equals(pAllowedAccessEntry.Header.AceType.ToString(), My.Resources.EsePCllasdl, StringComparison.InvariantCultureIgnoreCase) Then
                                    ' Dictionary.Add throws ArgumentException on a duplicate key.
                                    ' Keys are lowercased and trimmed, so "Admins" and "admins "
                                    ' collide. The outer Catch logs it and the method returns an
                                    ' empty string, keeping the entries added before the
                                    ' duplicate.
                                    PermissionsList.Add(Type.ToLower().Trim(), permission)
                                End If
                            End If
                        Next
                    Else
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLSNa, My.Resources.EvvsLGSIEmptyObjPer)
                        'DaclPresent flag is set to false
                        'Dacl is null which grants full access to everyone
                    End If

                ElseIf retVal = NET_API_STATUS.ERROR_ACCESS_DENIED Then
                    ' Each listed error code maps to its own message resource. The Finally still
                    ' frees the buffer. Codes that are not listed fall through, and the method
                    ' returns an empty string, the same as success.
                    Return My.Resources.EvvsLSNAccesDenCA
                ElseIf retVal = NET_API_STATUS.ERROR_INVALID_LEVEL Then
                    Return My.Resources.EvvsLSNInvLev
                ElseIf retVal = NET_API_STATUS.ERROR_INVALID_PARAMETER Then
                    Return My.Resources.EvvsLSNInvPar
                ElseIf retVal = NET_API_STATUS.ERROR_INVALID_NAME Then
                    Return My.Resources.EvvsLSNInvClie
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLSNa, ex.Message)
            Finally
                ' Need to call Windows to free the buffer
                If Not pBuffer = IntPtr.Zero Then
                    NetApiBufferFree(pBuffer.ToInt32())
                End If
            End Try
            Return ""
        End Function
        ''' <summary>
        ''' Translates the given SID into an account name on the given computer.
        ''' </summary>
        ''' <param name="sid">SID to translate.</param>
        ''' <param name="ComputerName">Computer on which the SID is looked up.</param>
        ''' <param name="UserName">Receives the account name as domain\user.</param>
        ''' <param name="Type">Type of the account.</param>
        ''' <returns>The domain name buffer filled by the lookup.</returns>
        Public Function TranslateAccountSid(ByVal sid As System.Security.Principal.SecurityIdentifier, ByVal ComputerName As String, ByRef UserName As String, ByRef Type As String) As String
            Dim use As Long
            ' 101 bytes covers the largest possible SID, which is 68 bytes.
            Dim SIDBuffer() As Byte = New Byte(100) {}
            Dim cbDomainName As Integer
            Dim result As Long
            Dim accountName As String = ""
            result = 0
            Dim domainName As String = String.Empty
            Dim cbAccount As Integer = 0
            cbDomainName = 0
            Try
                UserName = String.Empty
                sid.GetBinaryForm(SIDBuffer, 0)
                ' The first call passes zero lengths so that it fails and reports the required
                ' buffer sizes in cbAccount and cbDomainName. The second call uses those sizes.
                result = LookupAccountSid(ComputerName, SIDBuffer, UserName, cbAccount, domainName, cbDomainName, use)
                ' Each buffer is one character longer than the size the sizing call reported.
                UserName = StrDup(cbAccount + 1, My.Resources.AccountNameFiller)
                domainName = StrDup(cbDomainName + 1, My.Resources.AccountNameFiller)
                result = LookupAccountSid(ComputerName, SIDBuffer, UserName, cbAccount, domainName, cbDomainName, use)
                ' The Substring lengths come from the second call. If a length exceeds the string,
                ' Substring throws and the Catch logs it.
                accountName = domainName.Substring(0, cbDomainName) & My.Resources.EvvIsSPBS & UserName.Substring(0, cbAccount)
                ' Replace removes every occurrence of the separator, not just the leading one.
                If accountName.StartsWith(My.Resources.EvvIsSPBS) Then
                    accountName = Trim(accountName.Replace(My.Resources.EvvIsSPBS, ""))
                End If
                ' An empty name becomes the AccountNotFound resource text instead of an empty
                ' string.
                If String.IsNullOrEmpty(accountName) Then
                    UserName = My.Resources.AccountNotFound
                Else
                    UserName = accountName
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLSTranslateSid, Err.Number, ex.Message)
                accountName = ""
            End Try
            ' The domain buffer is returned even after an exception, holding whatever value it had
            ' reached.
            Return domainName
        End Function
        ''' <summary>
        ''' Represent network resource to be connected
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Class NETRESOURCE

            ''' <summary>
            ''' This is a class, not a structure, so passing it ByVal marshals a pointer as
            ''' WNetUseConnection requires. The field order must stay four Integers followed by four
            ''' strings.
            ''' </summary>
            Public Scope As Integer = 0
            Public Type As Integer = 0
            Public DisplayType As Integer = 0
            Public Usage As Integer = 0
            Public LocalName As String = ""
            Public RemoteName As String = ""
            Public Comment As String = ""
            Public Provider As String = ""
        End Class
        ''' <summary>
        ''' Represent network resource(machine) to which windows execution context as whole
        ''' </summary>
        <DllImport("Mpr.dll")> _
        Private Shared Function WNetUseConnection(ByVal hwndOwner As IntPtr, ByVal lpNetResource As NETRESOURCE, ByVal lpPassword As String, ByVal lpUserID As String, ByVal dwFlags As Integer, ByVal lpAccessName As String, _
            ByVal lpBufferSize As String, ByVal lpResult As String) As NET_API_STATUS
        End Function

        Private Const RESOURCE_CONNECTED As Integer = &H1

        Private Const RESOURCE_GLOBALNET As Integer = &H2

        Private Const RESOURCE_REMEMBERED As Integer = &H3
        Private Const RESOURCETYPE_ANY As Integer = &H0

        Private Const RESOURCETYPE_DISK As Integer = &H1

        Private Const RESOURCETYPE_PRINT As Integer = &H2
        Private Const RESOURCEDISPLAYTYPE_GENERIC As Integer = &H0

        Private Const RESOURCEDISPLAYTYPE_DOMAIN As Integer = &H1

        Private Const RESOURCEDISPLAYTYPE_SERVER As Integer = &H2

        Private Const RESOURCEDISPLAYTYPE_SHARE As Integer = &H3

        Private Const RESOURCEDISPLAYTYPE_FILE As Integer = &H4

        Private Const RESOURCEDISPLAYTYPE_GROUP As Integer = &H5
        Private Const RESOURCEUSAGE_CONNECTABLE As Integer = &H1

        Private Const RESOURCEUSAGE_CONTAINER As Integer = &H2
        Private Const CONNECT_INTERACTIVE As Integer = &H8

        Private Const CONNECT_PROMPT As Integer = &H10

        Private Const CONNECT_REDIRECT As Integer = &H80

        Private Const CONNECT_UPDATE_PROFILE As Integer = &H1

        Private Const CONNECT_COMMANDLINE As Integer = &H800

        Private Const CONNECT_CMD_SAVECRED As Integer = &H1000
        Private Const CONNECT_LOCALDRIVE As Integer = &H100
        ''' <summary>
        ''' Represents network resources and their current connection status
        ''' </summary>
        Public Enum NET_API_STATUS As Integer
            ''' <summary>
            ''' The function completed successfully.
            ''' </summary>
            NERR_Success = 0
            ''' <summary>
            ''' Access denied error. The user does not have access to the requested information.
            ''' </summary>
            ERROR_ACCESS_DENIED = 5
            ''' <summary>
            ''' Invalid parameter error. One of the parameter values is not valid.
            ''' </summary>
            ERROR_INVALID_PARAMETER = 87
            ''' <summary>
            ''' Invalid name error. The share name is not valid.
            ''' </summary>
            ERROR_INVALID_NAME = 123
            ''' <summary>
            ''' Invalid level error. The system call level is not correct.
            ''' </summary>
            ERROR_INVALID_LEVEL = 124
            ''' <summary>
            ''' The share name is not valid.
            ''' </summary>
            NERR_UnknownDevDir = 2116
            ''' <summary>
            ''' The operation is invalid on a redirected resource.
            ''' </summary>
            NERR_RedirectedPath = 2117
            ''' <summary>
            ''' A mapping between the share name and the sharing junction that it is supposed to reference already exist.
            ''' </summary>
            NERR_DuplicateShare = 2118
            ''' <summary>
            ''' The API return buffer is too small.
            ''' </summary>
            NERR_BufTooSmall = 2123

            ''' <summary>
            ''' The WNet functions are declared to return this enum, so their error codes share it.
            ''' Win32Exception turns any of these values into a message.
            ''' </summary>
            ERROR_ALREADY_ASSIGNED = 85
            ERROR_BAD_DEVICE = 1200
            ERROR_BAD_NET_NAME = 67
            ERROR_BAD_PROVIDER = 1204
            ERROR_CANCELLED = 1223
            ERROR_EXTENDED_ERROR = 1208
            ERROR_INVALID_ADDRESS = 487
            ERROR_INVALID_PASSWORD = 1216
            ERROR_MORE_DATA = 234
            ERROR_NO_MORE_ITEMS = 259
            ERROR_NO_NET_OR_BAD_PATH = 1203
            ERROR_NO_NETWORK = 1222
            ERROR_BAD_PROFILE = 1206
            ERROR_CANNOT_OPEN_PROFILE = 1205
            ERROR_DEVICE_IN_USE = 2404
            ERROR_NOT_CONNECTED = 2250
            ERROR_OPEN_FILES = 2401
        End Enum

        <Flags()> _
        Public Enum DSGETDCNAME_FLAGS As UInt32
            ' Force the DC location code to rediscover the domain name.
            DS_FORCE_REDISCOVERY = 1
            ' Return a Directory Service DC that is running the Active Directory Service.
            DS_DIRECTORY_SERVICE_REQUIRED = 16
            ' Return a Directory Service DC that is running Active Directory Service, but do not require it.
            DS_DIRECTORY_SERVICE_PREFERRED = 32
            ' Return a DC that is hosting a global catalog.
            DS_GC_SERVER_REQUIRED = 64
            ' Return the DC that is hosting the Primary Domain Controller (PDC) emulator operations master role.
            DS_PDC_REQUIRED = 128
            ' This function does not query the domain controller information from Active Directory but discovers the information from Netlogon and Domain Name System (DNS).
            DS_BACKGROUND_ONLY = 256
            ' DC's IP and computer account name. Return only a DC that has an IP address in the DC cache.
            DS_IP_REQUIRED = 512
            ' Apply only to Windows 2000 or later operating systems. Return only a DC that is running the Key Distribution Center (KDC) service.
            DS_KDC_REQUIRED = 1024
            ' Apply only to Windows 2000 or later operating systems. Return only a DC that is running the Windows Time service.
            DS_TIMESERV_REQUIRED = 2048
            ' Return only a DC that provides writable Lightweight Directory Access Protocol (LDAP) services.
            DS_WRITABLE_REQUIRED = 4096
            ' Force the location code to always attempt to find a defined Windows Time server.
            DS_GOOD_TIMESERV_PREFERRED = 8192
            ' Always avoid returning the DC that is operating locally on the target computer.
            DS_AVOID_SELF = 16384
            ' Return only a DC that can be contacted by using the LDAP protocol data gram (UDP) protocol.
            DS_ONLY_LDAP_NEEDED = 32768
            ' Return upper-case domain name if domain name was passed as a NetBIOS name (IsFlatName). Return lower-case domain name if domain name was passed as a DnsName (IsDnsName).
            DS_IS_FLAT_NAME = 65536
            ' Return Dns Domain name or Dns Forest name.
            DS_IS_DNS_NAME = 131072
            ' Return DNS name of the returned domain controller in DomainControllerName rather than the usual NetBIOS UNC.
            DS_RETURN_DNS_NAME = &H40000000UI
            ' Return NetBIOS name of the returned domain controller in DomainControllerName rather than the default DNS name. This is the default behavior.
            DS_RETURN_FLAT_NAME = &H80000000UI
        End Enum

        <DllImport("netapi32.dll", CharSet:=CharSet.Unicode)> _
        Private Shared Function NetApiBufferFree(ByRef BufPtr As IntPtr) As Long
        End Function

        <DllImport("netapi32.dll", CharSet:=CharSet.Unicode)> _
        Private Shared Function NetApiBufferFree(ByVal lpBuffer As Int32) As Int32
        End Function

        <DllImport("Mpr.dll")> _
        Private Shared Function WNetCancelConnection2(ByVal lpName As String, ByVal dwFlags As Integer, ByVal fForce As Boolean) As NET_API_STATUS
        End Function

        ''' <summary>
        ''' The API allocates bufptr. The caller must release it with NetApiBufferFree.
        ''' </summary>
        <DllImport("netapi32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
        Private Shared Function NetShareGetInfo(<[In]> <MarshalAs(UnmanagedType.LPWStr)> ByVal servername As String, _
                                                <[In]> <MarshalAs(UnmanagedType.LPWStr)> ByVal netName As String, _
                                                ByVal level As UInteger, _
                                                <Out()> ByRef bufptr As IntPtr) As NET_API_STATUS

        End Function
        ''' <summary>
        ''' This function retrieves a pointer to the discretionary access control list (DACL) in the specified security descriptor.
        ''' </summary>
        <DllImport("advapi32.dll")> _
        Private Shared Function GetSecurityDescriptorDacl(ByVal pSecurityDescriptor As IntPtr, ByRef daclPresent As Boolean, ByRef pDacl As IntPtr, ByRef daclDefaulted As Boolean) As Boolean
        End Function
        ''' <summary>
        ''' This function obtains an ACE from an ACL.
        ''' </summary>
        ''' <param name="aclPtr">Pointer to an ACL that contains the ACE to obtain.</param>
        ''' <param name="aceIndex">The zero-based index of the ACE to be obtained. </param>
        ''' <param name="acePtr">If the function succeeds, it points to the requested access control entry (ACE).</param>
        ''' <returns>If the function succeeds, the return value is a nonzero value.</returns>
        <DllImport("advapi32.dll")> _
        Private Shared Function GetAce(ByVal aclPtr As IntPtr, ByVal aceIndex As Integer, ByRef acePtr As IntPtr) As Integer
        End Function
        ''' <summary>
        ''' This function calculates and returns the length, in bytes, of a valid security identifier (SID)
        ''' </summary>
        ''' <param name="pSID">Pointer to the SID structure to be checked.</param>
        ''' <returns>If the SID structure is valid, the return value is the length, in bytes, of the SID.</returns>
        <DllImport("advapi32.dll")> _
        Private Shared Function GetLengthSid(ByVal pSID As IntPtr) As Integer
        End Function

        ''' <summary>
        ''' Retrieves information about the specified access control list (ACL).
        ''' </summary>
        ''' <param name="pAcl">Pointer to an ACL</param>
        ''' <param name="pAclInformation">Pointer to an application-defined buffer into which the requested information is placed.</param>
        ''' <param name="nAclInformationLength">Specifies the ACL information requested.nd represent the length, of the information returned</param>
        ''' <param name="dwAclInformationClass">Specifies the structure ACL_INFORMATION_CLASS on which to provide.</param>
        <DllImport("advapi32.dll")> _
        Private Shared Function GetAclInformation(ByVal pAcl As IntPtr, ByRef pAclInformation As ACL_SIZE_INFORMATION, ByVal nAclInformationLength As UInteger, ByVal dwAclInformationClass As ACL_INFORMATION_CLASS) As Integer
        End Function
        ''' <summary>
        ''' The ConvertSidToStringSid function converts a security identifier (SID) to a string format suitable for display, storage, or transmission.
        ''' </summary>
        ''' <param name="pSID">A pointer to the SID to be converted.</param>
        ''' <param name="ptrSid">A pointer to a variable that receives the converted string.</param>
        ''' <returns>True if success</returns>
        <DllImport("advapi32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
        Private Shared Function ConvertSidToStringSid( _
   ByVal pSID() As [Byte], ByRef ptrSid As IntPtr) As Boolean
        End Function

        <DllImport("kernel32.dll")> _
        Private Shared Function LocalFree(ByVal hMem As IntPtr) As IntPtr
        End Function

        <DllImport("advapi32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)> _
        Private Shared Function LookupAccountSid(ByVal systemName As String, ByVal psid() As [Byte], ByVal accountName As String, ByRef cbAccount As Integer, ByVal domainName As String, ByRef cbDomainName As Integer, ByRef use As Integer) As Boolean
        End Function

        ''' <summary>
        ''' CharSet.Auto resolves to the Unicode entry point on Windows NT-family systems, which
        ''' matches the Unicode DOMAIN_CONTROLLER_INFO layout.
        ''' </summary>
        <DllImport("Netapi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
        Private Shared Function DsGetDcName(
               <MarshalAs(UnmanagedType.LPTStr)> ComputerName As String,
               <MarshalAs(UnmanagedType.LPTStr)> DomainName As String,
               <[In]> DomainGuid As Integer,
               <MarshalAs(UnmanagedType.LPTStr)> SiteName As String,
               <MarshalAs(UnmanagedType.U4)> flags As DSGETDCNAME_FLAGS,
                 ByRef pDOMAIN_CONTROLLER_INFO As IntPtr) As Integer
        End Function

        ''' <summary>
        ''' DomainGuid is a 16-byte value stored inline. The field order must match the native
        ''' structure exactly.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
        Private Structure DOMAIN_CONTROLLER_INFO
            <MarshalAs(UnmanagedType.LPTStr)>
            Dim DomainControllerName As String
            <MarshalAs(UnmanagedType.LPTStr)>
            Dim DomainControllerAddress As String
            Dim DomainControllerAddressType As UInt32
            Dim DomainGuid As Guid
            <MarshalAs(UnmanagedType.LPTStr)>
            Dim DomainName As String
            <MarshalAs(UnmanagedType.LPTStr)>
            Dim DnsForestName As String
            Dim Flags As UInt32
            <MarshalAs(UnmanagedType.LPTStr)>
            Dim DcSiteName As String
            <MarshalAs(UnmanagedType.LPTStr)>
            Dim ClientSiteName As String
        End Structure

        ''' <summary>
        ''' Values 5 to 7 are combined filters and are handled only in GetSharesInServer.
        ''' </summary>
        Public Enum ShareFolderType
            SHARES_ALL = 0
            SHARES_VISIBLE = 1
            SHARES_HIDDEN = 2
            SHARES_ADMIN = 3
            SHARES_SPECIAL = 4
            SHARES_VISIBLE_HIDDEN = 5
            SHARES_VISIBLE_HIDDEN_ADMIN = 6
            SHARES_VISIBLE_HIDDEN_ADMIN_SPECIAL = 7
            ' 027's SourceBrowserForm lists a server's disk shares so (the visible ones, as 005's ShareDisk).
            Disk = SHARES_VISIBLE
            ' 027's SelectItemsDialog lists a server's file shares so (the visible disk shares).
            File = SHARES_VISIBLE
            ' 027's ImportForm lists a server's disk shares so (the visible ones).
            DiskShare = SHARES_VISIBLE
            ' 027's ActivityDialogs/MigrationForm lists a server's file-system shares so (the visible ones).
            FileSystem = SHARES_VISIBLE
        End Enum
        ''' <summary>
        ''' This will return list of domains available in the network.
        ''' </summary>
        ''' <returns>List(Of String) containing all the domain name(s)</returns>
        Public Function GetDomains() As List(Of String)
            Dim iReturnEntries As Integer = -1
            ' This value is passed as the level argument and selects the SERVER_INFO_100 layout.
            Dim iBuffer As Integer = 100
            Dim iEntriesRead As Integer
            Dim iTotalEntries As Integer
            Dim ptrServerInfo As IntPtr
            Dim srvInfo As SERVER_INFO_100
            Dim i As Integer
            Dim rslt As Integer
            Dim ptrDomainNames As IntPtr
            Dim domains As New List(Of String)()

            Try
                ptrDomainNames = New IntPtr()
                ' SV_TYPE_DOMAIN_ENUM makes the call list domains instead of servers. The zero
                ' server pointer targets the local computer.
                rslt = NetServerEnum(IntPtr.Zero, iBuffer, ptrDomainNames, iReturnEntries, iEntriesRead, iTotalEntries, SV_TYPE_DOMAIN_ENUM, IntPtr.Zero, System.IntPtr.Zero)

                If rslt = 0 OrElse rslt = ERROR_MORE_DATA Then
                    Try
                        ptrServerInfo = ptrDomainNames
                        ' With 0 entries read, the loop does not run and the list stays empty.
                        For i = 0 To iEntriesRead - 1
                            srvInfo = CType(Marshal.PtrToStructure(ptrServerInfo, GetType(SERVER_INFO_100)), SERVER_INFO_100)
                            domains.Add(srvInfo.serverName)
                            ' The stride is the size of SERVER_INFO_100: 8 bytes with 4-byte
                            ' pointers.
                            ptrServerInfo = CType(CInt(ptrServerInfo) + Marshal.SizeOf(srvInfo), IntPtr)
                        Next i
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLSDom, Err.Number, ex.Message)

                    End Try
                End If

            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLSDom, My.Resources.EvvsLGSSGenericError, Err.Number, ex.Message)

            Finally
                ' Need to call Windows to free the buffer
                If Not ptrDomainNames = IntPtr.Zero Then
                    NetApiBufferFree(ptrDomainNames.ToInt32())
                End If
            End Try
            Return domains
        End Function
        ''' <summary>
        ''' This will return list of servers available in the given domain.
        ''' </summary>
        ''' <param name = "DomainName">DomainName for which servers has to be collected</param>
        ''' <returns>List(Of String) containing list of servers</returns>
        Public Function GetServersInDomain(ByVal DomainName As String) As List(Of String)
            ' The result is discarded. Failures are logged inside EnumServers, and the caller gets
            ' whatever list was filled.
            Dim ZeroUShort As Integer = 0

            Dim servers As New List(Of String)()
            Try
                ZeroUShort = EnumServers(DomainName, SV_TYPE_SERVER, servers)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsFGetServ, Err.Number, ex.Message)
            End Try
            Return servers
        End Function

        ''' <summary>
        ''' This will actually pull server list available in given domain.
        ''' </summary>
        ''' <param name = "DomainName">Domain for which server has to be collected</param>
        ''' <param name="ServerType">ServerType</param>
        ''' <param name="ServersList">reference object of type list, servers has to be added to this collection</param>
        ''' <returns>0 in case of success else API encountered error.</returns>
        Private Function EnumServers(ByVal DomainName As String, ByVal ServerType As Integer, ByRef ServersList As List(Of String)) As Integer
            Dim iReturnEntries As Integer = -1
            Dim iBuffer As Integer = 101
            Dim iTotalEntries As Integer
            Dim ptrServerInfo As IntPtr
            Dim srvInfo As SERVER_INFO_101
            Dim i As Integer
            ' LevSec is never assigned, so it stays IntPtr.Zero and the enumeration runs against
            ' the local computer.
            Dim LevSec As IntPtr
            Dim iCount As Integer
            Dim RetVal As Integer
            Dim pBuffer As IntPtr
            Dim pDomain As IntPtr = IntPtr.Zero
            ptrServerInfo = IntPtr.Zero
            Try
                pBuffer = IntPtr.Zero

                ' A Nothing DomainName gives a zero pointer, which makes NetServerEnum use the
                ' primary domain.
                pDomain = System.Runtime.InteropServices.Marshal.StringToHGlobalAuto(DomainName)
                RetVal = NetServerEnum(LevSec, iBuffer, pBuffer, iReturnEntries, iCount, iTotalEntries, ServerType, pDomain, IntPtr.Zero)
                If RetVal = 0 OrElse RetVal = ERROR_MORE_DATA Then

                    Try
                        ptrServerInfo = pBuffer
                        For i = 0 To iCount - 1
                            srvInfo = CType(Marshal.PtrToStructure(ptrServerInfo, GetType(SERVER_INFO_101)), SERVER_INFO_101)
                            ServersList.Add(srvInfo.sv101_name)
                            ptrServerInfo = CType(CInt(ptrServerInfo) + Marshal.SizeOf(srvInfo), IntPtr)
                        Next i
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLSEnumSer, Err.Number, ex.Message)
                    End Try

                Else
                    'API call failed
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLSEnumSer, My.Resources.EvvsLGSSGenericError, New System.ComponentModel.Win32Exception(RetVal).Message)
                End If

            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLSEnumSer, Err.Number, ex.Message)

            Finally
                ' Need to call Windows to free the buffer
                If Not pBuffer = IntPtr.Zero Then
                    NetApiBufferFree(pBuffer.ToInt32())
                End If
                System.Runtime.InteropServices.Marshal.FreeHGlobal(pDomain)
            End Try
            ' The raw API code is returned. 234 means a partial list was still added to
            ' ServersList.
            Return RetVal
        End Function
        ''' <summary>
        ''' This will return list of server(domain controllers) available in the given domain.
        ''' </summary>
        ''' <param name = "DomainName">DomainName for which server(domain controllers) has to be collected</param>
        ''' <param name = "ServersList">reference object of type list, servers(domain controllers) has to be added to this collection</param>
        ''' <returns>-1 in case success else API encountered error.</returns>
        Public Function GetDomainControllersInDomain(ByVal DomainName As String, ByRef ServersList As List(Of String)) As Integer
            ' -1 means success. Any nonzero API code replaces it, including 234, which arrives
            ' together with a partial list.
            Dim ZeroUShort As Integer = -1
            Try
                ' Combining the two bits (&H18) lists both primary and backup domain controllers.
                Dim Rslt As Integer = EnumServers(DomainName, SV_TYPE_DOMAIN_CTRL Or SV_TYPE_DOMAIN_BAKCTRL, ServersList)
                If Not Rslt = 0 Then
                    ' Network API failed
                    ZeroUShort = Rslt
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLSEnumDCS, Err.Number, ex.Message)

            End Try
            Return ZeroUShort
        End Function
        ''' <summary>
        ''' Establishes a connection to a network resource.
        ''' </summary>
        ''' <param name = "remoteUNC">Represents a Universal Naming Convention (UNC) path to a network resource</param>
        ''' <param name = "username">username with which you want to create connection</param>
        ''' <param name = "password">password corresponds to username</param>
        ''' <param name = "errorMessage">this will contain failure message, if API fails.</param>
        ''' <param name="promptUser">true if you require the API to prompt user for wrong password</param>
        ''' <returns>true if process succeeds else false</returns>
        Public Shared Function CreateLoginSession(ByVal remoteUNC As String, ByVal username As String, ByVal password As String, ByRef errorMessage As String, Optional ByVal promptUser As Boolean = False) As Boolean
            ' The first attempt passes no user or password, so it uses the credentials already in
            ' effect. If it succeeds, username and password are ignored.
            Try
                Dim rslt As NET_API_STATUS = NET_API_STATUS.NERR_Success
                Dim nr As NETRESOURCE = New NETRESOURCE()
                errorMessage = String.Empty
                ' Type 0 is RESOURCETYPE_ANY.
                nr.Type = 0
                nr.RemoteName = remoteUNC
                ' create the connection
                rslt = WNetUseConnection(IntPtr.Zero, nr, Nothing, Nothing, 0, Nothing, Nothing, Nothing)
                If rslt = NET_API_STATUS.NERR_Success Then
                    Return True
                    ' If error: some other user has already established a connection
                Else
                    ' With promptUser set, the combined flags value &H18 allows the system to show
                    ' a credentials dialog.
                    If promptUser Then
                        ' NOTE: This can be done on WIN2000 & above, and will cause a dialog box if the password is incorrect
                        rslt = WNetUseConnection(IntPtr.Zero, nr, password, username, CONNECT_INTERACTIVE Or CONNECT_PROMPT, Nothing, Nothing, Nothing)
                    Else
                        rslt = WNetUseConnection(IntPtr.Zero, nr, password, username, 0, Nothing, Nothing, Nothing)
                    End If
                    If rslt = NET_API_STATUS.NERR_Success Then
                        Return True
                    End If
                    ' errorMessage reflects only the second, credentialed attempt.
                    errorMessage = New Win32Exception(rslt).Message
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsNetWork, My.Resources.EvvsLGSSGenericError, errorMessage)
                    Return False
                End If
            Catch ex As Exception
                errorMessage = ex.Message
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsNetWork, ex.Message)
                Return False
            Finally
            End Try
        End Function
        ''' <summary>
        ''' Cancels an existing connection to a network resource and remembers the user name and the password for the connection
        ''' </summary>
        ''' <param name = "remoteUNC">represents a Universal Naming Convention (UNC) path to a
        ''' network resource.</param>
        ''' <returns>true - connection successfully disconnected;
        ''' false - If the connection is open, another user is using it, or it's destination has changed to the default network.</returns>
        Public Shared Function DisconnectSession(ByVal remoteUNC As String) As Boolean
            Try
                ' fForce False makes the call fail, for example with ERROR_OPEN_FILES, while files
                ' are open on the connection. CONNECT_UPDATE_PROFILE also drops a persistent
                ' connection from the user profile.
                Dim rslt As NET_API_STATUS = WNetCancelConnection2(remoteUNC, CONNECT_UPDATE_PROFILE, False)
                If rslt = NET_API_STATUS.NERR_Success Then
                    Return True
                End If
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLDisCo, My.Resources.EvvsLGSSGenericError, New Win32Exception(rslt).Message)
                Return False
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvsLDisCo, ex.Message)
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Will check whether the path is already shared or not.
        ''' </summary>
        ''' <param name = "ServerName">Name of the server on which to execute this method.</param>
        ''' <param name = "path">path which need to verify whether it is shared or not.</param>
        ''' <param name = "context">credentials of type NetWorkCredential</param>
        ''' <param name = "shareName">Name of the share already exists for the given path</param>
        ''' <returns>True if already shared, false if path is not shared.</returns>
        Public Function IsShareExists(ByVal ServerName As String, ByVal path As String, ByVal context As System.Net.NetworkCredential, ByRef shareName As String) As Boolean

            ' Level 2 returns the local path of each share, and it requires administrative rights
            ' on the target server.
            Dim UseLevel As Integer = 2
            Dim PtrToInfo As IntPtr
            Dim rslt As Integer
            Dim Status As Integer = 0
            Dim [Resume] As Integer = 0
            PtrToInfo = IntPtr.Zero
            Dim Entries As Integer, Entries2 As Integer = 0
            Dim SharesList As List(Of String)
            Dim [Shared] As Boolean = False
            Try
                If context Is Nothing Then
                    ' ERROR_MORE_DATA is accepted below, and only the first batch of shares is
                    ' searched.
                    rslt = NetShareEnum(ServerName, UseLevel, PtrToInfo, -1, Entries, Entries2, Nothing)
                Else
                    Using td As Impersonation = New Impersonation(context.UserName, context.Password, context.Domain)
                        rslt = NetShareEnum(ServerName, UseLevel, PtrToInfo, -1, Entries, Entries2, Nothing)
                    End Using
                End If
                If rslt = 0 OrElse rslt = ERROR_MORE_DATA Then

                    Dim psi As Type = GetType(SHARE_INFO_2)
                    Dim size As Integer = Marshal.SizeOf(psi)
                    Dim USi As Integer = PtrToInfo.ToInt32()
                    SharesList = New List(Of String)()
                    While [Resume] < Entries
                        Dim shareInfo As IntPtr = New IntPtr(CInt(USi))
                        Dim rShare As SHARE_INFO_2 = DirectCast(Marshal.PtrToStructure(shareInfo, psi), SHARE_INFO_2)
                        ' A path that starts with the resource prefix is matched against a
                        ' formatted server and share prefix. Any other path is compared with the
                        ' share's local path.
                        If path.StartsWith(My.Resources.EvvIsSPBS) Then
                            ' Only type 0 disk shares can match, so administrative shares are
                            ' never reported.
                            If rShare.shi2_type = 0 AndAlso path.StartsWith(String.Format(My.Resources.EvvIsSPFSFS, ServerName, rShare.shi2_netname), StringComparison.InvariantCultureIgnoreCase) Then
                                ' The loop keeps scanning after a match. When several shares
                                ' match, shareName holds the last one.
                                shareName = rShare.shi2_netname
                                [Shared] = True
                            End If
                        Else

                            ' This is a whole-string, case-insensitive comparison, so paths that
                            ' differ only by a trailing separator do not match.
                            If rShare.shi2_type = 0 AndAlso String.Equals(rShare.shi2_path, path, StringComparison.InvariantCultureIgnoreCase) Then
                                shareName = rShare.shi2_netname
                                [Shared] = True
                            End If
                        End If
                        [Resume] += 1
                        USi += size
                    End While
                Else
                    Status = rslt
                    ' Returning inside Try still runs the Finally, so the buffer is freed.
                    Return False
                End If
            Catch ex As Exception
                ' An exception returns False, the same result as "not shared".
                Status = Err.Number

                Return False

            Finally
                If Not PtrToInfo = IntPtr.Zero Then
                    NetApiBufferFree(PtrToInfo.ToInt32())
                End If
            End Try
            Return [Shared]
        End Function

        Public Function GetDCNameFromDomain(ByVal domainName As String, ByRef errorMessage As String) As String
            Dim [structure] As DOMAIN_CONTROLLER_INFO
            Dim dcName As String = String.Empty
            Dim flatname As String
            Dim DCINFO As IntPtr = IntPtr.Zero
            flatname = String.Empty
            Try
                Dim CODE As Int32
                ' The flags ask for the DNS form of the controller name, a directory-service
                ' controller and one with a known IP address.
                CODE = DsGetDcName("", domainName, 0, "", DSGETDCNAME_FLAGS.DS_RETURN_DNS_NAME Or
                                                           DSGETDCNAME_FLAGS.DS_DIRECTORY_SERVICE_REQUIRED Or
                                                           DSGETDCNAME_FLAGS.DS_IP_REQUIRED, DCINFO)
                If 0 = CODE Then 'success
                    [structure] = DirectCast(Marshal.PtrToStructure(DCINFO,
                                                                  GetType(DOMAIN_CONTROLLER_INFO)), DOMAIN_CONTROLLER_INFO)
                    flatname = [structure].DomainName
                    ' Replace removes every occurrence of the domain name. For
                    ' "\\dc1.corp.example" with DomainName "corp.example", the result is "\\dc1.",
                    ' which the trims below can reduce to "dc1".
                    dcName = [structure].DomainControllerName.Replace(flatname, "")

                    If dcName.Trim().StartsWith(My.Resources.EvvG9EF) Then ' check for dns name if server is in root domain
                        dcName = dcName.Trim().TrimStart(New Char() {"\"c})
                    End If
                    If dcName.Trim().EndsWith(My.Resources.EvvXNRD) Then
                        dcName = dcName.Trim().TrimEnd(New Char() {"."c})
                    End If
                Else
                    ' errorMessage is set only on an API failure. After an exception it keeps the
                    ' caller's value.
                    errorMessage = New Win32Exception(CODE).Message
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvF7r, domainName, errorMessage)
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.EvvCLID, My.Resources.EvvF7w, domainName, ex.Message)
            Finally
                NetApiBufferFree(DCINFO.ToInt32())
            End Try
            ' An empty string means no controller name was found.
            Return dcName
        End Function

    End Class
End Namespace
