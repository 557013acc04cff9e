Namespace MappingWizard
''' <summary>
''' The Class ItemDescriptor holds the group, value and display text of an item.
''' </summary>
Public Class ItemDescriptor
    '<summary>
    'Variable to store the Group
    '</summary>
    Dim groupName As String = String.Empty
    '<summary>
    'Variable to store the Value
    '</summary>
    Dim itemValue As Integer = 0
    '<summary>
    'Variable to store the Display Name
    '</summary>
    Dim displayName As String = String.Empty
    ''' <summary>
    ''' The Property Group is readwrite in nature. It stores the group name.
    ''' </summary>
    Public Property Group() As String
        Get
            Return groupName
        End Get
        Set(ByVal value As String)
            ' Nothing is stored unchecked, so after such an assignment Group returns Nothing
            ' instead of the String.Empty default.
            groupName = value
        End Set
    End Property
    ''' <summary>
    ''' The Value is a readwrite property which stores the numeric value
    ''' </summary>
    Public Property Value() As Integer
        Get
            Return itemValue
        End Get
        Set(ByVal value As Integer)
            ' Any Integer is kept; zero is also the default, so it cannot show that Value was
            ' never set.
            itemValue = value
        End Set
    End Property
    ''' <summary>
    ''' The Display is readwrite property which stores the display name
    ''' </summary>
    Public Property Display() As String
        Get
            Return displayName
        End Get
        Set(ByVal value As String)
            ' Likewise, Display can return Nothing once Nothing is assigned.
            displayName = value
        End Set
    End Property
End Class
End Namespace
