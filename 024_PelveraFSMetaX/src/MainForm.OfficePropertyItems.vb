' Builds arrays of ListViewItem rows that label document properties for several file formats, and
' declares XML-serializable classes that map file extensions to property lists. Each
' Get…PropertyItems method follows the same path: it fills an ArrayList with StringTable labels in
' display order, sizes an array to that count, and wraps each label in a ListViewItem with an
' image index fixed for that format. If any step throws, the method writes the exception message
' to ErrorLog.ActiveErrorLogWriter and returns Nothing, so callers must check for Nothing before
' adding the rows. The nested classes carry no logic beyond constructors that create their lists;
' XmlSerializer attributes alone decide the element and attribute names they are written with.
Imports Pelvera.Windows.Application.Logging
Imports System.Xml.Serialization
Imports App

''' <summary>
''' Represent the main form which includes all the functionality.
''' </summary>
Partial Public Class MainForm
    Inherits Form

    Partial Private Class PropertyItemProvider
#Region "General"
        ''' <summary>
        ''' Function which returns the shallow property items.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetGeneralPropertyItems() As ListViewItem()
            ' The whole build sits inside one Try, so the caller gets either the complete
            ' eight-item array or, after a logged exception, Nothing from the final Return; it
            ' never gets a partly filled array.
            Try
                Dim meta As ArrayList
                meta = New ArrayList
                ' Eight labels; their order here is the order of the returned rows. The first five
                ' (lu, lv, mo, lw, lx) also open the pdf list, and four of them open the word and
                ' xls lists.
                meta.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), _
                                            StringTable.lx(), StringTable.acj(), StringTable.ack(), StringTable.acl()})
                ' An upper bound of Count - 1 gives exactly one slot per label, for example
                ' indices 0 to 7 for the eight labels above.
                Dim propertyItem(meta.Count - 1) As ListViewItem
                Dim i As Integer
                For i = 0 To meta.Count - 1
                    ' The second constructor argument is an index into the ImageList of whichever
                    ' ListView receives the item; every general row uses image 46.
                    Dim generalProperty As New ListViewItem(meta(i).ToString, 46)
                    ' Setting Name to the label text lets a ListView find the row by key through
                    ' Items(key), ContainsKey or IndexOfKey; the general, doc and xls builders set
                    ' Name, and the pdf, docx, dotx, dot, dotm and docm builders leave it empty.
                    generalProperty.Name = meta(i).ToString
                    propertyItem(i) = generalProperty
                Next
                Return propertyItem
            Catch ex As Exception
                ' The log entry is built from three StringTable strings and the exception text;
                ' each builder passes its own pair of strings, except dot, dotm and docm, which
                ' share one pair.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.acm(), _
                                                         StringTable.acn(), ex.Message)
            End Try
            ' Reached only after the Catch block has logged an exception.
            Return Nothing
        End Function

#End Region

        ''Function which returns the pdf property items.
        Public Function GetpdfPropertyItems() As ListViewItem()
            ' Same pattern as the general list, with a longer pdf label set and no Name on the
            ' rows.
            Try
                Dim propertyItem() As ListViewItem, meta As ArrayList
                meta = New ArrayList
                ' Twenty-three labels: the five shared general labels, nine from abq through aby,
                ' ox (also used in the word lists), then abz through acg.
                meta.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), _
                                            StringTable.lx(), StringTable.abq(), StringTable.abr(), StringTable.abs(), _
                                            StringTable.abt(), StringTable.abu(), StringTable.abv(), StringTable.abw(), StringTable.abx(), StringTable.aby(), _
                                            StringTable.ox(), StringTable.abz(), StringTable.aca(), _
                                            StringTable.acb(), StringTable.acc(), StringTable.acd(), StringTable.ace(), _
                                            StringTable.acf(), StringTable.acg()})
                ' ReDim sizes the array to 23 slots, indices 0 to 22, matching the ArrayList.
                ReDim propertyItem(meta.Count - 1)
                Dim i As Integer
                For i = 0 To meta.Count - 1
                    ' Every pdf row uses image 7 and keeps an empty Name, so key lookups do not
                    ' find these rows.
                    Dim documentProperty As New ListViewItem(meta(i).ToString, 7)
                    propertyItem(i) = documentProperty
                Next
                Return propertyItem
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.ach(), _
                                                         StringTable.aci(), ex.Message)
            End Try
            Return Nothing
        End Function

        ''Function which returns the doc propertyItems.
        Public Function GetdocPropertyItems() As ListViewItem()
            Try
                Dim propertyGroup As New ListViewGroup(StringTable.jl(), StringTable.jl())
                Dim propertyItem() As ListViewItem, meta As ArrayList
                meta = New ArrayList
                ' Twenty-five labels. The docx, dotx, dot, dotm and docm builders repeat this
                ' exact list in the same order, so a label added here appears only in the doc rows
                ' unless it is also copied into those five methods.
                meta.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), _
                                            StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), _
                                            StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.aba(), _
                                            StringTable.abb(), StringTable.abc(), StringTable.pb(), StringTable.pc(), _
                                            StringTable.aar(), StringTable.abd(), StringTable.xp(), StringTable.abe(), _
                                            StringTable.pd(), StringTable.abf(), StringTable.abg(), StringTable.abh()})
                ' Twenty-five slots, indices 0 to 24.
                ReDim propertyItem(meta.Count - 1)
                Dim i As Integer
                For i = 0 To meta.Count - 1
                    ' Doc rows use image 0 and, like the xls rows, also carry the label as Name.
                    Dim wordProperty As New ListViewItem(meta(i).ToString, 0)
                    wordProperty.Name = meta(i).ToString
                    propertyItem(i) = wordProperty
                Next
                Return propertyItem
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.abo(), _
                                                         StringTable.abp(), ex.Message)
            End Try
            Return Nothing
        End Function

        ''Function which returns the docx propertyItems.
        Public Function GetdocXPropertyItems() As ListViewItem()
            Try
                Dim meta As ArrayList
                meta = New ArrayList
                ' The same twenty-five labels as the doc list; only the image index differs.
                meta.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), _
                                            StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), _
                                            StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.aba(), _
                                            StringTable.abb(), StringTable.abc(), StringTable.pb(), StringTable.pc(), _
                                            StringTable.aar(), StringTable.abd(), StringTable.xp(), StringTable.abe(), _
                                            StringTable.pd(), StringTable.abf(), StringTable.abg(), StringTable.abh()})
                Dim propertyItem(meta.Count - 1) As ListViewItem
                Dim i As Integer
                For i = 0 To meta.Count - 1
                    ' Docx rows use image 3 and no Name.
                    Dim wordProperty As New ListViewItem(meta(i).ToString, 3)
                    propertyItem(i) = wordProperty
                Next
                Return propertyItem
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.abm(), _
                                                         StringTable.abn(), ex.Message)
            End Try
            Return Nothing
        End Function

        ''Function which returns the dotx propertyItem.
        Public Function GetdotXPropertyItems() As ListViewItem()
            Try
                Dim meta As ArrayList ''ArrayList is used for listing  all properties.
                meta = New ArrayList
                meta.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), _
                                            StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), _
                                            StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.aba(), _
                                            StringTable.abb(), StringTable.abc(), StringTable.pb(), StringTable.pc(), _
                                            StringTable.aar(), StringTable.abd(), StringTable.xp(), StringTable.abe(), _
                                            StringTable.pd(), StringTable.abf(), StringTable.abg(), StringTable.abh()})
                Dim propertyItem(meta.Count - 1) As ListViewItem
                Dim i As Integer
                For i = 0 To meta.Count - 1
                    ' Dotx rows use image 25 and no Name.
                    Dim wordProperty As New ListViewItem(meta(i).ToString, 25)
                    propertyItem(i) = wordProperty
                Next
                Return propertyItem
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.abk(), _
                                                         StringTable.abl(), ex.Message)
            End Try
            Return Nothing
        End Function

        ''Function which returns the dot propertyItem.
        Public Function GetdotPropertyItems() As ListViewItem()
            Try
                Dim meta As ArrayList
                meta = New ArrayList
                meta.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), _
                                            StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), _
                                            StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.aba(), _
                                            StringTable.abb(), StringTable.abc(), StringTable.pb(), StringTable.pc(), _
                                            StringTable.aar(), StringTable.abd(), StringTable.xp(), StringTable.abe(), _
                                            StringTable.pd(), StringTable.abf(), StringTable.abg(), StringTable.abh()})
                Dim propertyItem(meta.Count - 1) As ListViewItem
                Dim i As Integer
                For i = 0 To meta.Count - 1
                    ' Dot rows use image 29 and no Name.
                    Dim wordProperty As New ListViewItem(meta(i).ToString, 29)
                    propertyItem(i) = wordProperty
                Next
                Return propertyItem
            Catch ex As Exception
                ' This string pair is also used by the dotm and docm builders, so log entries from
                ' these three methods carry the same two strings and differ only in the exception
                ' message.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.abi(), _
                                                         StringTable.abj(), ex.Message)
            End Try
            Return Nothing
        End Function

        ''Function which returns the dotM propertyItem.
        Public Function GetdotMPropertyItems() As ListViewItem()
            Try
                Dim meta As ArrayList
                meta = New ArrayList
                meta.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), _
                                            StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), _
                                            StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.aba(), _
                                            StringTable.abb(), StringTable.abc(), StringTable.pb(), StringTable.pc(), _
                                            StringTable.aar(), StringTable.abd(), StringTable.xp(), StringTable.abe(), _
                                            StringTable.pd(), StringTable.abf(), StringTable.abg(), StringTable.abh()})
                Dim propertyItem(meta.Count - 1) As ListViewItem
                Dim i As Integer
                For i = 0 To meta.Count - 1
                    ' Dotm rows use image 30 and no Name.
                    Dim wordProperty As New ListViewItem(meta(i).ToString, 30)
                    propertyItem(i) = wordProperty
                Next
                Return propertyItem
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.abi(), _
                                                         StringTable.abj(), ex.Message)
            End Try
            Return Nothing
        End Function

        ''Function which returns the docm propertyItem.
        Public Function GetdocMPropertyItems() As ListViewItem()
            Try
                Dim meta As ArrayList
                meta = New ArrayList
                meta.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), _
                                            StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), _
                                            StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.aba(), _
                                            StringTable.abb(), StringTable.abc(), StringTable.pb(), StringTable.pc(), _
                                            StringTable.aar(), StringTable.abd(), StringTable.xp(), StringTable.abe(), _
                                            StringTable.pd(), StringTable.abf(), StringTable.abg(), StringTable.abh()})
                Dim propertyItem(meta.Count - 1) As ListViewItem
                Dim i As Integer
                For i = 0 To meta.Count - 1
                    ' Docm rows use image 31 and no Name.
                    Dim wordProperty As New ListViewItem(meta(i).ToString, 31)
                    propertyItem(i) = wordProperty
                Next
                Return propertyItem
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.abi(), _
                                                         StringTable.abj(), ex.Message)
            End Try
            Return Nothing
        End Function

        ''Function which returns the xls propertyItems.
        Public Function GetxlsPropertyItems() As ListViewItem()
            Try
                Dim propertyItem() As ListViewItem, meta As ArrayList
                meta = New ArrayList
                ' Sixteen labels: the word list without aba, abb, abc, abd, xp, abe, abf, abg and
                ' abh, and with pb, pc, pd and aar in a different order, so the xls rows are not a
                ' prefix of the doc rows.
                meta.AddRange(New String() {StringTable.lu(), StringTable.lv(), StringTable.mo(), StringTable.lw(), _
                                            StringTable.mp(), StringTable.lx(), StringTable.ov(), StringTable.ow(), _
                                            StringTable.ox(), StringTable.oy(), StringTable.oz(), StringTable.pa(), StringTable.pb(), _
                                            StringTable.pc(), StringTable.pd(), StringTable.aar()})
                ' Sixteen slots, indices 0 to 15.
                ReDim propertyItem(meta.Count - 1)
                Dim i As Integer
                For i = 0 To meta.Count - 1
                    ' Xls rows use image 1 and carry the label as Name for key lookup.
                    Dim xlsproperty As New ListViewItem(meta(i).ToString, 1)
                    xlsproperty.Name = meta(i).ToString
                    propertyItem(i) = xlsproperty
                Next
                Return propertyItem
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ji(), StringTable.aay(), _
                                                         StringTable.aaz(), ex.Message)
            End Try
            Return Nothing
        End Function
    End Class
    ''' <summary>
    ''' One extension entry: the extension is written as an XML attribute on the element, and its
    ''' properties are written as a Properties element holding one PropertyDetails element per list
    ''' entry.
    ''' </summary>
    Public Class FileExtensionsAndProperties
        <XmlAttribute("FileExtension")> Public FileExtension As String
        ''' <summary>
        ''' The ArrayList is untyped, so the attributes set only the element names, not the type of
        ''' the entries.
        ''' </summary>
        <XmlArray("Properties"), XmlArrayItem("PropertyDetails")> Public FileExtensionProperties As ArrayList
        Public Sub New()
            ' The list is created here so that a new instance, or one that XmlSerializer builds
            ' through this parameterless constructor, can take Add calls without a null check.
            FileExtensionProperties = New ArrayList
        End Sub
    End Class
    ''' <summary>
    ''' It produces the same XML shape as FileExtensionsAndProperties: the same attribute name and
    ''' the same Properties and PropertyDetails element names, even though the field is named
    ''' PropertyDetails.
    ''' </summary>
    Public Class FilePropertyValues
        <XmlAttribute("FileExtension")> Public FileExtension As String
        <XmlArray("Properties"), XmlArrayItem("PropertyDetails")> Public PropertyDetails As ArrayList
        Public Sub New()
            PropertyDetails = New ArrayList
        End Sub
    End Class
    ''' <summary>
    ''' The XmlType gives this type the XML name Favorites in the namespace shown, rather than its
    ''' class name.
    ''' </summary>
    <XmlType("Favorites", Namespace:="http://schemas.example/SPListX/metadatasettings/"), Serializable()>
    Public Class FileProperties
        ''' <summary>
        ''' Each FilePropertyValues is written as an Extension element inside an Extensions wrapper.
        ''' </summary>
        <XmlArray("Extensions"), XmlArrayItem("Extension")> Public Extensions As List(Of FilePropertyValues)
        Public Sub New()
            ' Starts empty, so a fresh instance serializes to an empty Extensions element.
            Extensions = New List(Of FilePropertyValues)
        End Sub
    End Class
    ''Serialization for Favorites.
    <XmlType("Favorites", Namespace:="http://schemas.example/SPListX/metadatasettings/"), Serializable()>
    Public Class Favorites
        ''' <summary>
        ''' Same wrapper and item names as FileProperties, but the entries are
        ''' FileExtensionsAndProperties, whose list field carries a different name.
        ''' </summary>
        <XmlArray("Extensions"), XmlArrayItem("Extension")> Public Extensions As List(Of FileExtensionsAndProperties)
        Public Sub New()
            ' Created here so that entries can be added to a fresh instance without a null check.
            Extensions = New List(Of FileExtensionsAndProperties)
        End Sub
    End Class

    ''This serialization dims the variables for all the extensions so that the file properties are stored for individual extensions.
    <XmlRoot("FileTypes", Namespace:="http://schemas.example/SPListX/AddFavorites")>
    Public Class ExtractMetadataToXml
        ''' <summary>
        ''' Only this field has an XmlArray attribute, so its wrapper element is named Metadata; for
        ''' every later field the wrapper takes the field's own name. Each entry is written as a Doc
        ''' element (capital D, unlike the field name). Every field is created as an empty
        ''' ArrayList, so none is null when an instance is serialized.
        ''' </summary>
        <XmlArrayItem("Doc"), XmlArray("Metadata")> Public doc As New ArrayList
        ''' <summary>
        ''' With no XmlArray, the wrapper element is named after the field (xls), and each entry is
        ''' also written as xls.
        ''' </summary>
        <XmlArrayItem("xls")> Public xls As New ArrayList
        ''' <summary>
        ''' The item name Ppt differs in case from the wrapper name ppt, which comes from the field.
        ''' </summary>
        <XmlArrayItem("Ppt")> Public ppt As New ArrayList
        <XmlArrayItem("pps")> Public pps As New ArrayList
        <XmlArrayItem("docx")> Public docx As New ArrayList
        <XmlArrayItem("xlsx")> Public xlsx As New ArrayList
        <XmlArrayItem("pptx")> Public pptx As New ArrayList
        <XmlArrayItem("ppsx")> Public ppsx As New ArrayList
        <XmlArrayItem("pot")> Public pot As New ArrayList
        <XmlArrayItem("dot")> Public dot As New ArrayList
        <XmlArrayItem("potx")> Public potx As New ArrayList
        <XmlArrayItem("xltx")> Public xltx As New ArrayList
        <XmlArrayItem("xltm")> Public xltm As New ArrayList
        <XmlArrayItem("dotx")> Public dotx As New ArrayList
        <XmlArrayItem("docm")> Public docm As New ArrayList
        <XmlArrayItem("dotm")> Public dotm As New ArrayList
        <XmlArrayItem("xlsb")> Public xlsb As New ArrayList
        <XmlArrayItem("xlsm")> Public xlsm As New ArrayList
        <XmlArrayItem("odg")> Public odg As New ArrayList
        <XmlArrayItem("odp")> Public odp As New ArrayList
        <XmlArrayItem("odt")> Public odt As New ArrayList
        <XmlArrayItem("ods")> Public ods As New ArrayList
        <XmlArrayItem("ott")> Public ott As New ArrayList
        <XmlArrayItem("vsd")> Public vsd As New ArrayList
        ''' <summary>
        ''' Wrapper and item elements are both named fennodex, following the same field-name rule as
        ''' the extensions around it.
        ''' </summary>
        <XmlArrayItem("fennodex")> Public fennodex As New ArrayList
        <XmlArrayItem("pdf")> Public pdf As New ArrayList
        <XmlArrayItem("psd")> Public psd As New ArrayList
        <XmlArrayItem("ai")> Public ai As New ArrayList
        <XmlArrayItem("jpg")> Public jpg As New ArrayList
        <XmlArrayItem("tif")> Public tif As New ArrayList
        <XmlArrayItem("png")> Public png As New ArrayList
        <XmlArrayItem("gif")> Public gif As New ArrayList
        <XmlArrayItem("bmp")> Public bmp As New ArrayList
        <XmlArrayItem("emf")> Public emf As New ArrayList
        <XmlArrayItem("wmf")> Public wmf As New ArrayList
        <XmlArrayItem("ico")> Public ico As New ArrayList
        <XmlArrayItem("eml")> Public eml As New ArrayList
        <XmlArrayItem("msg")> Public msg As New ArrayList
        <XmlArrayItem("oft")> Public oft As New ArrayList
        <XmlArrayItem("url")> Public url As New ArrayList
        <XmlArrayItem("mht")> Public mht As New ArrayList
        <XmlArrayItem("xps")> Public xps As New ArrayList
        <XmlArrayItem("zip")> Public zip As New ArrayList
        <XmlArrayItem("wma")> Public wma As New ArrayList
        <XmlArrayItem("wmv")> Public wmv As New ArrayList
        ''' <summary>
        ''' This is the last of the forty-six per-extension lists; because each has its own field,
        ''' writing a new extension requires a new field with its own XmlArrayItem name.
        ''' </summary>
        <XmlArrayItem("mp3")> Public mp3 As New ArrayList
    End Class
End Class
