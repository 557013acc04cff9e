' Defines data holders for SharePoint list properties and for filter rules over fields.
' PropertyInfo carries a property's display name, internal name, type text and source, and is
' written as XML attributes under the element name PropertyInfo. RuleInfo records one rule, and
' its full constructor copies the same values into a SubRuleInfo that travels with it as a nested
' record. ToString returns the display text on both PropertyInfo and RuleInfo, so printing or
' listing an instance shows that text.
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.UI
    ''' <summary>
    ''' Class to store the Property information of a SharePoint List
    ''' </summary>
    ''' <remarks>For the definition of the fields, please refer to Microsoft's 
    ''' SPBuiltInFieldType class</remarks>
    <XmlType("PropertyInfo")> _
    Public Class PropertyInfo

        ''' <summary>
        ''' Name of the property displayed in UI
        ''' </summary>
        <XmlAttribute()> _
        Public PropertyDisplayName As String

        ''' <summary>
        ''' Internal name of the property
        ''' </summary>
        <XmlAttribute()> _
        Public PropertyInternalName As String

        ''' <summary>
        ''' FieldType - SPBuiltInFieldType
        ''' </summary>
        <XmlAttribute()> _
        Public PropertyType As String

        ''' <summary>
        ''' Value comes from System Fields/Custom Fields/Document properties
        ''' </summary>
        <XmlAttribute()> _
        Public PropertyFrom As PropertyComeFrom = PropertyComeFrom.SharePointSystemFields

        ''' <summary>
        ''' Assign to default values
        ''' </summary>
        Public Sub New()
            ' Starting from empty strings instead of Nothing means a serialized instance carries
            ' every attribute, because XmlSerializer leaves out attributes whose value is Nothing.
            PropertyDisplayName = String.Empty
            PropertyInternalName = String.Empty
            PropertyType = String.Empty

            PropertyFrom = PropertyComeFrom.SharePointSystemFields
        End Sub

        ''' <summary>
        ''' Assign to input values
        ''' </summary>
        Public Sub New(ByVal propertyDisplayName As String, ByVal propertyInternalName As String, ByVal propertyType As String, ByVal propertyComeFrom As PropertyComeFrom)
            ' Me is required here because VB names are case-insensitive, so each parameter hides
            ' the field of the same name.
            Me.PropertyDisplayName = propertyDisplayName
            Me.PropertyInternalName = propertyInternalName
            Me.PropertyType = propertyType
            Me.PropertyFrom = propertyComeFrom
        End Sub

        ''' <summary>
        ''' Returns the string representation of propertyDisplayName
        ''' </summary>
        Public Overrides Function ToString() As String
            ' Returns Nothing if the second constructor was given Nothing for the display name.
            Return PropertyDisplayName
        End Function

    End Class

    ''' <summary>
    ''' Holds one rule, with its display and internal text plus the operator, value, type, relation
    ''' and field name it applies to.
    ''' </summary>
    Public Class RuleInfo

        Public DisplayRule As String
        Public InternalRule As String
        Public RuleOperator As String
        Public FieldValue As String
        Public FieldType As String
        Public Relation As String
        Public FieldName As String
        Public SubRule As SubRuleInfo = Nothing


        ''' <summary>
        ''' Sets only the two names; every other field stays Nothing, including SubRule.
        ''' </summary>
        Public Sub New(ByVal displayName As String, ByVal PropertyName As String)
            DisplayRule = displayName
            InternalRule = PropertyName
        End Sub

        Public Sub New(ByVal displayName As String, ByVal internalName As String, ByVal ruleOperator As String, ByVal fieldValue As String, ByVal fieldName As String, ByVal fieldType As String, ByVal relationalOperator As String)
            DisplayRule = displayName
            InternalRule = internalName
            Me.RuleOperator = ruleOperator
            Me.FieldValue = fieldValue
            Me.FieldType = fieldType
            Relation = relationalOperator
            Me.FieldName = fieldName
            ' Positions line up with the SubRuleInfo constructor, which takes type before
            ' relation. The field name is not passed on, and Relation already holds
            ' relationalOperator at this point.
            SubRule = New SubRuleInfo(displayName, internalName, ruleOperator, fieldValue, fieldType, Relation)
        End Sub

        Public Overrides Function ToString() As String
            Return DisplayRule
        End Function

    End Class

    ''' <summary>
    ''' Repeats a rule's values under shorter names, without the field name.
    ''' </summary>
    Public Class SubRuleInfo

        Public DisplayName As String
        Public InternalName As String
        Public RuleOperator As String
        Public Value As String
        ''' <summary>
        ''' Brackets are needed because Type is a reserved word in VB.
        ''' </summary>
        Public [Type] As String
        Public Relation As String

        Public Sub New(ByVal displayName As String, ByVal internalName As String, ByVal ruleOperator As String, ByVal fieldValue As String, ByVal fieldType As String, ByVal relationalOperator As String)
            Me.DisplayName = displayName
            Me.InternalName = internalName
            Me.RuleOperator = ruleOperator
            Value = fieldValue
            Me.[Type] = fieldType
            Relation = relationalOperator
        End Sub

    End Class


End Namespace
