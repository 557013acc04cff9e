' Holds one managed property name and type pair, written by XmlSerializer as attributes.
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.UI
	<XmlType("ManagedPropeties")>
	Public Class ManagedProperties
		''' <summary>
		''' Needed by XmlSerializer; absent attributes leave empty strings rather than Nothing.
		''' </summary>
		Public Sub New()
			Me.PropertyName = ""
			Me.PropertyType = ""
		End Sub


		Public Sub New(ByVal propertyName As String, ByVal propertyType As String)
			Me.PropertyName = propertyName
			Me.PropertyType = propertyType
		End Sub
        <XmlAttribute()>
        Public PropertyName As String
        <XmlAttribute()>
        Public PropertyType As String
	End Class
End Namespace
