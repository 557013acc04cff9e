Imports System.Net.Mime
Imports System.Net.Mail
Imports System.Collections.Specialized
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace FileSystem
''' <summary>
''' Reads only the header block at the top of a web archive. Missing headers come back as
''' String.Empty, not Nothing.
''' </summary>
Class FSMHTSpecialPropertyReader

#Region "Variable Declaration"

	Private _headers As New NameValueCollection()
	Private _headerValue As String = String.Empty
	' private variable to hold the multipart boundry
	Private _multipartBoundry As String = String.Empty

#End Region

#Region "Constructor"

	''' <summary>
	''' Initializes a new instance of the FSMHTSpecialPropertyReader class.
	''' </summary>
	''' <param name="Filename">Name of the Mht file</param>
	Public Sub New(Filename As String)
		Try
			Dim byteArray As Byte()
			Using fs As New FileStream(Filename, FileMode.Open, FileAccess.Read)
				' The array holds exactly the file's bytes, with no trailing zero byte.
				byteArray = New Byte(CInt(fs.Length) - 1) {}
				fs.Read(byteArray, 0, CInt(fs.Length))
			End Using
			ParseMessage(New StringReader(New String(Encoding.ASCII.GetChars(byteArray))))
		Catch ex As Exception
			' Any read or parse failure is replaced by this single exception with a fixed message.
			Throw New Exception(My.a.te())
		End Try
	End Sub

#End Region

#Region "Properties"

	Public ReadOnly Property From() As String
		Get
			Return GetHeaderValue(_headers, My.a.sh())
		End Get
	End Property

	Public ReadOnly Property Subject() As String
		Get
			Return GetHeaderValue(_headers, My.a.sk())
		End Get
	End Property

	Public ReadOnly Property MessageDate() As String
		Get
			Return GetHeaderValue(_headers, My.a.td())
		End Get
	End Property

	Public ReadOnly Property MIMEVersion() As String
		Get
			Return GetHeaderValue(_headers, My.a.tc())
		End Get
	End Property

	Public ReadOnly Property ContentType() As String
		Get
			Return GetHeaderValue(_headers, My.a.tb())
		End Get
	End Property

	Public ReadOnly Property XMimeOle() As String
		Get
			Return GetHeaderValue(_headers, My.a.sr())

		End Get
	End Property

#End Region

#Region "Private Methods"

	Private Sub ParseMessage(mimeMail As StringReader)
		Try
			ParseMhtFiles(mimeMail)
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Sub


	Public Function Isvalidheadervalue() As Boolean
		Try
			'mht header file contains ":" to indicates either mime part or header value
			If Not _headerValue.Contains(My.a.qe()) Then
				Return False
			Else
				Return True
			End If
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	' Description:This method extracts meta data from the mht file header

	Private Sub ParseMhtFiles(mimeMail As StringReader)
		Try
			Dim mailMessage As New MailMessage()
			Dim contType As New System.Net.Mime.ContentType()
			Dim temporary As String = String.Empty
			Dim headerKey As String

			' Ends at the first empty line, which closes the header block, or at end of input,
			' where ReadLine gives Nothing.
			While Not String.IsNullOrEmpty(ReadHeaderValue(mimeMail.ReadLine()))

				'mht header file Contains "\t" Or "\s" indicates the grouping of header lines into single line

				If Regex.IsMatch(_headerValue, My.a.rz()) Then
					' A continuation line is appended to the most recent header key. If it comes
					' first, it is stored under the empty key.
					_headers(temporary) = GetHeaderValue(_headers, temporary) _
					 & My.a.sa() _
					 & _headerValue.TrimStart(New Char() {ControlChars.Tab, " "c})
				Else

					' The first line failing this check ends parsing, and headers read so far are
					' kept.
					If Isvalidheadervalue() Then

						' Splits at the first colon and lower-cases the key: "Subject: Hi" gives
						' key "subject" and value "Hi".
						headerKey = _headerValue.Substring(0, _headerValue.IndexOf(":"c)).ToLower()
						Dim headerValue As String = _headerValue.Substring(_headerValue.IndexOf(":"c) + 1)
						If headerValue.TrimStart(New Char() {" "c}).Length > 0 Then
							' A repeated header replaces the earlier value, so the last one wins.
							_headers(headerKey) = _headerValue.Substring(_headerValue.IndexOf(":"c) + 1).TrimStart(New Char() {" "c})

						End If
						' Set even when the value was blank, so continuation lines still attach to
						' this key.
						temporary = headerKey
					Else
						Return
					End If
				End If
			End While
		Catch ex As Exception
			' Rethrowing with only the message drops the original exception type and stack trace.
			Throw New Exception(ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Checks whether the header key exists in the collection
	''' </summary>
	'''<param name="headerKeys">NameObjectCollectionBase.KeysCollection</param>
	Public Function ContentTypeExists(headerKeys As NameObjectCollectionBase.KeysCollection) As Boolean
		Try
			For Each key As String In headerKeys
				' String.Equals here is ordinal and case-sensitive, while stored keys are
				' lower-case.
				If String.Equals(key, My.a.ry()) Then
					Return True
				End If

			Next
			Return False

		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	' To get the corresponding HeaderValue
	Private Function GetHeaderValue(headerKeycollection As NameValueCollection, key As String) As String
		Try
			For Each keyValue As String In headerKeycollection.Keys
				' The scan ignores case, so callers need not match the stored lower-case key.
				If keyValue.Equals(key, StringComparison.InvariantCultureIgnoreCase) Then
					Return headerKeycollection(keyValue)
				End If
			Next
			Return String.Empty
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	' Description:Validate the email address

	Private Function ValidateEmail(mailAddress As String) As Boolean
		Try
			' An address must pass both the pattern and the MailAddress constructor. Any
			' constructor exception means False.
			If ValidateConstruct(mailAddress) Then
				Try
					' Creates a new instance of MailAddress using the specified
					' email address.
					Dim address As New MailAddress(mailAddress)
					Return True
				Catch ex As Exception
					Return False
				End Try
			Else
				Return False
			End If

		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	' Description:Read the header value
	'<param name="headerValue">Value of the header</param>
	Private Function ReadHeaderValue(headerValue As String) As String
		Try
			_headerValue = headerValue
			Return _headerValue
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	' Description:Validate the email address
	'<param name="mailAddress">address of mail</param>
	Private Function ValidateConstruct(mailAddress As String) As Boolean
		Try
			Dim emailRegex As New Regex(My.a.rx())
			Dim matchp As Match = emailRegex.Match(mailAddress)
			Return matchp.Success
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

#End Region
End Class
End Namespace
