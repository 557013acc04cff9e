Namespace My
    ''' <summary>
    ''' String table My.ErrorMessages: the first commit calls it but does not hold it. Each member is a
    ''' placeholder that returns its own name.
    ''' </summary>
    Friend NotInheritable Class ErrorMessages

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property defaultNamePrefix() As String
            Get
                Return NameOf(defaultNamePrefix)
            End Get
        End Property

        Friend Shared ReadOnly Property duplicateColumnNamingConventionContext() As String
            Get
                Return NameOf(duplicateColumnNamingConventionContext)
            End Get
        End Property

        Friend Shared ReadOnly Property errCodeDeserialize() As String
            Get
                Return NameOf(errCodeDeserialize)
            End Get
        End Property

        Friend Shared ReadOnly Property errCodeGetCSVFileLinesCountPath() As String
            Get
                Return NameOf(errCodeGetCSVFileLinesCountPath)
            End Get
        End Property

        Friend Shared ReadOnly Property errCodeGetCSVMetadataTablePath() As String
            Get
                Return NameOf(errCodeGetCSVMetadataTablePath)
            End Get
        End Property

        Friend Shared ReadOnly Property errCodeGetDelimitedFileLines() As String
            Get
                Return NameOf(errCodeGetDelimitedFileLines)
            End Get
        End Property

        Friend Shared ReadOnly Property errCodeGetEntityValues() As String
            Get
                Return NameOf(errCodeGetEntityValues)
            End Get
        End Property

        Friend Shared ReadOnly Property errCodeGetXmlNode() As String
            Get
                Return NameOf(errCodeGetXmlNode)
            End Get
        End Property

        Friend Shared ReadOnly Property errCodeSerialize() As String
            Get
                Return NameOf(errCodeSerialize)
            End Get
        End Property

        Friend Shared ReadOnly Property errNameDatabaseUtilityModule() As String
            Get
                Return NameOf(errNameDatabaseUtilityModule)
            End Get
        End Property

        Friend Shared ReadOnly Property errNameFileLine() As String
            Get
                Return NameOf(errNameFileLine)
            End Get
        End Property

        Friend Shared ReadOnly Property errNameXmlSerializationManager() As String
            Get
                Return NameOf(errNameXmlSerializationManager)
            End Get
        End Property

        Friend Shared ReadOnly Property msgGetCSVFileLinesCount() As String
            Get
                Return NameOf(msgGetCSVFileLinesCount)
            End Get
        End Property

        Friend Shared ReadOnly Property msgGetCSVMetadataTable() As String
            Get
                Return NameOf(msgGetCSVMetadataTable)
            End Get
        End Property

        Friend Shared ReadOnly Property sqlMappingSchema() As String
            Get
                Return NameOf(sqlMappingSchema)
            End Get
        End Property

        Friend Shared ReadOnly Property xsQuery() As String
            Get
                Return NameOf(xsQuery)
            End Get
        End Property
    End Class
End Namespace
