Imports System.Windows.Forms

Namespace Pelvera.XPlica.UIManagement.Dialogs
    ''' <summary>
    ''' Holds references to the controls that make up one list-filter row so they can be read back
    ''' together. It neither creates nor disposes these controls.
    ''' References to one row's controls. Count is the row's 1-based position, set on commit and after a
    ''' removal; rows added on OK keep 0.
    ''' </summary>
    Public Class ListFilterInfo
        Private _propertyValue As ComboBox
        Private _constantValue As TextBox
        Private _operatorValue As ComboBox
        Private _connectorValue As ComboBox
        Private _listType As ComboBox
        Private _updaterValue As Button
        Private _count As Integer
        ''' <summary>
        ''' Only records the row number. It builds no controls and has the same effect as setting
        ''' Count.
        ''' </summary>
        Public Sub RowCreator(ByVal count As Integer)
            _count = count
        End Sub
        ''' <summary>
        ''' Row number given by the caller. Nothing here checks it for range or duplicates.
        ''' </summary>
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
            Set(ByVal Value As Button)
                _updaterValue = Value
            End Set
        End Property
        Public Property ListType As ComboBox
            Get
                Return _listType
            End Get
            Set(ByVal value As ComboBox)
                _listType = value
            End Set
        End Property
    End Class
End Namespace
