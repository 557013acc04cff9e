#Region "IMPORT DIRECTIVES"

Imports System.Windows.Forms

#End Region

#Region "USERMADE CLASS"

Namespace Pelvera.XPlica.UIManagement
''' <summary>
''' This class Data for Filter
''' </summary>
Public Class SiteFilterInfo

    'Controls of a Filter row

    Private _propertyValue As ComboBox

    ''' <summary>
    ''' Each field holds a reference to the control itself, not its value. Reading a property
    ''' therefore gives the control's live state, and it is Nothing until assigned.
    ''' </summary>
    Private _constantValue As TextBox

    Private _operatorValue As ComboBox

    Private _connectorValue As ComboBox

    Private _listType As ComboBox

    Private _updaterValue As Button

    Private _count As Integer

    'Sets the row count
    Public Sub RowCreator(ByVal count As Integer)
        ' This writes the same field as the Count property, so either one sets the row number. No
        ' range check is made, so zero or negative values are kept as given.
        _count = count
    End Sub


    ''' <summary>
    ''' property of Filter rows
    ''' </summary>
    Public Property Count() As Integer
        Get
            Return _count
        End Get
        Set(ByVal value As Integer)
            _count = value
        End Set
    End Property

    ''' <summary>
    ''' property of Filter property  
    ''' </summary>
    Public Property PropertyValue() As ComboBox
        Get
            Return _propertyValue
        End Get
        Set(ByVal value As ComboBox)
            _propertyValue = value
        End Set
    End Property

    ''' <summary>
    ''' property of Filter Operators 
    ''' </summary>
    Public Property OperatorValue() As ComboBox
        Get
            Return _operatorValue
        End Get
        Set(ByVal value As ComboBox)
            _operatorValue = value
        End Set
    End Property

    ''' <summary>
    ''' property of Filter entered text 
    ''' </summary>
    Public Property ConstantValue() As TextBox
        Get
            Return _constantValue
        End Get
        Set(ByVal value As TextBox)
            _constantValue = value
        End Set
    End Property

    ''' <summary>
    ''' property of Filter Connectors 
    ''' </summary>
    Public Property ConnectorValue() As ComboBox
        Get
            Return _connectorValue
        End Get
        Set(ByVal value As ComboBox)
            _connectorValue = value
        End Set
    End Property

    ''' <summary>
    ''' property of Filter Updaters
    ''' </summary>
    Public Property UpdaterValue() As Button
        Get
            Return _updaterValue
        End Get
        Set(ByVal value As Button)
            _updaterValue = value
        End Set
    End Property

    ''' <summary>
    ''' property of Filter site type
    ''' </summary>
    Public Property SiteType() As ComboBox
        Get
            ' SiteType reads and writes the _listType field. There is no separate site-type field.
            Return _listType
        End Get
        Set(ByVal value As ComboBox)
            _listType = value
        End Set
    End Property

End Class

#End Region

End Namespace
