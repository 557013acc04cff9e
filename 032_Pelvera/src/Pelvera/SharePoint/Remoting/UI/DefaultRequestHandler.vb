' Plain data classes shaped for XmlSerializer: a rule with display and internal text plus one
' nested sub-rule, a sub-rule whose field names, operator, value, type and relation all serialize
' as attributes, and a single field name and type pair. Each class has a public parameterless
' constructor, which XmlSerializer needs to rebuild objects, and a convenience constructor that
' fills the same fields. String members start as empty strings rather than Nothing, so
' XmlSerializer writes their attributes instead of leaving them out.
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.UI
    ''' <summary>
    ''' XmlType sets the schema type name and namespace for this class, so renaming the class leaves
    ''' the XML unchanged, but editing these arguments changes what serialized data must match.
    ''' </summary>
    <System.Xml.Serialization.XmlType("MetadataRule", Namespace:="http://schemas.pelvera.com/SPListX2007/rule/")> _
    Public Class ExportRules
        <System.Xml.Serialization.XmlAttribute()> _
        Public DisplayRule As String = ""
        <System.Xml.Serialization.XmlAttribute()> _
        Public InternalRule As String = ""
        ''' <summary>
        ''' Holds one sub-rule only, written as a child element. Neither constructor sets it, so it
        ''' stays Nothing and no element is written until a caller assigns one.
        ''' </summary>
        <System.Xml.Serialization.XmlElement()> _
        Public SubRules As MetadataSubRules

        Public Sub New()
            DisplayRule = ""
            InternalRule = ""
        End Sub

        Public Sub New(ByVal displayRuleText As String, ByVal internalRuleText As String)
            Me.DisplayRule = displayRuleText
            Me.InternalRule = internalRuleText
        End Sub
    End Class

    <System.Xml.Serialization.XmlType("MetadataSubRule", Namespace:="http://schemas.pelvera.com/SPListX2007/subrule/")> _
    Public Class MetadataSubRules
        <System.Xml.Serialization.XmlAttribute()> _
        Public DisplayName As String = ""
        <System.Xml.Serialization.XmlAttribute()> _
        Public InternalName As String = ""
        ''' <summary>
        ''' The brackets escape the VB keyword, and the member and its XML attribute are still named
        ''' Operator.
        ''' </summary>
        <System.Xml.Serialization.XmlAttribute()> _
        Public [Operator] As String = ""
        <System.Xml.Serialization.XmlAttribute()> _
        Public Value As String = ""
        <System.Xml.Serialization.XmlAttribute()> _
        Public Type As String = ""
        <System.Xml.Serialization.XmlAttribute()> _
        Public Relation As String = ""

        Public Sub New()
            DisplayName = ""
            InternalName = ""
            [Operator] = ""
            Value = ""
            Type = ""
            Relation = ""
        End Sub
        ''' <summary>
        ''' All six arguments are strings taken by position, so swapping two compiles without error
        ''' and stores the values in the wrong attributes.
        ''' </summary>
        Public Sub New(ByVal fieldDisplayName As String, ByVal fieldInternalName As String, ByVal ruleOperator As String, ByVal fieldValue As String, ByVal fieldType As String, ByVal relationalOperator As String)
            Me.DisplayName = fieldDisplayName
            Me.InternalName = fieldInternalName
            Me.Operator = ruleOperator
            Me.Value = fieldValue
            Me.Type = fieldType
            Me.Relation = relationalOperator
        End Sub
    End Class

    ''' <summary>
    ''' Despite its name, each instance holds only one display name and field type pair.
    ''' </summary>
    <System.Xml.Serialization.XmlType("FieldNameCollection", Namespace:="http://schemas.pelvera.com/SPListX2007/fieldnamecollection/")> _
    Public Class FieldNameCollection
        <System.Xml.Serialization.XmlAttribute()> _
        Public DisplayName As String = ""
        <System.Xml.Serialization.XmlAttribute()> _
        Public FieldType As String = ""

        Public Sub New()
            DisplayName = ""
            FieldType = ""
        End Sub

        Public Sub New(ByVal columnName As String, ByVal columnType As String)
            Me.DisplayName = columnName
            Me.FieldType = columnType
        End Sub

    End Class

    Public Class DefaultRequestHandler
    End Class
End Namespace
