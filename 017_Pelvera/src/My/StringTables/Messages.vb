Namespace My
    ''' <summary>
    ''' String table My.Messages: the first commit calls it but does not hold it. Each member is a
    ''' placeholder that returns its own name.
    ''' </summary>
    Friend NotInheritable Class Messages

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property April() As String
            Get
                Return NameOf(April)
            End Get
        End Property

        Friend Shared ReadOnly Property August() As String
            Get
                Return NameOf(August)
            End Get
        End Property

        Friend Shared ReadOnly Property December() As String
            Get
                Return NameOf(December)
            End Get
        End Property

        Friend Shared ReadOnly Property February() As String
            Get
                Return NameOf(February)
            End Get
        End Property

        Friend Shared ReadOnly Property GeneratedMonthSeparator() As String
            Get
                Return NameOf(GeneratedMonthSeparator)
            End Get
        End Property

        Friend Shared ReadOnly Property January() As String
            Get
                Return NameOf(January)
            End Get
        End Property

        Friend Shared ReadOnly Property July() As String
            Get
                Return NameOf(July)
            End Get
        End Property

        Friend Shared ReadOnly Property June() As String
            Get
                Return NameOf(June)
            End Get
        End Property

        Friend Shared ReadOnly Property March() As String
            Get
                Return NameOf(March)
            End Get
        End Property

        Friend Shared ReadOnly Property May() As String
            Get
                Return NameOf(May)
            End Get
        End Property

        Friend Shared ReadOnly Property November() As String
            Get
                Return NameOf(November)
            End Get
        End Property

        Friend Shared ReadOnly Property October() As String
            Get
                Return NameOf(October)
            End Get
        End Property

        Friend Shared ReadOnly Property ResourceFileName_EN() As String
            Get
                Return NameOf(ResourceFileName_EN)
            End Get
        End Property

        Friend Shared ReadOnly Property ResourceFileName_JP() As String
            Get
                Return NameOf(ResourceFileName_JP)
            End Get
        End Property

        Friend Shared ReadOnly Property ResourceKey_FormText() As String
            Get
                Return NameOf(ResourceKey_FormText)
            End Get
        End Property

        Friend Shared ReadOnly Property ScheduleMonthOptionsDialog_MonthBxDescription() As String
            Get
                Return NameOf(ScheduleMonthOptionsDialog_MonthBxDescription)
            End Get
        End Property

        Friend Shared ReadOnly Property September() As String
            Get
                Return NameOf(September)
            End Get
        End Property

        Friend Shared ReadOnly Property UnderScore() As String
            Get
                Return NameOf(UnderScore)
            End Get
        End Property
    End Class
End Namespace
