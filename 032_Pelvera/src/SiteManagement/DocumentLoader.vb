' Loads an XML schema document for a list definition as soon as the loader is constructed, using
' the schema reader on the definition's session, and logs any failure's message instead of raising
' it.
Imports System.Data.OleDb


Imports System.Xml
Imports Pelvera.Windows.Application.Logging


Namespace SiteManagement
Public Class DocumentLoader

#Region "Declarations"
    Private listDefinition As ListDefinition = Nothing 'BO object'
    Private document As XmlDocument
#End Region


#Region "Constructor"

    Public Sub New(ByVal DbObj As ListDefinition)
        listDefinition = DbObj
        ' Runs after listDefinition is assigned, because LoadDocument reads through it.
        LoadDocument()
    End Sub

#End Region

#Region "Functions"


    Private Sub LoadDocument()
        Try

            document = listDefinition.Context.Session.SchemaReader.ReadSchema(listDefinition)
        Catch ex As Exception
            ' The exception is swallowed, so document stays Nothing after a failed read.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.LogSource(), Resources2.MessageStrings.LogTitle(), ex.Message)
        End Try
    End Sub

#End Region

End Class

End Namespace
