Namespace App.Logging

    ''' <summary>
    ''' Holds the log writer that the macro dialogs and wizard pages write to (LogManager.ActiveLogger).
    ''' </summary>
    Public NotInheritable Class LogManager

        Private Shared _activeLogger As ILogWriter

        Public Shared Property ActiveLogger() As ILogWriter
            Get
                Return _activeLogger
            End Get
            Set(ByVal value As ILogWriter)
                _activeLogger = value
            End Set
        End Property

    End Class

End Namespace
