' Holds UI-side rule data: FieldInfo describes one field by display name, category, internal name,
' type and source, and RuleInformation bundles the Windows Forms controls that make up one
' condition row together with that row's number. RuleInformation creates no controls and only
' keeps references that the caller assigns, so every control property is Nothing on a new instance
' until it is set.
Namespace Pelvera.SharePoint.Remoting.UI

    Public Class FieldInfo
        Public FieldName As String, FieldCategory As String, FieldInternalName As String, FieldType As String
        Public FieldFrom As FieldComeFrom = FieldComeFrom.MetadataFile

        Public Sub New(ByVal name As String, ByVal category As String, ByVal internalName As String, ByVal typeName As String, ByVal source As FieldComeFrom)
            FieldName = name
            FieldCategory = category
            FieldInternalName = internalName
            FieldType = typeName
            FieldFrom = source
        End Sub

        ''' <summary>
        ''' Returning FieldName makes list controls such as ComboBox show the display name when
        ''' FieldInfo objects are added as items, so code that needs the internal name must call
        ''' InternalName instead.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return FieldName
        End Function
        Public Function InternalName() As String
            Return FieldInternalName
        End Function
    End Class

    Public Class RuleInformation
        Dim _propertyValue As ComboBox
        Dim _constantValue As TextBox
        Dim _operatorValue As ComboBox
        Dim _connectorValue As ComboBox
        Dim _modifiedDateValue As ComboBox
        Dim _updaterValue As Button
        ''' <summary>
        ''' Row number of this condition. Nothing checks its range, and both RowCreator and the
        ''' Count setter overwrite it.
        ''' </summary>
        Dim _conditionRow As Integer
        Dim _datePicker As DateTimePicker
        Dim _fieldType As ComboBox

        Dim _boolvalue As ComboBox
        ''' <summary>
        ''' Has the same effect as setting Count, and despite its name it creates no controls.
        ''' </summary>
        Public Sub RowCreator(ByVal count As Integer)
            _conditionRow = count
        End Sub
        Public Property Count() As Integer
            Get
                Count = _conditionRow
            End Get
            Set(ByVal value As Integer)
                _conditionRow = value
            End Set
        End Property
        ''' <summary>
        ''' Setting any of these control properties only swaps the stored reference: the previous
        ''' control is neither disposed nor removed from its form, and no events are hooked.
        ''' </summary>
        Public Property PropertyValue() As ComboBox
            Get
                PropertyValue = _propertyValue
            End Get
            Set(ByVal value As ComboBox)
                _propertyValue = value
            End Set
        End Property

        Public Property OperatorValue() As ComboBox
            Get
                OperatorValue = _operatorValue
            End Get
            Set(ByVal value As ComboBox)
                _operatorValue = value
            End Set
        End Property

        Public Property ConstantValue() As TextBox
            Get
                ConstantValue = _constantValue
            End Get
            Set(ByVal value As TextBox)
                _constantValue = value
            End Set
        End Property
        Public Property ConnectorValue() As ComboBox
            Get
                ConnectorValue = _connectorValue
            End Get
            Set(ByVal value As ComboBox)
                _connectorValue = value
            End Set
        End Property
        Public Property UpdaterValue() As Button
            Get
                UpdaterValue = _updaterValue
            End Get
            Set(ByVal value As Button)
                _updaterValue = value
            End Set
        End Property
        Public Property DatePicker() As DateTimePicker
            Get
                DatePicker = _datePicker
            End Get
            Set(ByVal value As DateTimePicker)
                _datePicker = value
            End Set
        End Property
        Public Property ModifiedDateValue() As ComboBox
            Get
                ModifiedDateValue = _modifiedDateValue
            End Get
            Set(ByVal value As ComboBox)
                _modifiedDateValue = value
            End Set
        End Property
     
        ''' <summary>
        ''' This FieldType stores a ComboBox, unlike the FieldType string on FieldInfo, so the two
        ''' names do not hold the same kind of value.
        ''' </summary>
        Public Property FieldType() As ComboBox
            Get
                FieldType = _fieldType
            End Get
            Set(ByVal value As ComboBox)
                _fieldType = value
            End Set
        End Property
       
        Public Property BooleanValue() As ComboBox
            Get
                BooleanValue = _boolvalue
            End Get
            Set(ByVal value As ComboBox)
                _boolvalue = value
            End Set
        End Property

    End Class

End Namespace
