' Holds one field name and type pair, serialized by XmlSerializer as attributes.
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.UI
	<XmlType("FieldCollection")>
	Public Class FieldCollection
		''' <summary>
		''' Needed by XmlSerializer; empty strings remain if the XML lacks either attribute.
		''' </summary>
		Public Sub New()
			Me.FieldName = ""
			Me.FieldType = ""
		End Sub
		Public Sub New(ByVal propertyName As String, ByVal propertyType As String)
			Me.FieldName = propertyName
			Me.FieldType = propertyType
		End Sub
        <XmlAttribute()>
        Public FieldName As String
        <XmlAttribute()>
        Public FieldType As String
	End Class
End Namespace
