' A category of the task list, shown by 008's task manager (CategoryItem) and 015's schedule page (GroupItem);
' it stands here, where both see it.
Imports System.Drawing

''' <summary>A category of the task list (colour band and name).</summary>
Public Class CategoryItem
    Public Sub New(ByVal delimiterColor As Color, ByVal categoryName As String)
        Me.DelimiterColor = delimiterColor
        Me.CategoryName = categoryName
    End Sub
    Public ReadOnly Property DelimiterColor As Color
    Public ReadOnly Property CategoryName As String
    Public ReadOnly Property Name As String
        Get
            Return CategoryName
        End Get
    End Property
    Public ReadOnly Property TaskListName As String
        Get
            Return CategoryName
        End Get
    End Property
    ''' <summary>The colour under the name the schedule page (GroupItem) draws.</summary>
    Public ReadOnly Property Color As Color
        Get
            Return DelimiterColor
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return CategoryName
    End Function
End Class
