' The navigator that the list exporter's wizard pages read their task from (the pages cast their
' Navigator to it), written from those pages; the export task navigators hold the task.
Imports Pelvera.SPListX.Exporting.Model

Namespace ActivityReports

    ''' <summary>The wizard navigator whose pages all edit one task's settings.</summary>
    Public Interface ExportNavigator
        Property TaskSettings As TaskSettings
        ''' <summary>The connected source web (the site page hands it on when it saves).</summary>
        Property Web As SiteWebContext
        ''' <summary>The credential the connected web was reached with.</summary>
        ReadOnly Property Credential As System.Net.ICredentials
    End Interface

End Namespace
