' Defines plain data holders used to build metadata rules, and a container for the controls of one
' rule row. RuleInfo names a rule by display and internal name and may carry a SubRuleInfo with
' operator, value, type and relation. That SubRuleInfo is either copied from a MetadataSubRules
' object or built from RuleInfo's own constructor arguments. FieldInfo describes a field that can
' be picked, with its category, type and where it comes from. RuleInformation holds references to
' the controls of one rule row plus a count, and creates none of them.
Imports Pelvera.XPlica.Exporting.Model

Namespace Pelvera.XPlica.UIManagement.Dialogs

    ''' <summary>
    ''' The constructor used decides what gets filled. The two-name one leaves SubRule as Nothing.
    ''' The MetadataSubRules one fills only SubRule and leaves this object's operator, value, type
    ''' and relation as Nothing. The six-argument one fills both with the same values.
    ''' </summary>
    Public Class RuleInfo

        Public DisplayRule As String
        Public InternalRule As String
        Public RuleOperator As String
        Public FieldValue As String
        Public FieldType As String
        Public Relation As String
        Public SubRule As SubRuleInfo = Nothing

        Public Sub New(ByVal displayName As String, ByVal internalName As String)

            DisplayRule = displayName
            InternalRule = internalName

        End Sub

        ''' <summary>
        ''' metadataSubRule is read at once, so it must not be Nothing; its values are copied, and
        ''' later changes to it do not reach SubRule.
        ''' </summary>
        Public Sub New(ByVal displayName As String, ByVal internalName As String, ByVal metadataSubRule As MetadataSubRules)

            DisplayRule = displayName
            InternalRule = internalName

            SubRule = New SubRuleInfo(metadataSubRule.DisplayName, metadataSubRule.InternalName, metadataSubRule.Operator, metadataSubRule.Value, metadataSubRule.Type, metadataSubRule.Relation)

        End Sub

        Public Sub New(ByVal displayName As String, ByVal internalName As String, ByVal ruleOperator As String, ByVal fieldValue As String, ByVal fieldType As String, ByVal relationalOperator As String)

            DisplayRule = displayName
            InternalRule = internalName

            Me.RuleOperator = ruleOperator
            Me.FieldValue = fieldValue
            Me.FieldType = fieldType
            Me.Relation = relationalOperator

            ' SubRule repeats this rule's own name and condition, so code reading either place
            ' sees the same values at construction; they are separate fields afterwards, and
            ' changing one does not change the other.
            SubRule = New SubRuleInfo(displayName, internalName, Me.RuleOperator, Me.FieldValue, Me.FieldType, Me.Relation)

        End Sub

        ''' <summary>
        ''' WinForms list controls show an item's ToString, so a RuleInfo appears there by its
        ''' display name.
        ''' </summary>
        Public Overrides Function ToString() As String

            Return Me.DisplayRule

        End Function

    End Class

    ''' <summary>
    ''' The constructor's fieldValue and fieldType arguments are stored in Value and Type.
    ''' </summary>
    Public Class SubRuleInfo

        Public DisplayName As String
        Public InternalName As String
        Public RuleOperator As String
        Public Value As String
        Public Type As String
        Public Relation As String

        Public Sub New(ByVal displayName As String, ByVal internalName As String, ByVal ruleOperator As String, ByVal fieldValue As String, ByVal fieldType As String, ByVal relationalOperator As String)

            Me.DisplayName = displayName
            Me.InternalName = internalName
            Me.RuleOperator = ruleOperator
            Me.Value = fieldValue
            Me.Type = fieldType
            Me.Relation = relationalOperator

        End Sub

    End Class

    ''' <summary>
    ''' The constructor's internalName argument is stored in FieldInternalName, which the
    ''' InternalName method returns.
    ''' </summary>
    Public Class FieldInfo
        Public FieldName As String
        Public FieldCategory As String
        Public FieldInternalName As String
        Public FieldType As String
        Public FieldFrom As FieldComeFrom = FieldComeFrom.MetadataFile

        Public Sub New(ByVal fieldName As String, ByVal fieldCategory As String, ByVal internalName As String, ByVal fieldType As String, ByVal fieldFrom As FieldComeFrom)
            Me.FieldName = fieldName
            Me.FieldCategory = fieldCategory
            Me.FieldInternalName = internalName
            Me.FieldType = fieldType
            Me.FieldFrom = fieldFrom
        End Sub

        ''' <summary>
        ''' Makes the field appear by FieldName in list controls.
        ''' </summary>
        Public Overrides Function ToString() As String

            Return Me.FieldName

        End Function

        Public Function InternalName() As String

            Return Me.FieldInternalName

        End Function

    End Class

    ''' <summary>
    ''' Holds references to controls created elsewhere; setting a property replaces the reference
    ''' and leaves the previous control untouched.
    ''' </summary>
    Public Class RuleInformation
        Private _propertyValue As ComboBox
        Private _constantValue As TextBox
        Private _operatorValue As ComboBox
        Private _connectorValue As ComboBox
        Private _modifiedDateValue As ComboBox
        Private _updaterValue As Button
        Private _count As Integer
        Private _datePicker As DateTimePicker
        Private _fieldType As ComboBox
        Private _booleanValue As ComboBox


        ''' <summary>
        ''' Sets the same field as the Count property, so the two ways of setting the count are
        ''' interchangeable.
        ''' </summary>
        Public Sub RowCreator(ByVal count As Integer)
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

        Public Property ModifiedDateValue() As ComboBox
            Get
                Return _modifiedDateValue
            End Get
            Set(ByVal value As ComboBox)
                _modifiedDateValue = value
            End Set
        End Property

        Public Property FieldType() As ComboBox
            Get
                Return _fieldType
            End Get
            Set(ByVal value As ComboBox)
                _fieldType = value
            End Set
        End Property

        Public Property BooleanValue() As ComboBox
            Get
                Return _booleanValue
            End Get
            Set(ByVal value As ComboBox)
                _booleanValue = value
            End Set
        End Property

    End Class

End Namespace
