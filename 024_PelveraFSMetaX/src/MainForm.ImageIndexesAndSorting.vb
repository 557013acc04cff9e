' Supplies icon indexes, property-name lists and list-view sorting helpers. Each
' GetXxxPropertyItems function turns a fixed sequence of App.StringTable strings into ListViewItem
' rows that all share one icon from ImageIndexTag. On any exception it writes to
' ErrorLog.ActiveErrorLogWriter and returns Nothing. For sorting, SortWrapper pairs a row with a
' column index, and SortComparer orders wrappers by that column's text. ColHeader is a column
' header that carries an ascending flag, which a caller can hand to SortComparer's constructor.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports System.ComponentModel
Imports Pelvera.Windows.FileSystem
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each value is passed as the imageIndex argument of ListViewItem, so it must equal the
    ''' position of the matching icon in the image list. Renumbering or inserting a member shifts
    ''' every later icon. Names such as xltX are used as declared.
    ''' </summary>
    Private Enum ImageIndexTag
        doc = 0
        xls = 1
        ppt = 2
        docx = 3
        xlsx = 4
        pptx = 5
        pps = 6
        pdf = 7
        jpg = 8
        tif = 9
        png = 10
        gif = 11
        bmp = 12
        emf = 13
        wmf = 14
        ico = 15
        eml = 16
        wma = 17
        wmv = 18
        mp3 = 19
        msg = 20
        oft = 21
        psd = 22
        ai = 23
        potx = 24
        dotx = 25
        ppsx = 26
        xltX = 27
        pot = 28
        dot = 29
        dotm = 30
        docm = 31
        xlsm = 32
        xlsb = 33
        url = 34
        xltm = 35
        mht = 36
        zip = 37
        xps = 38
        odg = 39
        odt = 40
        odp = 41
        ods = 42
        general = 43
    End Enum

    Partial Private Class PropertyItemProvider
        ''' <summary>
        ''' Builds 40 rows, one per string, in the order listed, each with icon index 21 (oft). The
        ''' list order is the display order, so reordering the array changes the rows.
        ''' </summary>
        Public Function GetOftPropertyItems() As ListViewItem()
            Try
                Dim lstprop As New ArrayList
                lstprop.AddRange(New String() {App.StringTable.lu(), App.StringTable.lw(), _
                                               App.StringTable.mp(), App.StringTable.lx(), _
                                               App.StringTable.lv(), App.StringTable.nd(), _
                                               App.StringTable.ne(), App.StringTable.nf(), _
                                               App.StringTable.ng(), App.StringTable.nh(), _
                                               App.StringTable.ni(), App.StringTable.nj(), _
                                               App.StringTable.nk(), App.StringTable.nl(), _
                                               App.StringTable.nm(), App.StringTable.nn(), _
                                               App.StringTable.no(), App.StringTable.np(), _
                                               App.StringTable.nq(), App.StringTable.nr(), _
                                               App.StringTable.ns(), App.StringTable.nt(), _
                                               App.StringTable.nu(), App.StringTable.nv(), _
                                               App.StringTable.nw(), App.StringTable.nx(), _
                                               App.StringTable.lz(), App.StringTable.ny(), _
                                               App.StringTable.nz(), App.StringTable.oa(), _
                                               App.StringTable.ob(), App.StringTable.oc(), _
                                               App.StringTable.od(), App.StringTable.oe(), _
                                               App.StringTable.[of](), App.StringTable.og(), _
                                               App.StringTable.oh(), App.StringTable.oi(), _
                                               App.StringTable.oj(), App.StringTable.ok()})
                ' VB gives the upper bound here, not the length, so Count - 1 makes exactly Count
                ' slots. With the 40 strings above the bounds are 0 to 39, matching the loop.
                Dim setiprop(lstprop.Count - 1) As ListViewItem
                For itmcnt As Integer = 0 To lstprop.Count - 1
                    ' The ArrayList holds Object, so ToString recovers the string. The enum
                    ' converts to the Integer image index.
                    setiprop(itmcnt) = New ListViewItem(lstprop.Item(itmcnt).ToString, ImageIndexTag.oft)
                Next
                Return setiprop

            Catch ex As Exception
                ' On failure the caller gets Nothing, not an empty array, so any code that
                ' iterates the result must test for Nothing first.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(App.StringTable.ji(), App.StringTable.ol(), New Object() {App.StringTable.om(), ex.Message})
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Same pattern with 14 strings and icon index 22 (psd). For example, Count is 14, the
        ''' array bounds are 0 to 13, and every row uses image 22.
        ''' </summary>
        Public Function GetPsdPropertyItems() As ListViewItem()
            Try
                Dim lstprop As New ArrayList
                lstprop.AddRange(New String() {App.StringTable.lu(), App.StringTable.mo(), _
                                               App.StringTable.lw(), App.StringTable.mp(), _
                                               App.StringTable.lx(), App.StringTable.lv(), _
                                               App.StringTable.mw(), App.StringTable.mx(), _
                                               App.StringTable.my(), App.StringTable.mz(), _
                                               App.StringTable.na(), App.StringTable.mr(), _
                                               App.StringTable.ms(), App.StringTable.mt()})
                Dim setiprop(lstprop.Count - 1) As ListViewItem
                For itmcnt As Integer = 0 To lstprop.Count - 1
                    setiprop(itmcnt) = New ListViewItem(lstprop.Item(itmcnt).ToString, ImageIndexTag.psd)
                Next
                Return setiprop

            Catch ex As Exception
                ' Logs with its own pair of string-table entries so the failing builder can be
                ' told apart from the others, then falls through to return Nothing.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(App.StringTable.ji(), App.StringTable.nb(), New Object() {App.StringTable.nc(), ex.Message})
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Same pattern with 9 strings and icon index 23 (ai). The list shares several entries with
        ''' the psd list but adds mq and leaves out others.
        ''' </summary>
        Public Function GetAiPropertyItems() As ListViewItem()
            Try
                Dim lstprop As New ArrayList
                lstprop.AddRange(New String() {App.StringTable.lu(), App.StringTable.mo(), _
                                               App.StringTable.lw(), App.StringTable.mp(), _
                                               App.StringTable.lx(), App.StringTable.mq(), _
                                               App.StringTable.mr(), App.StringTable.ms(), _
                                               App.StringTable.mt()})
                Dim setiprop(lstprop.Count - 1) As ListViewItem
                For itmcnt As Integer = 0 To lstprop.Count - 1
                    setiprop(itmcnt) = New ListViewItem(lstprop.Item(itmcnt).ToString, ImageIndexTag.ai)
                Next
                Return setiprop

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(App.StringTable.ji(), App.StringTable.mu(), New Object() {App.StringTable.mv(), ex.Message})
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Same pattern with 7 strings from the mg to mm range and icon index 34 (url). Unlike the
        ''' other builders, it does not start with lu.
        ''' </summary>
        Public Function GetUrlPropertyItems() As ListViewItem()
            Try
                Dim lstprop As New ArrayList
                lstprop.AddRange(New String() {App.StringTable.mg(), App.StringTable.mh(), _
                                               App.StringTable.mi(), App.StringTable.mj(), _
                                               App.StringTable.mk(), App.StringTable.ml(), _
                                               App.StringTable.mm()})
                Dim setiprop(lstprop.Count - 1) As ListViewItem
                For itmcnt As Integer = 0 To lstprop.Count - 1
                    setiprop(itmcnt) = New ListViewItem(lstprop.Item(itmcnt).ToString, ImageIndexTag.url)
                Next
                Return setiprop

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(App.StringTable.ji(), App.StringTable.mn(), New Object() {App.StringTable.mf(), ex.Message})
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Same pattern with 10 strings and icon index 36 (mht). Its log call reuses mf as the
        ''' first argument, as the url builder does.
        ''' </summary>
        Public Function GetMhtPropertyItems() As ListViewItem()
            Try
                Dim lstprop As New ArrayList
                lstprop.AddRange(New String() {App.StringTable.lu(), App.StringTable.lv(), _
                                               App.StringTable.lw(), App.StringTable.lx(), _
                                               App.StringTable.ly(), App.StringTable.lz(), _
                                               App.StringTable.ma(), App.StringTable.mb(), _
                                               App.StringTable.mc(), App.StringTable.md()})
                Dim setiprop(lstprop.Count - 1) As ListViewItem
                For itmcnt As Integer = 0 To lstprop.Count - 1
                    setiprop(itmcnt) = New ListViewItem(lstprop.Item(itmcnt).ToString, ImageIndexTag.mht)
                Next
                Return setiprop

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(App.StringTable.ji(), App.StringTable.[me](), New Object() {App.StringTable.mf(), ex.Message})
            End Try
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Wraps a row so an IComparer can sort by any one column without the row itself knowing which
    ''' column is active.
    ''' </summary>
    Public Class SortWrapper
        Friend ListItem As ListViewItem
        Friend ColumnIndex As Integer
        Public Sub New(ByVal Item As ListViewItem, ByVal iColumn As Integer)
            Me.ListItem = Item
            Me.ColumnIndex = iColumn
        End Sub
        Public ReadOnly Property Text() As String
            Get
                ' Reading a column the row lacks throws, because SubItems is indexed directly.
                ' ColumnIndex must be less than the row's SubItems count, and column 0 is the
                ' item's own text.
                Return ListItem.SubItems(ColumnIndex).Text
            End Get
        End Property
        ''' <summary>
        ''' Orders SortWrapper objects by the text of their chosen column. Both arguments must be
        ''' SortWrapper, or the CType casts throw InvalidCastException.
        ''' </summary>
        Public Class SortComparer
            Implements IComparer
            Private _ascending2 As Boolean
            Public Sub New(ByVal asc As Boolean)
                _ascending2 = asc
            End Sub
            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
                Dim xSort As SortWrapper = CType(x, SortWrapper)
                Dim ySort As SortWrapper = CType(y, SortWrapper)

                ' Each side reads its own ColumnIndex. The comparison is only meaningful when both
                ' wrappers point at the same column.
                Dim xText As String = xSort.ListItem.SubItems(xSort.ColumnIndex).Text
                Dim yText As String = ySort.ListItem.SubItems(ySort.ColumnIndex).Text
                ' String.CompareTo compares culture-sensitively, and the sign is flipped for
                ' descending order. For example, "apple" against "banana" gives a negative result
                ' when ascending, and multiplying by -1 makes it positive when descending, so
                ' "banana" sorts first. Numbers stored as text sort as text, so "10" comes before
                ' "9".
                Return xText.CompareTo(yText) * IIf(_ascending2, 1, -1)
            End Function
        End Class
    End Class

    ''' <summary>
    ''' A column header that also remembers a sort direction, so the direction can be toggled and
    ''' read per column.
    ''' </summary>
    Public Class ColHeader : Inherits ColumnHeader
        ''' <summary>
        ''' This is a public mutable field, so a caller can flip it on each header click before
        ''' building a SortComparer with it.
        ''' </summary>
        Public ascending As Boolean
        Public Sub New(ByVal text As String, ByVal width As Integer, ByVal align As HorizontalAlignment, ByVal asc As Boolean)
            Me.Text = text
            ' Width and TextAlign are set on the base ColumnHeader. The header has no other state,
            ' so these three values plus the flag make up the whole header.
            MyBase.Width = width
            MyBase.TextAlign = align
            ascending = asc
        End Sub
    End Class
End Class
