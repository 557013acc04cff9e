#Region "Imports."


#End Region

Namespace Pelvera.SharePoint.Remoting

    Public Class ExternalDetails

#Region "Declarations"

        Public EntityName As String = String.Empty
        Public EntityNamespace As String = String.Empty
        Public SystemInsance As String = String.Empty
        ''' <summary>
        ''' Unlike the string fields this starts as Nothing, so check it before reading its length.
        ''' </summary>
        Public SecondaryFields As String()

#End Region ' End of Declarations.

#Region "Constructors"

        Public Sub New()
        End Sub ' End of Constructors.

        ''' <summary>
        ''' Stores the array reference as given, so later changes to the caller's array show here.
        ''' </summary>
        Public Sub New(entityName As String, entityNamespace As String, systemInstance As String, secondaryFields As String())
            Me.EntityName = entityName
            Me.EntityNamespace = entityNamespace
            Me.SystemInsance = systemInstance
            Me.SecondaryFields = secondaryFields
        End Sub ' End of Constructors.

#End Region ' End of Constructors.

    End Class ' End of Class.

End Namespace ' End of Namespace.
