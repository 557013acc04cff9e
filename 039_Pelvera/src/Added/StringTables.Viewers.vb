' The activity viewers' and the task wizard's constants and texts of the application's text namespace (placeholders,
' each its own name).

Namespace Pelvera.XPlica.UIManagement

    ''' <summary>The constants table of the activity viewers and the task wizard's pages.</summary>
    Friend NotInheritable Class Constants
        Public Const [ColumnNameDefineFileIcon] As String = NameOf([ColumnNameDefineFileIcon])
        Public Const [ColumnNameDefinitionFileName] As String = NameOf([ColumnNameDefinitionFileName])
        Public Const [ColumnNameDestinationFileName] As String = NameOf([ColumnNameDestinationFileName])
        Public Const [ColumnNameDestinationTitle] As String = NameOf([ColumnNameDestinationTitle])
        Public Const [ColumnNameDetailsTitle] As String = NameOf([ColumnNameDetailsTitle])
        Public Const [ColumnNameItemTitle] As String = NameOf([ColumnNameItemTitle])
        Public Const [ColumnNameSourceTitle] As String = NameOf([ColumnNameSourceTitle])
        Public Const [ColumnNameStatusTitle] As String = NameOf([ColumnNameStatusTitle])
        Public Const [GetXPlicaRunTaskName] As String = NameOf([GetXPlicaRunTaskName])
        Public Const [ResourceManageString] As String = NameOf([ResourceManageString])
        Friend NotInheritable Class XPlicaResources
            Public Const [Caption_XPlica] As String = NameOf([Caption_XPlica])
        End Class
        Public Const [migrationSettingsFileName] As String = NameOf([migrationSettingsFileName])
        Public Const [processLogFileName] As String = NameOf([processLogFileName])
        Public Const [taskstatisticLogFileName] As String = NameOf([taskstatisticLogFileName])
    End Class

    ''' <summary>The number formats of the task validation viewer.</summary>
    Friend NotInheritable Class DateTimeUtility
        Public Const [DateDecimalValue] As String = NameOf([DateDecimalValue])
    End Class

End Namespace

Namespace Pelvera.Windows.Application.Text

    ''' <summary>Texts the task validation viewer reads under the application's text namespace.</summary>
    Friend Module ViewerTexts
        Friend ReadOnly Property [Yes]() As String
            Get
                Return NameOf([Yes])
            End Get
        End Property
        Friend ReadOnly Property [No]() As String
            Get
                Return NameOf([No])
            End Get
        End Property
        Friend ReadOnly Property [RightBracket]() As String
            Get
                Return NameOf([RightBracket])
            End Get
        End Property
        Friend ReadOnly Property [ResolutionTipsForNonExistentFileErrorMessageSuffix]() As String
            Get
                Return NameOf([ResolutionTipsForNonExistentFileErrorMessageSuffix])
            End Get
        End Property
    End Module

End Namespace

Namespace Pelvera.Windows.Application.Convertor

    ''' <summary>The conversions the task summary viewer calls under the application's converter namespace
    ''' (System.Convert's).</summary>
    Friend NotInheritable Class Convert
        Public Overloads Shared Function ToString(ByVal value As Object) As String
            Return System.Convert.ToString(value)
        End Function
    End Class

End Namespace
