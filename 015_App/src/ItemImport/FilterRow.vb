' Groups references to the WinForms controls of one filter row, plus an integer count, so other
' code can reach that row's controls through a single object; it creates, places and checks none
' of them.
Imports System.Windows.Forms

Namespace ItemImport
Public Class FilterRow
	Private m_PropertyValue As ComboBox
	Private m_ConstantValue As TextBox
	Private m_OperatorValue As ComboBox
	Private m_ConnectorValue As ComboBox
	Private m_ListType As ComboBox
	Private m_UpdaterValue As Button
	''' <summary>
	''' Stays 0 until SetCount or the Count setter assigns it.
	''' </summary>
	Private m_Count As Integer

	''' <summary>
	''' Writes the same field as the Count setter, so both give the same result.
	''' </summary>
	Public Sub SetCount(ByVal c As Integer)
		m_Count = c
	End Sub

	Public Property Count() As Integer
		Get
			Return m_Count
		End Get
		Set(ByVal Value As Integer)
			m_Count = Value
		End Set
	End Property

	''' <summary>
	''' Each getter returns the stored control instance itself, not a copy, and yields Nothing until
	''' a value is assigned.
	''' </summary>
	Public Property PropertyValue() As ComboBox
		Get
			Return m_PropertyValue
		End Get
		Set(ByVal Value As ComboBox)
			m_PropertyValue = Value
		End Set
	End Property
	Public Property OperatorValue() As ComboBox
		Get
			Return m_OperatorValue
		End Get
		Set(ByVal Value As ComboBox)
			m_OperatorValue = Value
		End Set
	End Property
	Public Property ConstantValue() As TextBox
		Get
			Return m_ConstantValue
		End Get
		Set(ByVal Value As TextBox)
			m_ConstantValue = Value
		End Set
	End Property

	Public Property ConnectorValue() As ComboBox
		Get
			Return m_ConnectorValue
		End Get
		Set(ByVal Value As ComboBox)
			m_ConnectorValue = Value
		End Set
	End Property
	Public Property UpdaterValue() As Button
		Get
			Return m_UpdaterValue
		End Get
		Set(ByVal Value As Button)
			m_UpdaterValue = Value
		End Set
	End Property
	Public Property ListType() As ComboBox
		Get
			Return m_ListType
		End Get
		Set(ByVal Value As ComboBox)
			m_ListType = Value
		End Set
	End Property
End Class
End Namespace
