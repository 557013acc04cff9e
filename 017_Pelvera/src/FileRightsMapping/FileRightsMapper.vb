' Expands the generic bits of a file access mask into the specific file rights they stand for.
' NormalizeRights ORs the output of MapGenericToFileRights back into the mask, then shifts away
' the high-order byte that holds the generic bits. Both methods are shared and keep no state.
Namespace FileRightsMapping
Public Class FileRightsMapper
    ''' <summary>
    ''' These generic bits sit in the top byte of the 32-bit mask, which NormalizeRights strips
    ''' after mapping.
    ''' </summary>
    Public Enum GenericRights As Integer
        'http://msdn.microsoft.com/en-us/library/aa382316.aspx
        GENERIC_READ = &H80000000
        GENERIC_WRITE = &H40000000
        GENERIC_EXECUTE = &H20000000
        GENERIC_ALL = &H10000000
    End Enum

    ''' <summary>
    ''' Each value equals what MapGenericToFileRights adds for the matching generic bit;
    ''' FILE_GENERIC_READ 0x120089 is ReadData 0x1, ReadExtendedAttributes 0x8, ReadAttributes 0x80,
    ''' ReadPermissions 0x20000 and Synchronize 0x100000.
    ''' </summary>
    Public Enum MappedGenericRights As Integer
        FILE_GENERIC_EXECUTE = &H1200A0
        FILE_GENERIC_READ = &H120089
        FILE_GENERIC_WRITE = &H120116
        FILE_GENERIC_ALL = &H1F01FF
    End Enum

    'http://blogs.msdn.com/b/johan/archive/2007/07/10/going-generic-permission-mapping-and-generic-rights-in-windows.aspx
    Public Shared Function MapGenericToFileRights(accessMask As System.Security.AccessControl.FileSystemRights) As System.Security.AccessControl.FileSystemRights
        ' Starts at zero and only gains bits, so non-generic input bits never reach the result,
        ' and a mask with no generic bits maps to zero.
        Dim convertedAccess As System.Security.AccessControl.FileSystemRights = 0
        'handle mapping from GENERIC_ rights to FILE_ rights
        If (accessMask And CType(GenericRights.GENERIC_EXECUTE, System.Security.AccessControl.FileSystemRights)) <> 0 Then
            convertedAccess = convertedAccess Or (System.Security.AccessControl.FileSystemRights.ExecuteFile Or
                                                  System.Security.AccessControl.FileSystemRights.ReadAttributes Or
                                                  System.Security.AccessControl.FileSystemRights.ReadPermissions Or
                                                  System.Security.AccessControl.FileSystemRights.Synchronize)
        End If
        ' The checks are independent, so several generic bits combine by OR, and shared rights
        ' such as Synchronize are set only once.
        If (accessMask And CType(GenericRights.GENERIC_READ, System.Security.AccessControl.FileSystemRights)) <> 0 Then
            convertedAccess = convertedAccess Or (System.Security.AccessControl.FileSystemRights.ReadData Or
                                                  System.Security.AccessControl.FileSystemRights.ReadExtendedAttributes Or
                                                  System.Security.AccessControl.FileSystemRights.ReadAttributes Or
                                                  System.Security.AccessControl.FileSystemRights.ReadPermissions Or
                                                  System.Security.AccessControl.FileSystemRights.Synchronize)
        End If
        If (accessMask And CType(GenericRights.GENERIC_WRITE, System.Security.AccessControl.FileSystemRights)) <> 0 Then
            convertedAccess = convertedAccess Or (System.Security.AccessControl.FileSystemRights.WriteData Or
                                                  System.Security.AccessControl.FileSystemRights.AppendData Or
                                                  System.Security.AccessControl.FileSystemRights.WriteExtendedAttributes Or
                                                  System.Security.AccessControl.FileSystemRights.WriteAttributes Or
                                                  System.Security.AccessControl.FileSystemRights.ReadPermissions Or
                                                  System.Security.AccessControl.FileSystemRights.Synchronize)
        End If
        ' FullControl covers every right the three branches above can add.
        If (accessMask And CType(GenericRights.GENERIC_ALL, System.Security.AccessControl.FileSystemRights)) <> 0 Then
            convertedAccess = convertedAccess Or System.Security.AccessControl.FileSystemRights.FullControl
        End If

        Return convertedAccess

    End Function


    ''' <summary>
    ''' Example: GENERIC_READ 0x80000000 becomes 0x80120089 after the OR, 0x12008900 after the left
    ''' shift, and 0x00120089 after the right shift.
    ''' </summary>
    Public Shared Function NormalizeRights(accessMask As System.Security.AccessControl.FileSystemRights) As System.Security.AccessControl.FileSystemRights
        'add the mapped bits to the access mask
        accessMask = accessMask Or MapGenericToFileRights(accessMask)

        'shift to remove the high order bits 
        accessMask = CType(CInt(accessMask) << 8, System.Security.AccessControl.FileSystemRights)
        ' The right shift on Integer is arithmetic, so it copies bit 23 into the top byte; that
        ' byte ends up zero only when bit 23 is clear.
        accessMask = CType(CInt(accessMask) >> 8, System.Security.AccessControl.FileSystemRights)

        Return accessMask

    End Function
End Class
End Namespace
