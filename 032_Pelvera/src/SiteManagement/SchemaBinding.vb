' Holds an XML schema element together with its target namespace and location string as three
' public fields.
Imports System.Xml

Namespace SiteManagement
Public Class SchemaBinding

    Public Schema As XmlElement
    Public TargetNamespace As String
    Public Location As String

    ''' <summary>
    ''' The parameterless constructor leaves all three fields Nothing until the caller assigns them.
    ''' </summary>
    Public Sub New()

    End Sub


    Public Sub New(_Schema As XmlElement, _TargetNamespace As String, _Location As String)
        Me.Schema = _Schema
        Me.TargetNamespace = _TargetNamespace
        Me.Location = _Location
    End Sub


End Class
End Namespace
