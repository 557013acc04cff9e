' Data holders for a filter-building dialog. RuleInfo1 keeps a rule's display and internal names,
' operator, value, field type and relation, and its six-argument constructor also copies these
' into a SubRuleInfo. FieldInfo pairs a field name with a category and a numeric flag.
' RuleInformation groups the input controls of one rule row with a count, and it only stores
' references that the caller assigns.
Namespace Pelvera.Dockit.UIManagement.Dialogs
    Public Class RuleInfo1
        Public DisplayRule As String
        Public InternalRule As String
        Public RuleOperator As String
        Public FieldValue As String
        Public FieldType As String
        Public Relation As String
        Public SubRule As SubRuleInfo = Nothing
        ''' <summary>
        ''' This constructor leaves the operator, value, type and relation fields Nothing and
        ''' SubRule stays Nothing, so code that reads SubRule must check for Nothing.
        ''' </summary>
        Public Sub New(displayName As String, internalName As String)
            DisplayRule = displayName
            InternalRule = internalName
        End Sub
        Public Sub New(displayName As String, internalName As String, ruleOperator As String, fieldValue As String, fieldType As String, relationalOperator As String)
            DisplayRule = displayName
            InternalRule = internalName
            Me.RuleOperator = ruleOperator
            Me.FieldValue = fieldValue
            Me.FieldType = fieldType
            ' Relation must be set before the next line, because SubRuleInfo is built from the
            ' field Relation and would otherwise get Nothing.
            Relation = relationalOperator
            SubRule = New SubRuleInfo(displayName, internalName, ruleOperator, fieldValue, fieldType, Relation)
        End Sub
        ''' <summary>
        ''' Returning only DisplayRule lets a list control that shows its items through ToString
        ''' list the rule by its display name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DisplayRule
        End Function
    End Class
    ''' <summary>
    ''' Holds the same six values as a full RuleInfo1 under different field names, such as Value and
    ''' Type in place of FieldValue and FieldType.
    ''' </summary>
    Public Class SubRuleInfo
        Public DisplayName As String
        Public InternalName As String
        Public RuleOperator As String
        Public Value As String
        Public [Type] As String
        Public Relation As String
        Public Sub New(displayName As String, internalName As String, ruleOperator As String, fieldValue As String, fieldType As String, relationalOperator As String)
            Me.DisplayName = displayName
            Me.InternalName = internalName
            Me.RuleOperator = ruleOperator
            Value = fieldValue
            [Type] = fieldType
            Relation = relationalOperator
        End Sub
    End Class
    Public Class FieldInfo
        Public Property FieldName As String
        Public Property FieldCategory As String
        ''' <summary>
        ''' The False default matters only until the constructor runs, which always sets the flag
        ''' from its optional argument.
        ''' </summary>
        Public Property IsNumericField As Boolean = False
        Public Sub New(fieldName As String, fieldCategory As String, Optional isNumericField As Boolean = False)
            Me.FieldName = fieldName
            Me.FieldCategory = fieldCategory
            Me.IsNumericField = isNumericField
        End Sub
        Public Overrides Function ToString() As String
            ' For example, FieldInfo("Amount", "Invoice") shows as "Amount(Invoice)".
            Return Me.FieldName + "(" + Me.FieldCategory + ")"
        End Function
    End Class
    Public Class RuleInformation
        Private _propertyValue As ComboBox
        Private _constantValue As TextBox
        Private _operatorValue As ComboBox
        Private _connectorValue As ComboBox
        Private _updaterValue As Button
        Private _count As Integer
        Private _datePicker As DateTimePicker
        ''' <summary>
        ''' Sets the same backing field as the Count property setter.
        ''' </summary>
        Public Sub RowCreator(count As Integer)
            _count = count
        End Sub
        Public Property Count() As Integer
            Get
                Return _count
            End Get
            Set(ByVal value As Integer)
                _count = value
            End Set
        End Property
        Public Property PropertyValue() As ComboBox
            Get
                Return _propertyValue
            End Get
            Set(ByVal value As ComboBox)
                _propertyValue = value
            End Set
        End Property
        Public Property OperatorValue() As ComboBox
            Get
                Return _operatorValue
            End Get
            Set(ByVal value As ComboBox)
                _operatorValue = value
            End Set
        End Property
        Public Property ConstantValue() As TextBox
            Get
                Return _constantValue
            End Get
            Set(ByVal value As TextBox)
                _constantValue = value
            End Set
        End Property
        Public Property ConnectorValue() As ComboBox
            Get
                Return _connectorValue
            End Get
            Set(ByVal value As ComboBox)
                _connectorValue = value
            End Set
        End Property
        Public Property UpdaterValue() As Button
            Get
                Return _updaterValue
            End Get
            Set(ByVal value As Button)
                _updaterValue = value
            End Set
        End Property
        Public Property DatePicker() As DateTimePicker
            Get
                Return _datePicker
            End Get
            Set(ByVal value As DateTimePicker)
                _datePicker = value
            End Set
        End Property
    End Class
End Namespace
