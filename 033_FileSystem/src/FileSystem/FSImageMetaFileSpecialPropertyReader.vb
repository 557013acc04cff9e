' Loads an image file as a Metafile and exposes its pixel size, pixel format, frame count and
' resolution, with Dispose releasing the image. Load or cast failures are logged rather than
' thrown, which leaves _image as Nothing. Callers should therefore read the properties only after
' a successful construction, and call Dispose when done.
Imports System.Text

Imports Pelvera.Windows.Application.Logging

Namespace FileSystem

    Friend Class FSImageMetaFileSpecialPropertyReader : Implements IDisposable

#Region "Private Variables"

        Dim _image As System.Drawing.Imaging.Metafile
        Dim _imageProperty As System.Drawing.Imaging.PropertyItem
        Dim _encoding As System.Text.ASCIIEncoding = System.Text.ASCIIEncoding.ASCII
        Dim _imageFileName As String = Nothing

#End Region

#Region "Constructor"

        Public Sub New(ByVal Filename As String)
            Dim loadedImage As System.Drawing.Image = Nothing
            Try
                loadedImage = System.Drawing.Image.FromFile(Filename)
                ' The cast raises an exception when the file loads as a non-metafile image, so the
                ' load itself can succeed while construction still fails.
                _image = CType(loadedImage, System.Drawing.Imaging.Metafile)
            Catch ex As System.Exception
                ' Disposes only an image that loaded but failed the cast, since it was never
                ' stored in _image and Dispose could not release it later.
                If loadedImage IsNot Nothing AndAlso _image Is Nothing Then loadedImage.Dispose()
                ErrorLog.ActiveErrorLogWriter.WriteToLog(FSResourceAnalysers.FSDImageMetaFile_StorageType, FSResourceAnalysers.FSDImaegMetaFileConstructorErrorCaption + ex.Message)
            End Try
        End Sub

#End Region

#Region "Public Properties"

        Public ReadOnly Property Width() As String
            Get
                Return _image.Width & FSResourceAnalysers.FSDImageMetaFileWidthUnit
            End Get
        End Property

        Public ReadOnly Property PixelFormat() As System.Drawing.Imaging.PixelFormat
            Get
                Return _image.PixelFormat
            End Get
        End Property

        Public ReadOnly Property Height() As String
            Get
                Return _image.Height & FSResourceAnalysers.FSDImageMetaFileWidthUnit
            End Get
        End Property

        Public ReadOnly Property FrameCount() As Integer
            Get
                Dim dimensionIDs() As Guid = _image.FrameDimensionsList
                ' Counts frames along the first listed frame dimension only.
                Dim objGuid As System.Drawing.Imaging.FrameDimension = New System.Drawing.Imaging.FrameDimension(dimensionIDs(0))
                Return _image.GetFrameCount(objGuid)
            End Get
        End Property

        Public Property VerticalResolution() As UInt32
            Get
                ' The Single resolution is rounded to the nearest whole number, so 95.6 dpi reads
                ' as 96.
                Return CType(_image.VerticalResolution, UInt32)
            End Get
            Set(ByVal Value As UInt32)
            End Set
        End Property

        Public Property HorizontalResolution() As UInt32
            Get
                Return CType(_image.HorizontalResolution, UInt32)
            End Get
            Set(ByVal Value As UInt32)
            End Set
        End Property

        Public ReadOnly Property Dimensions() As String
            Get
                ' Concatenates the two unit-suffixed strings around the delimiter, so a 640 by 480
                ' image yields 640, unit, delimiter, 480, unit.
                Return Width & FSResourceAnalysers.FSDImageMetaFileDimensionDelimeter & Height
            End Get
        End Property

#End Region

#Region "Public Functions"

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                ' Any exception here, including one from an image that never loaded, is logged and
                ' not rethrown.
                _image.Dispose()
            Catch ex As System.Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(FSResourceAnalysers.FSDImageMetaFile_StorageType, FSResourceAnalysers.FSDImaegDisposing, FSResourceAnalysers.FSDImageMetaFileDisposeErrorCaption + ex.Message)
            End Try
        End Sub

#End Region

    End Class

End Namespace
