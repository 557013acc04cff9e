' Pairs display and internal rule strings with one nested SubRules element for XmlSerializer.
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.UI
	<XmlType("Rules")> _
	Public Class Rules
		Public Sub New()
			Me.DisplayRule = ""
			Me.InternalRule = ""
		End Sub

        Public Sub New(ByVal displayRule As String, ByVal internalRule As String)
			Me.DisplayRule = displayRule
			Me.InternalRule = internalRule
		End Sub
        <XmlAttribute()> _
        Public DisplayRule As String
        <XmlAttribute()> _
        Public InternalRule As String
		''' <summary>
		''' Neither constructor sets this, so it stays Nothing and is omitted unless assigned.
		''' </summary>
		<XmlElement> _
		Public subRules As SubRules
	End Class
End Namespace
