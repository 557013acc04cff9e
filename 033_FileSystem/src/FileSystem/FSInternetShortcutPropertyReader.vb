' Reads an internet shortcut file and exposes its settings as read-only string properties. The
' constructor loads the whole file as ASCII text and hands it to ParseInternetShortcut. That
' method fills a dictionary of lowercased keys and their values, and the properties look values up
' in it. ReadHeaderValue keeps the current line in _headerValue so the parse loop can test that
' line and then work on it.
Imports System.Text, System.IO
Imports System.Collections.Generic

Namespace FileSystem
Class FSInternetShortcutPropertyReader


#Region "Constants"

	Private Const InternetShortcut As String = "[InternetShortcut]"
#End Region

#Region "Variable Declaration"

	Private _headerValue As String = String.Empty
	Private _internetShortcutHeaders As IDictionary(Of String, String) = New Dictionary(Of String, String)()
	Private Const headerValueSeperator As String = "="

#End Region

#Region "Constructor"

	' Initializes a new instance of the FSInternetShortcutPropertyReader class.
	' Filename specifies the file path
	Public Sub New(Filename As String)
		Try

			'Creating the filestream
			Using fs As New FileStream(Filename, FileMode.Open, FileAccess.Read)
			' The upper bound is fs.Length, so the array holds one extra zero byte after the file
			' content; trimming trailing NUL characters during parsing keeps that byte out of the
			' last value.
			Dim byteArray As Byte() = New Byte(CInt(fs.Length)) {}
			fs.Read(byteArray, 0, CInt(fs.Length))
			ParseInternetShortcut(New StringReader(New String(Encoding.ASCII.GetChars(byteArray))))
			End Using
		Catch ex As Exception
			' Any failure, such as a missing file, an absent section marker or a repeated key,
			' surfaces as a new Exception with a fixed message instead of the original one.
			Throw New Exception(My.a.to())
		End Try
	End Sub

#End Region

#Region "Properties"

	Public ReadOnly Property Url() As String
		Get
			' Stored keys are lowercase and the lookup is case-sensitive; a key not found yields
			' Nothing rather than an empty string.
			If _internetShortcutHeaders.ContainsKey(My.a.tn()) Then
				Return _internetShortcutHeaders(My.a.tn())
			Else
				Return Nothing
			End If
		End Get
	End Property

	Public ReadOnly Property IconFile() As String
		Get
			If _internetShortcutHeaders.ContainsKey(My.a.tm()) Then
				Return _internetShortcutHeaders(My.a.tm())
			Else
				Return Nothing
			End If
		End Get
	End Property

	Public ReadOnly Property IconIndex() As String
		Get
			If _internetShortcutHeaders.ContainsKey(My.a.tl()) Then
				Return _internetShortcutHeaders(My.a.tl())
			Else
				Return Nothing
			End If
		End Get
	End Property

	Public ReadOnly Property HotKey() As String
		Get
			If _internetShortcutHeaders.ContainsKey(My.a.tk()) Then
				Return _internetShortcutHeaders(My.a.tk())
			Else
				Return Nothing
			End If
		End Get
	End Property

	Public ReadOnly Property FeedUrl() As String
		Get
			If _internetShortcutHeaders.ContainsKey(My.a.tj()) Then
				Return _internetShortcutHeaders(My.a.tj())
			Else
				Return Nothing
			End If
		End Get
	End Property

	Public ReadOnly Property PreviewSize() As String
		Get
			If _internetShortcutHeaders.ContainsKey(My.a.ti()) Then
				Return _internetShortcutHeaders(My.a.ti())
			Else
				Return Nothing
			End If
		End Get
	End Property

	Public ReadOnly Property IsLivePreview() As String
		Get
			If _internetShortcutHeaders.ContainsKey(My.a.th()) Then
				Return _internetShortcutHeaders(My.a.th())
			Else
				Return Nothing
			End If
		End Get
	End Property

#End Region

#Region "Private Methods"

	'Read the header value
	Private Function ReadHeaderValue(headerValue As String) As String
		Try
			_headerValue = headerValue
			Return _headerValue
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Function

	' Description:This method extracts meta data from the internet shortcut file

	Private Sub ParseInternetShortcut(mimeMail As StringReader)
		' If the section marker never appears, ReadLine returns Nothing and Contains throws,
		' ending construction with the wrapped exception.
		Try
			'Read out all headers
			While Not ReadHeaderValue(mimeMail.ReadLine()).Contains(InternetShortcut)

			End While
			' Parsing stops at the first empty line or at end of input; a line without "=", such
			' as another bracketed header, is skipped and does not end the loop.
			While Not String.IsNullOrEmpty(ReadHeaderValue(If(mimeMail.ReadLine(), String.Empty).TrimEnd(New Char() {ControlChars.NullChar})))

				If _headerValue.Contains(headerValueSeperator) Then

					' The split is at the first "=", so a value may contain "=": "IconIndex= 0"
					' gives key "iconindex" and value "0", while "HotKey=" and "=x" add nothing.
					Dim headerKeyValue As String = _headerValue.Substring(0, _headerValue.IndexOf("="c)).ToLower()

					If Not String.IsNullOrEmpty(headerKeyValue) Then

						Dim headerValue As String = _headerValue.Substring(_headerValue.IndexOf("="c) + 1)
						If headerValue.TrimStart(New Char() {" "c}).Length > 0 Then
							' Dictionary.Add throws on a key seen before, so one duplicated key
							' aborts the whole read.
							_internetShortcutHeaders.Add(headerKeyValue.ToLower(), _headerValue.Substring(_headerValue.IndexOf("="c) + 1).TrimStart(New Char() {" "c}))
						End If
					End If
				End If
			End While
		Catch ex As Exception
			Throw New Exception(ex.Message)
		End Try
	End Sub

#End Region
End Class
End Namespace
