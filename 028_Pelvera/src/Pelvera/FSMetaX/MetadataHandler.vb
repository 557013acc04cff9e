' Collects file-system and document properties for one file at a time and records the requested
' ones either as a delimited text line or as a DataTable row. WriteFileEntryInMetadataFile builds
' the metadata path from metadatafolderpath and passes it, with the format and the file, to
' GetFileProperties. GetFileProperties opens the file through FSFile, merges special, summary,
' advanced and custom properties, and picks the ones named in _specificProperties. Which of the
' two outputs is used depends only on whether the format equals StringTable.TableFormatName.
' Module-level state is shared across calls, so callers must open _gstreamWriter and prepare the
' columns of PropertyTable before the first file; character-validation helpers and
' XML-serialisable favourites classes sit alongside.
Imports System.IO
Imports Pelvera.Windows.FileSystem
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Data
Imports Pelvera.Windows.Application.Text
Imports System.Data.OleDb
Imports Pelvera.Windows.Application.Convertors
Imports System.Collections.Generic
Imports App

Namespace Pelvera.FSMetaX
Public Module MetadataHandler

    Dim k_productNames As String = StringTable.ProductNamesKey() 'Please dont change the key names
    Dim k_majorVersion As String = StringTable.MajorVersionKey() 'Please dont change the key names
    Dim k_minorVersion As String = StringTable.MinorVersionKey() 'Please dont change the key names
    Dim k_buildNumber As String = StringTable.BuildNumberKey() 'Please dont change the key names
    Dim k_fileDescription As String = StringTable.FileDescriptionKey() 'Please dont change the key names
    Dim k_variation As String = StringTable.VariationKey() 'Please dont change the key names
    Dim k_creator As String = StringTable.CreatorKey() 'Please dont change the key names
    Dim k_stockSupportNumber As String = StringTable.StockSupportNumberKey() 'Please dont change the key names
    Dim k_iCompressedFileSize As String = StringTable.CompressedFileSizeKey()
    Dim loadedFavorites As New Favorites
    Dim metadataFileType As String

#Region "Class"

    ''' <summary>
    ''' One entry of the favourites settings: an extension serialised as an XML attribute, plus its
    ''' property list serialised as a Properties element of PropertyDetails items.
    ''' </summary>
    Public Class FileExtensionsAndProperties
        <Xml.Serialization.XmlAttribute("FileExtension")> Public FileExtension As String
        <Xml.Serialization.XmlArrayItem("PropertyDetails"), Xml.Serialization.XmlArray("Properties")> Public FileExtensionProperties As ArrayList
        Public Sub New()
            ' The list is created here, so a new instance, or one built by the XML serializer
            ' through this constructor, always has a list to add to.
            FileExtensionProperties = New ArrayList
        End Sub
    End Class

    ''' <summary>
    ''' Root of the favourites settings: XmlSerializer writes it under the given XML type name and
    ''' namespace, with each FileExtensionsAndProperties inside an Extensions element as an
    ''' Extension item.
    ''' </summary>
    <Serializable(), Xml.Serialization.XmlType("Favorites", Namespace:="http://schemas.pelvera.com/SPListX/metadatasettings/")> Public Class Favorites

        <Xml.Serialization.XmlArrayItem("Extension"), Xml.Serialization.XmlArray("Extensions")> Public Extensions As New List(Of FileExtensionsAndProperties)
    End Class

#End Region

#Region "Variables"

    ''' <summary>
    ''' Module fields are shared by every caller in the process, and GetFileProperties reads
    ''' _gstreamWriter, _specificProperties, _inputProperties and PropertyTable from here, so
    ''' callers must set them before processing files.
    ''' </summary>
    Public _goledbconn As OleDbConnection
    ''' <summary>
    ''' In text mode GetFileProperties writes one line per file to this writer, so it must already
    ''' be open before any non-table call.
    ''' </summary>
    Public _gstreamWriter As StreamWriter
    ''' <summary>
    ''' WriteFileEntryInMetadataFile combines this folder with the metadata file name; while it is
    ''' empty, Path.Combine returns the name alone, so the path stays relative to the current
    ''' directory.
    ''' </summary>
    Public metadatafolderpath As String = String.Empty

    Public _isCustomPropertyVerified As Boolean
    Public _isCustomPropertyOptionEnabled As Boolean
    Public _isExtractByFileTypeOptionEnabled As Boolean
    Public _inputProperties As String() = Nothing
    ''' <summary>
    ''' Property names to extract, in output column order; each may carry a prefix ending in
    ''' StringTable.PropertySeparator, which is stripped before the built-in lookups.
    ''' </summary>
    Public _specificProperties As String() = Nothing
    Public _CustomPropertyNames As String() = Nothing
    ''' <summary>
    ''' Table-mode rows go here: column 0 receives the file name and column j + 1 the value of
    ''' _specificProperties(j), so the table needs at least one more column than that array has
    ''' entries.
    ''' </summary>
    Private _PropertyTable As New DataTable
    Private _pvListView As New ListView

    ''' <summary>
    ''' Assigning a new table redirects the rows added later; rows already added stay in the
    ''' previous table.
    ''' </summary>
    Public Property PropertyTable() As DataTable
        Get
            Return _PropertyTable
        End Get
        Set(ByVal value As DataTable)
            _PropertyTable = value
        End Set
    End Property

    Public _openXmlManager As New OpenXmlManager


#End Region

#Region " IsValidInputCustomProperty "

    ''' <summary>
    ''' A string passes only if none of its characters falls in the ASCII punctuation ranges tested
    ''' below: space through slash, colon through at sign, left bracket through caret, grave accent,
    ''' and left brace through tilde. Letters, digits and underscore pass. An empty string leaves
    ''' isValid at its default and returns False, and a Nothing input fails in For Each, is logged,
    ''' and also returns False. Example: "Ab_1" gives True and "A b" gives False.
    ''' </summary>
    Public Function IsValidUserInput(ByVal InputValue As String) As Boolean

        Dim ch As Char
        Dim isValid As Boolean
        Try

            For Each ch In InputValue
                If ((Asc(ch) >= 32) And (Asc(ch) <= 47)) Or ((Asc(ch) >= 58) And (Asc(ch) <= 64)) Or _
                   ((Asc(ch) >= 91) And (Asc(ch) <= 94)) Or ((Asc(ch) = 96)) Or ((Asc(ch) >= 123) And (Asc(ch) <= 126)) Then
                    ' The first rejected character ends the scan, so no later character can turn
                    ' the result back to True.
                    isValid = False
                    Exit For
                Else
                    isValid = True
                End If
            Next
            Return isValid

        Catch ex As Exception
            ' After a logged exception the function ends without a Return and yields False, the
            ' Boolean default.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogModuleName(), StringTable.IsValidUserInputName(), Err.Number, StringTable.ErrorMessagePrefix() & ex.Message)
        End Try
    End Function
#End Region

#Region " IsValidCustomProperty "

    '
    ' FUNCTION:  IsValidCustomProperty()
    '
    ' DESCRIPTION:  It will check the String whether the string contains the Invalid characters
    '              The following characters can not be used for the column name
    '             !, @,#,$,%, ^ (Carrot), &, *, (,), - (Hyphen), + (plus), =, {, }, [, ], ;, ', ",
    '             ':' (colon),.(Period),<,>,/,? (Question mark),~ (tilde),` (grave accent), \  ,|  ,_ (underscore)
    '
    ' PARAMETERS:  For passed string
    '
    '
    '
    ' RETURNS:     True if String is valid
    '
    Public Function IsValidCustomProperty(ByVal InputValue As String) As Boolean

        Dim ch As Char
        Dim isValid As Boolean
        Try

            For Each ch In InputValue
                ' Same scan as IsValidUserInput with two differences: code 32 (space) is allowed
                ' here and code 95 (underscore) is rejected. Example: "My Prop" returns True here
                ' but False there, while "My_Prop" returns False here and True there. Empty or
                ' Nothing input again returns False.
                If ((Asc(ch) >= 33) And (Asc(ch) <= 47)) Or ((Asc(ch) >= 58) And (Asc(ch) <= 64)) Or _
                   ((Asc(ch) >= 91) And (Asc(ch) <= 95)) Or ((Asc(ch) = 96)) Or ((Asc(ch) >= 123) And (Asc(ch) <= 126)) Then

                    isValid = False
                    Exit For
                Else
                    isValid = True
                End If
            Next
            Return isValid

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogModuleName(), StringTable.IsValidCustomPropertyName(), Err.Number, StringTable.ErrorMessagePrefix() & ex.Message)
        End Try
    End Function

#End Region

#Region " WriteFileEntryInExcel "

    '
    ' FUNCTION:  WriteFileEntryInMetadataFile()
    '
    ' DESCRIPTION:  Function to write individual File information into the Metadata File
    '
    ' PARAMETERS:  Metadata file name, format and sheet name, and the file to read
    '
    '
    '
    ' RETURNS:     Nothing
    '
    Public Sub WriteFileEntryInMetadataFile(ByVal metadataFileName As String, ByVal metadataFileFormat As String, ByVal metadataSheetName As String, ByVal fileName As String)

        ' Any runtime error while the path is composed jumps to Err_handler, which logs it;
        ' GetFileProperties runs under its own On Error Resume Next, so its failures are logged
        ' inside it instead.
        On Error GoTo Err_handler


        ' An empty name is passed on unchanged; otherwise the full path is metadatafolderpath,
        ' then the name, StringTable.ResourceText21 and the lower-cased format, in that order. In
        ' table mode GetFileProperties cuts the sheet name back out between the last path
        ' separator and ResourceText21, so it depends on this shape.
        If metadataFileName <> "" Then
            metadataFileName = Path.Combine(metadatafolderpath, metadataFileName & StringTable.ResourceText21() & metadataFileFormat.ToLower.ToString())
        End If

        If Err.Number = 0 Then
            GetFileProperties(metadataFileName, metadataFileFormat, metadataSheetName, fileName)
        Else
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogModuleName(), StringTable.WriteFileEntryName(), Err.Number, Err.Description)
        End If

        Exit Sub

Err_handler:
        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogModuleName(), StringTable.WriteFileEntryName(), Err.Number, Err.Description)

    End Sub

#End Region

#Region " GetFileProperties "

    '
    ' Sub:  GetFileProperties()
    '
    ' DESCRIPTION:  Get Properties and Store into the Metadata File
    '
    ' PARAMETERS:  Metadata file name, format and sheet name, and the file to read
    '
    '
    '
    ' RETURNS:     Nothing
    '

    Public Sub GetFileProperties(ByVal metadataFileName As String, ByVal metadataFileFormat As String, ByVal metadataSheetName As String, ByVal fileName As String)

        ' Under Resume Next every failing statement is skipped and execution goes on with the next
        ' one, so failures show up only in the Err.Number tests after each stage; Err.Clear resets
        ' between stages so an earlier error is not reported again.
        On Error Resume Next


        Dim x As Integer = 0, y As Integer = 0, z As Integer = 0, i As Integer = 0
        Dim splapp As Object = Nothing, strFile As String = Nothing, strFP As String = Nothing, strFKW As String = Nothing
        Dim strFC As String = Nothing, strFT As String = Nothing, strFS As String = Nothing, strFA As String = Nothing
        Dim strValue As String = Nothing
        Dim strString As String = Nothing
        Dim rs As System.Data.DataRow
        Dim tempArray As String() = Nothing
        Dim firstRowArry As String() = Nothing
        Dim objFile As New FSFile
        Dim objEnumSpecialProp As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim objEnumSummaryProp As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
        Dim objEnumAdvancedSummary As IDictionary(Of String, Object) = New Dictionary(Of String, Object)

        Err.Clear()
        If Err.Number = 0 Then
            Err.Clear()
            ' This stream only checks that the file can be opened for reading; on the readable
            ' path it is closed before FSFile opens the same file.
            Dim fileStream As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)

            'Catching  UnAuthorized Access Error.

            If Err.Number = 0 Then
                'Checking the Permission to Read the file.
                If fileStream.CanRead = True Then
                    fileStream.Close()
                    Err.Clear()
                    ' FSFile receives the lower-cased path, and the custom-property keys below are
                    ' looked up in lower case as well.
                    objFile.Open(fileName.ToLower, False)
                    'Catching Errors in Opening the File Properties      
                    If Err.Number = 0 Then
                        'Catching Errors in  Add Properties to Excel
                        If Not objFile.SpecialProperties Is Nothing Then
                            ' When FSFile supplies special properties, that dictionary replaces
                            ' the empty one, and the summary and file-system values added below go
                            ' into it.
                            objEnumSpecialProp = objFile.SpecialProperties
                        End If
                        Err.Clear()
                        objEnumSummaryProp = objFile.SummaryProperties.SummaryEnum
                        objEnumAdvancedSummary = objFile.AdvancedSummaryProperties.AdvancedEnum
                        If Err.Number <> 0 Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogModuleName(), StringTable.GetFilePropertiesName(), StringTable.ReadPropertiesError(), Err.Number, Err.Description)
                        End If
                        Err.Clear()
                        If Err.Number = 0 Then
                            ' Title, subject, author, keywords, comments, creation time,
                            ' last-write time and extension are added under StringTable keys, so
                            ' the special-property lookup below finds them like any other special
                            ' property.
                            objEnumSpecialProp.Add(StringTable.TitleKey(), objFile.SummaryProperties.Title)
                            objEnumSpecialProp.Add(StringTable.SubjectKey(), objFile.SummaryProperties.Subject)
                            objEnumSpecialProp.Add(StringTable.AuthorKey(), objFile.SummaryProperties.Author)
                            objEnumSpecialProp.Add(StringTable.KeywordsKey(), objFile.SummaryProperties.Keywords)
                            objEnumSpecialProp.Add(StringTable.CommentsKey(), objFile.SummaryProperties.Comments)
                            Dim file As New FileInfo(fileName)
                            objEnumSpecialProp.Add(StringTable.CreatedDateKey(), file.CreationTime)
                            objEnumSpecialProp.Add(StringTable.ModifiedDateKey(), file.LastWriteTime)
                            objEnumSpecialProp.Add(StringTable.ExtensionKey(), file.Extension)
                            Dim files As String() = New String(objFile.CustomProperties.GetItem.Count) {}
                            objFile.CustomProperties.GetItem.Keys.CopyTo(files, 0)

                            'If the CustomProperty Exists in the File Then we are taking it otherwise Allocating Empty Value
                            If Not _inputProperties Is Nothing Then
                                Dim tempCustomDatas As String = ""
                                For i = 0 To _inputProperties.Length - 1
                                    If objFile.CustomProperties.GetItem.ContainsKey(_inputProperties(i).ToLower) Then
                                        strValue = strValue & StringTable.CustomValuePrefix() & objFile.CustomProperties.GetItem(_inputProperties(i).ToLower) & StringTable.QuoteText()
                                    Else
                                        strValue = strValue & StringTable.EmptyCustomValue()
                                    End If
                                Next
                            End If
                            ' Any format other than StringTable.TableFormatName produces one
                            ' delimited text line per file; the table format produces one
                            ' PropertyTable row instead.
                            If (metadataFileFormat.ToLower <> StringTable.TableFormatName()) Then
                                'Getting the value from the Custom Properties and formatting the Values then it stored in the Excel
                                If Not _specificProperties Is Nothing Then
                                    For j As Integer = 0 To _specificProperties.Length - 1
                                        ' z is the index of the separator, and Remove(0, z + 1)
                                        ' drops everything up to and including it; when the
                                        ' separator is absent z is -1 and nothing is removed.
                                        ' TrimStart with an empty array then strips leading white
                                        ' space, so a name made of a prefix, the separator, a
                                        ' space and Title gives the key Title.
                                        z = _specificProperties(j).IndexOf(StringTable.PropertySeparator())
                                        ' Lookup order is special, advanced summary, summary, then
                                        ' custom properties, and the custom lookup uses the whole
                                        ' lower-cased name, prefix included. A name found nowhere
                                        ' still adds its separator, so every line keeps the same
                                        ' field count.
                                        If objEnumSpecialProp.ContainsKey(_specificProperties(j).Remove(0, z + 1).TrimStart(New Char() {})) Then
                                            strString = strString + StringTable.FieldSeparator() + DoubleQoutes(objEnumSpecialProp.Item(_specificProperties(j).Remove(0, z + 1).TrimStart(New Char() {})))
                                        ElseIf objEnumAdvancedSummary.ContainsKey(_specificProperties(j).Remove(0, z + 1).TrimStart(New Char() {})) Then
                                            strString = strString + StringTable.FieldSeparator() + DoubleQoutes(objEnumAdvancedSummary.Item(_specificProperties(j).Remove(0, z + 1).TrimStart(New Char() {})))
                                        ElseIf objEnumSummaryProp.ContainsKey(_specificProperties(j).Remove(0, z + 1).TrimStart(New Char() {})) Then
                                            strString = strString + StringTable.FieldSeparator() + DoubleQoutes(objEnumSummaryProp.Item(_specificProperties(j).Remove(0, z + 1).TrimStart(New Char() {})))
                                        ElseIf objFile.CustomProperties.GetItem.ContainsKey(_specificProperties(j).ToLower) Then
                                            strString = strString + StringTable.FieldSeparator() + DoubleQoutes(objFile.CustomProperties.GetItem(_specificProperties(j).ToLower))
                                        Else
                                            strString = strString + StringTable.FieldSeparator()
                                        End If
                                    Next j
                                End If
                                If Not _specificProperties Is Nothing Then
                                    ' Each line is the quoted file name followed by one
                                    ' separator-prefixed field per requested property.
                                    _gstreamWriter.WriteLine(StringTable.QuoteText() + fileName & StringTable.QuoteText() + strString)
                                Else
                                    ' Without a property list the line holds the quoted file name
                                    ' and the strFC through strFA locals, which are not assigned
                                    ' in this method, so those positions come out empty.
                                    _gstreamWriter.WriteLine(StringTable.QuoteText() + fileName + StringTable.ValueSeparator() + strFC + StringTable.ValueSeparator() + strFT + StringTable.ValueSeparator() + strFP + StringTable.ValueSeparator() + strFKW + StringTable.ValueSeparator() + strFS + StringTable.ValueSeparator() + strFA + StringTable.QuoteText())
                                End If
                                If Err.Number <> 0 Then
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogModuleName(), StringTable.GetFilePropertiesName(), StringTable.WriteEntryError(), Err.Number, Err.Description)
                                End If
                            Else

                                Err.Clear()
                                'Getting the value from the Custom Properties and formatting the Values then it stored in the Excel
                                Dim stringValue As String
                                If Not _specificProperties Is Nothing Then
                                    ' Column 0 takes the file name and column j + 1 the j-th
                                    ' requested property, matching the column layout PropertyTable
                                    ' must already have.
                                    rs = PropertyTable.NewRow()
                                    rs.Item(0) = fileName
                                    For j As Integer = 0 To _specificProperties.Length - 1
                                        z = _specificProperties(j).IndexOf(StringTable.PropertySeparator())
                                        stringValue = ""

                                        ' In this branch only the special-property lookup strips
                                        ' the prefix; the advanced and summary lookups use the
                                        ' name as given, and no white space is trimmed from the
                                        ' key.
                                        If objEnumSpecialProp.ContainsKey(_specificProperties(j).Remove(0, z + 1)) Then
                                            stringValue = FormatQuotes(objEnumSpecialProp.Item(_specificProperties(j).Remove(0, z + 1)))
                                        ElseIf objEnumAdvancedSummary.ContainsKey(_specificProperties(j)) Then
                                            stringValue = FormatQuotes(objEnumAdvancedSummary.Item(_specificProperties(j)))
                                        ElseIf objEnumSummaryProp.ContainsKey(_specificProperties(j)) Then
                                            stringValue = FormatQuotes(objEnumSummaryProp.Item(_specificProperties(j)))
                                        ElseIf objFile.CustomProperties.GetItem.ContainsKey(_specificProperties(j).ToLower) Then
                                            stringValue = (objFile.CustomProperties.GetItem(_specificProperties(j).ToLower))
                                        End If
                                        ' Each value is trimmed, loses a leading double quote,
                                        ' then leading and trailing single quotes, then a leading
                                        ' double quote once more. Example: 'Report' becomes
                                        ' Report, and a property found nowhere stays an empty
                                        ' string.
                                        stringValue = stringValue.Trim.TrimStart(Chr(34))
                                        stringValue = stringValue.Trim.TrimStart("'"c)
                                        stringValue = stringValue.Trim.TrimEnd("'"c)
                                        rs.Item(j + 1) = stringValue.Trim.TrimStart(Chr(34))
                                    Next j
                                    ' The row is added only after every column has been filled,
                                    ' and with no property list no row is added for this file.
                                    PropertyTable.Rows.Add(rs)
                                End If
                                Dim qSheetName As String = metadataFileName.Substring(metadataFileName.LastIndexOf(StringTable.PathSeparator()) + 1)
                                qSheetName = qSheetName.Substring(0, qSheetName.IndexOf(StringTable.ResourceText21()))

                            End If
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogModuleName(), StringTable.GetFilePropertiesName(), StringTable.ReadPropertiesError(), Err.Number, Err.Description)
                        End If
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogModuleName(), StringTable.GetFilePropertiesName(), StringTable.OpenFileError(), Err.Number, Err.Description)
                    End If
                End If
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogModuleName(), StringTable.GetFilePropertiesName(), StringTable.FileAccessError(), Err.Number, Err.Description)
            End If
            fileStream = Nothing
        Else
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogModuleName(), StringTable.GetFilePropertiesName(), StringTable.FileStreamError(), Err.Number, Err.Description)
        End If

        ' This cleanup runs on every path, including after a failed open, and any error it raises
        ' is passed over by Resume Next.
        CallByName(splapp, StringTable.CleanupMethodName(), CallType.Method)
        objFile.Close()
        objEnumSpecialProp.Clear()
        splapp = Nothing


    End Sub

#End Region

    ''' <summary>
    ''' Returns StringFormat.Quotes of the value, or of an empty string when the value is Nothing or
    ''' empty or the call throws; the first branch discards its result and falls through to the
    ''' final Return. Callers pass property objects, so dates and numbers are converted to String on
    ''' the way in.
    ''' </summary>
    Private Function FormatQuotes(ByVal temp As String) As String
        Try
            If String.IsNullOrEmpty(temp) = True Then
                StringFormat.Quotes(String.Empty)

            Else
                Return StringFormat.Quotes(temp)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.HelperLogModuleName(), StringTable.QuotesMethodName(), ex.Message)
        End Try
        Return StringFormat.Quotes(String.Empty)
    End Function

    ''' <summary>
    ''' Same pattern as FormatQuotes, but using StringFormat.DoubleQuotes; GetFileProperties uses it
    ''' to format each field of the text-mode line.
    ''' </summary>
    Private Function DoubleQoutes(ByVal temp As String) As String
        Try
            If String.IsNullOrEmpty(temp) = True Then
                StringFormat.DoubleQuotes(String.Empty)

            Else
                Return StringFormat.DoubleQuotes(temp)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.HelperLogModuleName(), StringTable.DoubleQuotesMethodName(), ex.Message)
        End Try
        Return StringFormat.DoubleQuotes(String.Empty)
    End Function

End Module

''' <summary>
''' Auto lets the runtime bind to the ANSI or the Unicode entry point of ShellExecute, and the
''' declared Integer return is the function's result code.
''' </summary>
Public Class Win32
    ' basic function that displays a document, given its full path
    Public Declare Auto Function ShellExecute Lib "shell32.dll" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
End Class

End Namespace
