' Holds one rule condition of six string attributes for XmlSerializer: names, operator, value,
' type and relation.
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.UI
	<XmlType("SubRules")> _
	Public Class SubRules
		''' <summary>
		''' Empty strings make every attribute present when serialized, even if never set.
		''' </summary>
		Public Sub New()
			Me.DisplayName = ""
			Me.InternalName = ""
			Me.RuleOperator = ""
			Me.Value = ""
			Me.Relation = ""
			Me.type = ""
		End Sub

		''' <summary>
		''' Note the order: type is the fifth argument and relation the sixth, unlike the field
		''' order below.
		''' </summary>
		Public Sub New(ByVal displayName As String, ByVal internalName As String, ByVal ruleOperator As String, ByVal value As String, ByVal type As String, ByVal relation As String)
			Me.DisplayName = displayName
			Me.InternalName = internalName
			Me.RuleOperator = ruleOperator
			Me.Value = value
			Me.type = type
			Me.Relation = relation
		End Sub
        <XmlAttribute()> _
        Public DisplayName As String
        <XmlAttribute()> _
        Public InternalName As String
        <XmlAttribute()> _
        Public RuleOperator As String
        <XmlAttribute()> _
        Public Value As String
        <XmlAttribute()> _
        Public type As String
        <XmlAttribute()> _
        Public Relation As String
	End Class
End Namespace
