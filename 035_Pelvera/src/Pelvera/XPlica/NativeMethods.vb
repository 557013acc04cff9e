Imports System.Runtime.InteropServices
Imports System.Text

Namespace Pelvera.XPlica
    ''' <summary>
    ''' Windows account functions that <see cref="ServerRegistry"/> calls (advapi32, kernel32).
    ''' </summary>
    Friend Module NativeMethods

        Friend Enum SID_NAME_USE
            SidTypeUser = 1
            SidTypeGroup
            SidTypeDomain
            SidTypeAlias
            SidTypeWellKnownGroup
            SidTypeDeletedAccount
            SidTypeInvalid
            SidTypeUnknown
            SidTypeComputer
        End Enum

        <DllImport("advapi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
        Friend Function ConvertSidToStringSid(ByVal sid As Byte(), ByRef stringSid As IntPtr) As Boolean
        End Function

        <DllImport("advapi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
        Friend Function LookupAccountName(ByVal systemName As String, ByVal accountName As String, ByVal sid As Byte(), ByRef sidSize As UInteger, ByVal referencedDomainName As StringBuilder, ByRef domainNameSize As UInteger, ByRef use As SID_NAME_USE) As Boolean
        End Function

        <DllImport("kernel32.dll")>
        Friend Function LocalFree(ByVal memory As IntPtr) As IntPtr
        End Function

    End Module
End Namespace
