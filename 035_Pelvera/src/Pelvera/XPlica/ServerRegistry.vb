Imports System
Imports System.Data
Imports Microsoft.Win32

Imports Pelvera.Application.Exceptions
Imports Pelvera.Application.Logging
Imports Pelvera.Application.Data

Namespace Pelvera.XPlica
  ''' <summary>
  ''' Compares the current user's Windows SID with the FullControlSID value stored under the
  ''' SharePoint registry key.
  ''' </summary>
  Public Class ServerRegistry

    ''' <summary>
    ''' Returns True only when the user's own SID string exactly equals the stored SID. Group
    ''' membership is not consulted.
    ''' </summary>
    Public Shared Function DoesUserHaveFullControl() As Boolean
      '-----------------------------------------------------------------------------------------------------------------
      'Version history
      '-----------------------------------------------------------------------------------------------------------------
      '
      '3.0.0	    13    23/10/2003	    Create 2.0 version
      '
      '-----------------------------------------------------------------------------------------------------------------
      Dim Result As Boolean
      Dim HKLM As RegistryKey
      Dim FullControlSIDInBytes As Byte()
      Dim FullControlSIDPtr As IntPtr
      Dim UserSidPtr As IntPtr
      Dim UserSid As Byte()
      Dim UserSidStringValue As String
      Dim sizeOfSid As UInt32
      Dim sizeOfDomainName As UInt32
      Dim peUse As SID_NAME_USE
      Dim domainName As System.Text.StringBuilder
      Dim fullUserName As String
      Dim windowsIdentity As System.Security.Principal.WindowsIdentity
      Dim sharePointAdminGrpSID As String

      Result = False
      sharePointAdminGrpSID = String.Empty

      'Get sid for Share point Admin group
      Try
        'It is not supported in language pack purpose,because the groupname will dispaly based on Language pack. 
        'Administrators (English),Administrateurs(French) for France languae pack etc.
        'So instead using groupname,we ll use Windows SID to check the Windows Permission.
        HKLM = Registry.LocalMachine.OpenSubKey("SOFTWARE\MICROSOFT\SHAREPOINT PORTAL SERVER")
        ' Any failure reading the key or value is logged and leaves sharePointAdminGrpSID empty.
        FullControlSIDInBytes = HKLM.GetValue("FullControlSID")
        ConvertSidToStringSid(FullControlSIDInBytes, FullControlSIDPtr)
        sharePointAdminGrpSID = Runtime.InteropServices.Marshal.PtrToStringAuto(FullControlSIDPtr)
        ' ConvertSidToStringSid allocates the string with LocalAlloc, so it is released with
        ' LocalFree once copied into a managed string.
        LocalFree(FullControlSIDPtr)
        FullControlSIDPtr = IntPtr.Zero
        FullControlSIDInBytes = Nothing
      Catch e As Exception
        ErrorLogger.ActiveErrorLogWriter.WriteToLog("ServerRegistry", "DoesUserHaveFullControl-Registry Reading", e)
      Finally
        If HKLM IsNot Nothing Then
          HKLM.Close()
          HKLM = Nothing
        End If
      End Try

      UserSidStringValue = String.Empty
      sizeOfSid = Nothing
      'It is not supported in language pack purpose,because the domain name will dispaly based on Language pack. 
      'And we are not using domain name in main related job.So it doesn't matter.
      peUse = Nothing
      domainName = New Text.StringBuilder()
      sizeOfDomainName = Convert.ToUInt32(domainName.Capacity)
      Try
        'Get Windows SID for the current user
        windowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent()
        fullUserName = windowsIdentity.Name.ToString()
        ' This first call has no buffer and fails, but it reports the SID and domain sizes that
        ' the second call needs.
        LookupAccountName(Nothing, fullUserName, UserSid, sizeOfSid, domainName, sizeOfDomainName, peUse)
        ' New Byte(n) gives n + 1 bytes, e.g. 29 for a 28-byte SID. The extra byte is unused.
        UserSid = New Byte(Convert.ToInt32(sizeOfSid)) {}
        domainName.EnsureCapacity(Convert.ToInt32(sizeOfDomainName))
        If LookupAccountName(Nothing, fullUserName, UserSid, sizeOfSid, domainName, sizeOfDomainName, peUse) = True Then
          'Convert the SID(byte value) to a printable string.
          ConvertSidToStringSid(UserSid, UserSidPtr)
          UserSidStringValue = Runtime.InteropServices.Marshal.PtrToStringAuto(UserSidPtr)
          LocalFree(UserSidPtr)
          UserSidPtr = IntPtr.Zero
          UserSid = Nothing
        End If
      Catch e As Exception
        ErrorLogger.ActiveErrorLogWriter.WriteToLog("ServerRegistry", "DoesUserHaveFullControl-LookupAccountName", e)
      End Try

      'Check the current user group and the Share Point Admin group 
      Result = (Not String.IsNullOrEmpty(sharePointAdminGrpSID) AndAlso sharePointAdminGrpSID = UserSidStringValue)
      Return Result
    End Function

  End Class
End Namespace
