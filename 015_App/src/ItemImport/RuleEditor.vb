Imports Pelvera.SPListX.UIManagement.Dialogs
Imports Pelvera.SPListX.Exporting.Model

Namespace ItemImport
    Public Class FilterRule

        Public Label, InternalName, [Operator], Constant, FieldType, Relation As String

        Public Details As RuleDetails = Nothing

        Public Sub New(ByVal c As String, ByVal e As String)
            Label = c
            InternalName = e
        End Sub

        Public Sub New(ByVal c As String, ByVal e As String, ByVal h As Pelvera.SPListX.Exporting.Model.MetadataSubRules)
            Label = c
            InternalName = e
            Details = New RuleDetails(h.DisplayName, h.InternalName, h.Operator, h.Value, h.Type, h.Relation)
        End Sub

        Public Sub New(ByVal c As String, ByVal e As String, ByVal h As String, ByVal o As String, ByVal s As String, ByVal z As String)
            Label = c
            InternalName = e
            [Operator] = h
            Constant = o
            FieldType = s
            Relation = z
            Details = New RuleDetails(c, e, h, o, s, Relation)
        End Sub

        Public Overrides Function ToString() As String
            Return Label
        End Function

    End Class

    Public Class RuleDetails

        Public DisplayName, InternalName, [Operator], Value, [Type], Relation As String

        Public Sub New(ByVal c As String, ByVal e As String, ByVal h As String, ByVal o As String, ByVal s As String, ByVal z As String)
            DisplayName = c
            InternalName = e
            [Operator] = h
            Value = o
            [Type] = s
            Relation = z
        End Sub

    End Class

    Public Class FieldEntry

        Public DisplayName, [Operator], InternalName, FieldType As String
        Public Source As FieldComeFrom = FieldComeFrom.MetadataFile

        Public Sub New(ByVal c As String, ByVal e As String, ByVal h As String, ByVal o As String, ByVal s As FieldComeFrom)
            DisplayName = c
            [Operator] = e
            InternalName = h
            FieldType = o
            Me.Source = s
        End Sub

        Public Overrides Function ToString() As String
            Return DisplayName
        End Function

        Public Function GetInternalName() As String
            Return InternalName
        End Function

    End Class

    Public Class FilterRowControls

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

        Public Sub New()
        End Sub

        Public Sub SetCount(ByVal c As Integer)
            _count = c
        End Sub

        Public Property Count() As Integer
            Get
                Return _count
            End Get

            Set(ByVal c As Integer)
                _count = c
            End Set
        End Property

        Public Property PropertyValue() As ComboBox
            Get
                Return _propertyValue
            End Get

            Set(ByVal c As ComboBox)
                _propertyValue = c
            End Set
        End Property

        Public Property OperatorValue() As ComboBox
            Get
                Return _operatorValue
            End Get

            Set(ByVal c As ComboBox)
                _operatorValue = c
            End Set
        End Property

        Public Property ConstantValue() As TextBox
            Get
                Return _constantValue
            End Get

            Set(ByVal c As TextBox)
                _constantValue = c
            End Set
        End Property

        Public Property ConnectorValue() As ComboBox
            Get
                Return _connectorValue
            End Get

            Set(ByVal c As ComboBox)
                _connectorValue = c
            End Set
        End Property

        Public Property UpdaterValue() As Button
            Get
                Return _updaterValue
            End Get

            Set(ByVal c As Button)
                _updaterValue = c
            End Set
        End Property

        Public Property DatePicker() As DateTimePicker
            Get
                Return _datePicker
            End Get

            Set(ByVal c As DateTimePicker)
                _datePicker = c
            End Set
        End Property

        Public Property ModifiedDateValue() As ComboBox
            Get
                Return _modifiedDateValue
            End Get

            Set(ByVal c As ComboBox)
                _modifiedDateValue = c
            End Set
        End Property

        Public Property FieldType() As ComboBox
            Get
                Return _fieldType
            End Get

            Set(ByVal c As ComboBox)
                _fieldType = c
            End Set
        End Property

        Public Property BooleanValue() As ComboBox
            Get
                Return _booleanValue
            End Get

            Set(ByVal c As ComboBox)
                _booleanValue = c
            End Set
        End Property

    End Class

End Namespace
