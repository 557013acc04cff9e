' Outcome codes for creating a database: negative values are failures, zero means the database
' already existed, and one means it was created now.
Namespace Pelvera.XPlica
    ''' <summary>
    ''' The sign carries meaning, so a check such as result &lt; 0 catches both failure cases.
    ''' </summary>
    Public Enum CreateDBResult

        '*******************************************************************************************
        CouldNotConnect = -2

        '*******************************************************************************************
        CouldNotBeCreated = -1

        '*******************************************************************************************
        AlreadyExists = 0

        '*******************************************************************************************
        Created = 1

    End Enum
End Namespace
