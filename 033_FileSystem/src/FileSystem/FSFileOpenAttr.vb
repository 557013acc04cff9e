Namespace FileSystem
''' <summary>
''' This class represents the Type values that are accepted by the property described in  the class <see cref="FSFile"/>.
''' </summary>
Public Class FSFileOpenAttr
    ''' <summary>
    ''' This enumeration constants represent the possible values for the Type parameter of Open methods.
    ''' </summary>
    Public Enum [Type]
        ''' <summary>
        ''' These are OLE STGM bits, combined with Or; Direct, Read and FailIfThere are all zero, so
        ''' a zero value converts back to any of those names.
        ''' </summary>
        Direct = 0
        Transacted = &H10000
        Simple = &H8000000
        Read = 0
        Write = 1
        ReadWrite = 2
        ShareDenyNone = &H40
        ShareDenyRead = &H30
        ShareDenyWrite = &H20
        ShareExclusive = &H10
        Priority = &H40000
        DeleteOnRelease = &H4000000
        NoScratch = &H100000
        Create = &H1000
        Convert = &H20000
        FailIfThere = &H0
        NoSnapshot = &H200000
        DirectSWMR = &H400000
    End Enum

    ''' <summary>
    ''' These are the STGFMT values passed to StgOpenStorageEx.
    ''' </summary>
    Public Enum Format
        STORAGE = 0
        FILE = 3
        ANY = 4
        DOCFILE = 5
    End Enum
End Class
End Namespace
