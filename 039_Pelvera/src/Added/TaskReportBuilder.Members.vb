' What 039's task report builder (ActivityLogExport.TaskReportBuilder) calls and no first-commit file declares: the
' reference column template's rows, read from part 035's reference templates as the reference settings dialog reads them
' (ReferenceSelection.TemplateCatalog).
Imports System.Data

Namespace AppHost

    Partial Public Class DataSourceHelper

        ''' <summary>The reference column template's (source, destination) rows; Nothing for a template that is not saved.</summary>
        Public Function GetMappings(ByVal templateName As String) As DataRow()
            Return New Pelvera.XPlica.DefaultReferenceMapping(False).Mappings(templateName)
        End Function

    End Class

End Namespace
