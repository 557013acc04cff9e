' Wraps a metafile loaded from disk and exposes its size, pixel format, resolution and frame
' count, with width and height returned as text. The constructor loads the image once and every
' property reads that single instance, so the properties rely on a successful load. Dispose
' releases the image and logs any failure there instead of raising it.
Imports Microsoft.VisualBasic.FileIO
Imports System.Text
Imports System.Drawing.Imaging
Imports Pelvera.Windows.Application.Logging
Namespace App.Documents
Friend Class MetafileInfo
    Implements IDisposable
    Private objImage As Metafile
    Private oImageProperties As System.Drawing.Imaging.PropertyItem
    Private oAnsi As System.Text.ASCIIEncoding = CType(System.Text.Encoding.ASCII, System.Text.ASCIIEncoding)
    Private imgInfo As String = Nothing
    Public Sub New(ByVal Filename As String)
        Dim loadedImage As System.Drawing.Image = Nothing
        Try
            ' FromFile accepts any image format, but the cast to Metafile on the next line throws
            ' for other image types, so only metafiles are kept; on any failure objImage stays
            ' Nothing.
            loadedImage = System.Drawing.Image.FromFile(Filename)
            objImage = CType(loadedImage, Metafile)
        Catch ex As Exception
            ' Disposes an image that was decoded before a failed cast so it is not left open; the
            ' error is logged and not rethrown.
            If loadedImage IsNot Nothing Then loadedImage.Dispose()
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText744(), StringTable.LookupText747() & ex.Message)
        End Try
    End Sub


    Public ReadOnly Property Width() As String
        Get
            ' Appends a suffix from the string table to the numeric width, so a width of 640
            ' becomes 640 followed by that suffix.
            Return objImage.Width & StringTable.LookupText244()
        End Get
    End Property


    Public ReadOnly Property PixelFormat() As System.Drawing.Imaging.PixelFormat
        Get
            Return objImage.PixelFormat
        End Get
    End Property

    Public ReadOnly Property Height() As String
        Get
            Return objImage.Height & StringTable.LookupText244()
        End Get
    End Property

    Public ReadOnly Property FrameCount() As Integer
        Get
            ' Counts frames along the first dimension that the image reports.
            Dim Guids() As Guid = objImage.FrameDimensionsList
            Dim dimension As New FrameDimension(Guids(0))
            Return objImage.GetFrameCount(dimension)
        End Get
    End Property

    Public Property VerticalResolution() As UInteger
        Get
            ' CUInt rounds the floating-point resolution to the nearest unsigned integer.
            Return CUInt(objImage.VerticalResolution)
        End Get
        Set(ByVal value As UInteger)
        End Set
    End Property

    Public Property HorizontalResolution() As UInteger
        Get
            Return CUInt(objImage.HorizontalResolution)
        End Get
        Set(ByVal value As UInteger)
        End Set
    End Property
    Public ReadOnly Property Dimensions() As String
        Get
            ' Both parts already carry their suffix and are joined by a separator from the string
            ' table.
            Return Me.Width & StringTable.LookupText243() & Me.Height
        End Get
    End Property


    Public Sub Dispose() Implements System.IDisposable.Dispose
        Try
            objImage.Dispose()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText744(), StringTable.LookupText745(), StringTable.LookupText746() & ex.Message)
        End Try
    End Sub
End Class
End Namespace
