Namespace Pelvera.Windows.Application.Logging

    ''' <summary>
    ''' Represents a structure for storing log headers.
    ''' </summary>
	Public Structure LogHeader
		''' <summary>
		''' Defines a public field for storing the name of the log header.
		''' </summary>
		Public HeaderName As String
		''' <summary>
		''' Defines a public field for storing the value of the log header.
		''' </summary>
		Public HeaderValue As String

		''' <summary>
		''' Initializes a new instance of the <see cref="LogHeader"/> structure.
		''' </summary>
		''' <param name="headerName">Specifies the required name of the log header.</param>
		''' <param name="headerValue">Specifies the required value of the log header.</param>
		Public Sub New(ByVal headerName As String, ByVal headerValue As String)
			' Each pair becomes one header line. These lines are written after the processor
			' details and only when a file's header is written.
			Me.HeaderName = headerName
			Me.HeaderValue = headerValue
		End Sub
	End Structure
End Namespace
