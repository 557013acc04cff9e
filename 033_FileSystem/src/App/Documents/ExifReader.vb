Imports System.Drawing.Imaging

Namespace App.Documents

''' <summary>
''' Reads the EXIF and TIFF tags of an image (JPEG, TIFF, PNG, GIF, BMP) from its property items.
''' Each tag property gives the tag's value: text for ASCII tags, a number for one numeric or
''' rational value, an array for several, the raw bytes for undefined data, and an empty string
''' when the image does not hold the tag.
''' </summary>
Friend Class ExifReader
    Implements IDisposable

    Private _image As Image
    Private ReadOnly _items As New Dictionary(Of Integer, PropertyItem)()

    Public Sub New(ByVal fileName As String)
        Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim buffer As New MemoryStream()
            stream.CopyTo(buffer)
            buffer.Position = 0
            _image = Image.FromStream(buffer, False, False)
        End Using
        For Each item As PropertyItem In _image.PropertyItems
            _items(item.Id) = item
        Next
    End Sub

    Private Function TagValue(ByVal id As Integer) As Object
        Dim item As PropertyItem = Nothing
        If Not _items.TryGetValue(id, item) OrElse item.Value Is Nothing Then
            Return String.Empty
        End If
        Dim data As Byte() = item.Value
        Dim values As New List(Of Object)()
        Select Case item.Type
            Case 2
                Return System.Text.Encoding.ASCII.GetString(data).TrimEnd(ControlChars.NullChar)
            Case 1
                For i As Integer = 0 To data.Length - 1
                    values.Add(data(i))
                Next
            Case 3
                For i As Integer = 0 To data.Length - 2 Step 2
                    values.Add(BitConverter.ToUInt16(data, i))
                Next
            Case 4
                For i As Integer = 0 To data.Length - 4 Step 4
                    values.Add(BitConverter.ToUInt32(data, i))
                Next
            Case 9
                For i As Integer = 0 To data.Length - 4 Step 4
                    values.Add(BitConverter.ToInt32(data, i))
                Next
            Case 5
                For i As Integer = 0 To data.Length - 8 Step 8
                    Dim denominator As UInteger = BitConverter.ToUInt32(data, i + 4)
                    values.Add(If(denominator = 0UI, 0.0, BitConverter.ToUInt32(data, i) / denominator))
                Next
            Case 10
                For i As Integer = 0 To data.Length - 8 Step 8
                    Dim denominator As Integer = BitConverter.ToInt32(data, i + 4)
                    values.Add(If(denominator = 0, 0.0, BitConverter.ToInt32(data, i) / denominator))
                Next
            Case Else
                Return data
        End Select
        If values.Count = 1 Then
            Return values(0)
        End If
        Return values.ToArray()
    End Function

    Private Function TagLength(ByVal id As Integer) As Object
        Dim item As PropertyItem = Nothing
        If Not _items.TryGetValue(id, item) Then
            Return String.Empty
        End If
        Return item.Len
    End Function

    Public ReadOnly Property Width() As Integer
        Get
            Return _image.Width
        End Get
    End Property

    Public ReadOnly Property Height() As Integer
        Get
            Return _image.Height
        End Get
    End Property

    Public ReadOnly Property Dimensions() As String
        Get
            Return _image.Width & " x " & _image.Height
        End Get
    End Property

    Public ReadOnly Property HorizontalResolution() As Single
        Get
            Return _image.HorizontalResolution
        End Get
    End Property

    Public ReadOnly Property VerticalResolution() As Single
        Get
            Return _image.VerticalResolution
        End Get
    End Property

    Public ReadOnly Property PixelFormat() As PixelFormat
        Get
            Return _image.PixelFormat
        End Get
    End Property

    ''' <summary>
    ''' The frames of an animated image (1 for a still image).
    ''' </summary>
    Public ReadOnly Property FrameCount() As Integer
        Get
            Return FramesOf(FrameDimension.Time)
        End Get
    End Property

    ''' <summary>
    ''' The pages of a multi-page image (1 for a single page).
    ''' </summary>
    Public ReadOnly Property NumberOfImageFrames() As Integer
        Get
            Return FramesOf(FrameDimension.Page)
        End Get
    End Property

    Private Function FramesOf(ByVal dimension As FrameDimension) As Integer
        For Each id As Guid In _image.FrameDimensionsList
            If id = dimension.Guid Then
                Return _image.GetFrameCount(dimension)
            End If
        Next
        Return 1
    End Function

    Public ReadOnly Property Artist() As Object
        Get
            Return TagValue(&H13B)
        End Get
    End Property

    Public ReadOnly Property BitsPerSample() As Object
        Get
            Return TagValue(&H102)
        End Get
    End Property

    Public ReadOnly Property Brightness() As Object
        Get
            Return TagValue(&H9203)
        End Get
    End Property

    Public ReadOnly Property CellHeight() As Object
        Get
            Return TagValue(&H109)
        End Get
    End Property

    Public ReadOnly Property CellWidth() As Object
        Get
            Return TagValue(&H108)
        End Get
    End Property

    Public ReadOnly Property ColorMap() As Object
        Get
            Return TagValue(&H140)
        End Get
    End Property

    Public ReadOnly Property ColorRepresentation() As Object
        Get
            Return TagValue(&H501A)
        End Get
    End Property

    Public ReadOnly Property ColorSpace() As Object
        Get
            Return TagValue(&HA001)
        End Get
    End Property

    Public ReadOnly Property CompBPP() As Object
        Get
            Return TagValue(&H9102)
        End Get
    End Property

    Public ReadOnly Property CompConfig() As Object
        Get
            Return TagValue(&H9101)
        End Get
    End Property

    Public ReadOnly Property Compression() As Object
        Get
            Return TagValue(&H103)
        End Get
    End Property

    Public ReadOnly Property Copyright() As Object
        Get
            Return TagValue(&H8298)
        End Get
    End Property

    Public ReadOnly Property CreationSoftware() As Object
        Get
            Return TagValue(&H131)
        End Get
    End Property

    Public ReadOnly Property DTDigSS() As Object
        Get
            Return TagValue(&H9292)
        End Get
    End Property

    Public ReadOnly Property DTOrigSS() As Object
        Get
            Return TagValue(&H9291)
        End Get
    End Property

    Public ReadOnly Property DTSubsec() As Object
        Get
            Return TagValue(&H9290)
        End Get
    End Property

    Public ReadOnly Property DateTimeDigitized() As Object
        Get
            Return TagValue(&H9004)
        End Get
    End Property

    Public ReadOnly Property DateTimeLastModified() As Object
        Get
            Return TagValue(&H132)
        End Get
    End Property

    Public ReadOnly Property DateTimeOriginal() As Object
        Get
            Return TagValue(&H9003)
        End Get
    End Property

    Public ReadOnly Property Description() As Object
        Get
            Return TagValue(&H10E)
        End Get
    End Property

    Public ReadOnly Property DocumentName() As Object
        Get
            Return TagValue(&H10D)
        End Get
    End Property

    Public ReadOnly Property EquipmentMake() As Object
        Get
            Return TagValue(&H10F)
        End Get
    End Property

    Public ReadOnly Property EquipmentModel() As Object
        Get
            Return TagValue(&H110)
        End Get
    End Property

    Public ReadOnly Property ExposureBias() As Object
        Get
            Return TagValue(&H9204)
        End Get
    End Property

    Public ReadOnly Property ExposureIndex() As Object
        Get
            Return TagValue(&HA215)
        End Get
    End Property

    Public ReadOnly Property ExposureProgram() As Object
        Get
            Return TagValue(&H8822)
        End Get
    End Property

    Public ReadOnly Property ExposureTime() As Object
        Get
            Return TagValue(&H829A)
        End Get
    End Property

    Public ReadOnly Property ExtraSamples() As Object
        Get
            Return TagValue(&H152)
        End Get
    End Property

    Public ReadOnly Property FNumber() As Object
        Get
            Return TagValue(&H829D)
        End Get
    End Property

    Public ReadOnly Property FileSource() As Object
        Get
            Return TagValue(&HA300)
        End Get
    End Property

    Public ReadOnly Property FillOrder() As Object
        Get
            Return TagValue(&H10A)
        End Get
    End Property

    Public ReadOnly Property FlashEnergy() As Object
        Get
            Return TagValue(&HA20B)
        End Get
    End Property

    Public ReadOnly Property FlashMode() As Object
        Get
            Return TagValue(&H9209)
        End Get
    End Property

    Public ReadOnly Property FocalLength() As Object
        Get
            Return TagValue(&H920A)
        End Get
    End Property

    Public ReadOnly Property FocalResUnit() As Object
        Get
            Return TagValue(&HA210)
        End Get
    End Property

    Public ReadOnly Property FocalXRes() As Object
        Get
            Return TagValue(&HA20E)
        End Get
    End Property

    Public ReadOnly Property FocalYRes() As Object
        Get
            Return TagValue(&HA20F)
        End Get
    End Property

    Public ReadOnly Property FreeByteCounts() As Object
        Get
            Return TagValue(&H121)
        End Get
    End Property

    Public ReadOnly Property FreeOffset() As Object
        Get
            Return TagValue(&H120)
        End Get
    End Property

    Public ReadOnly Property GPSAltitude() As Object
        Get
            Return TagValue(&H6)
        End Get
    End Property

    Public ReadOnly Property GPSImgDir() As Object
        Get
            Return TagValue(&H11)
        End Get
    End Property

    Public ReadOnly Property GPSLatitude() As Object
        Get
            Return TagValue(&H2)
        End Get
    End Property

    Public ReadOnly Property GPSLatitudeRef() As Object
        Get
            Return TagValue(&H1)
        End Get
    End Property

    Public ReadOnly Property GPSLongitude() As Object
        Get
            Return TagValue(&H4)
        End Get
    End Property

    Public ReadOnly Property GPSLongitudeRef() As Object
        Get
            Return TagValue(&H3)
        End Get
    End Property

    Public ReadOnly Property GPSSpeed() As Object
        Get
            Return TagValue(&HD)
        End Get
    End Property

    Public ReadOnly Property GPSTrack() As Object
        Get
            Return TagValue(&HF)
        End Get
    End Property

    Public ReadOnly Property GPsver() As Object
        Get
            Return TagValue(&H0)
        End Get
    End Property

    Public ReadOnly Property Gamma() As Object
        Get
            Return TagValue(&H301)
        End Get
    End Property

    Public ReadOnly Property GpsAltitudeRef() As Object
        Get
            Return TagValue(&H5)
        End Get
    End Property

    Public ReadOnly Property GpsDestBear() As Object
        Get
            Return TagValue(&H18)
        End Get
    End Property

    Public ReadOnly Property GpsDestBearRef() As Object
        Get
            Return TagValue(&H17)
        End Get
    End Property

    Public ReadOnly Property GpsDestDist() As Object
        Get
            Return TagValue(&H1A)
        End Get
    End Property

    Public ReadOnly Property GpsDestDistRef() As Object
        Get
            Return TagValue(&H19)
        End Get
    End Property

    Public ReadOnly Property GpsDestLat() As Object
        Get
            Return TagValue(&H14)
        End Get
    End Property

    Public ReadOnly Property GpsDestLatRef() As Object
        Get
            Return TagValue(&H13)
        End Get
    End Property

    Public ReadOnly Property GpsDestLong() As Object
        Get
            Return TagValue(&H16)
        End Get
    End Property

    Public ReadOnly Property GpsDestLongRef() As Object
        Get
            Return TagValue(&H15)
        End Get
    End Property

    Public ReadOnly Property GpsGpsDop() As Object
        Get
            Return TagValue(&HB)
        End Get
    End Property

    Public ReadOnly Property GpsGpsMeasureMode() As Object
        Get
            Return TagValue(&HA)
        End Get
    End Property

    Public ReadOnly Property GpsGpsSatellites() As Object
        Get
            Return TagValue(&H8)
        End Get
    End Property

    Public ReadOnly Property GpsGpsStatus() As Object
        Get
            Return TagValue(&H9)
        End Get
    End Property

    Public ReadOnly Property GpsGpsTime() As Object
        Get
            Return TagValue(&H7)
        End Get
    End Property

    Public ReadOnly Property GpsIFDOffset() As Object
        Get
            Return TagValue(&H8825)
        End Get
    End Property

    Public ReadOnly Property GpsImgDirRef() As Object
        Get
            Return TagValue(&H10)
        End Get
    End Property

    Public ReadOnly Property GpsMapDatum() As Object
        Get
            Return TagValue(&H12)
        End Get
    End Property

    Public ReadOnly Property GpsSpeedRef() As Object
        Get
            Return TagValue(&HC)
        End Get
    End Property

    Public ReadOnly Property GpsTrackRef() As Object
        Get
            Return TagValue(&HE)
        End Get
    End Property

    Public ReadOnly Property GrayResponseCurve() As Object
        Get
            Return TagValue(&H123)
        End Get
    End Property

    Public ReadOnly Property GrayResponseUnit() As Object
        Get
            Return TagValue(&H122)
        End Get
    End Property

    Public ReadOnly Property HalftonLPI() As Object
        Get
            Return TagValue(&H500A)
        End Get
    End Property

    Public ReadOnly Property HalftoneDegree() As Object
        Get
            Return TagValue(&H500C)
        End Get
    End Property

    Public ReadOnly Property HalftoneHints() As Object
        Get
            Return TagValue(&H141)
        End Get
    End Property

    Public ReadOnly Property HalftoneLPIUnit() As Object
        Get
            Return TagValue(&H500B)
        End Get
    End Property

    Public ReadOnly Property HalftoneMisc() As Object
        Get
            Return TagValue(&H500E)
        End Get
    End Property

    Public ReadOnly Property HalftoneScreen() As Object
        Get
            Return TagValue(&H500F)
        End Get
    End Property

    Public ReadOnly Property HalftoneShape() As Object
        Get
            Return TagValue(&H500D)
        End Get
    End Property

    Public ReadOnly Property HostComputer() As Object
        Get
            Return TagValue(&H13C)
        End Get
    End Property

    Public ReadOnly Property ICCProfileDescriptor() As Object
        Get
            Return TagValue(&H302)
        End Get
    End Property

    Public ReadOnly Property ICCProfileLength() As Object
        Get
            Return TagLength(&H8773)
        End Get
    End Property

    Public ReadOnly Property ISO() As Object
        Get
            Return TagValue(&H8827)
        End Get
    End Property

    Public ReadOnly Property ImageTitle() As Object
        Get
            Return TagValue(&H320)
        End Get
    End Property

    Public ReadOnly Property InkNames() As Object
        Get
            Return TagValue(&H14D)
        End Get
    End Property

    Public ReadOnly Property InkSet() As Object
        Get
            Return TagValue(&H14C)
        End Get
    End Property

    Public ReadOnly Property InteropOffset() As Object
        Get
            Return TagValue(&HA005)
        End Get
    End Property

    Public ReadOnly Property JPEGACTables() As Object
        Get
            Return TagValue(&H209)
        End Get
    End Property

    Public ReadOnly Property JPEGDCTables() As Object
        Get
            Return TagValue(&H208)
        End Get
    End Property

    Public ReadOnly Property JPEGInterFormat() As Object
        Get
            Return TagValue(&H201)
        End Get
    End Property

    Public ReadOnly Property JPEGInterLength() As Object
        Get
            Return TagValue(&H202)
        End Get
    End Property

    Public ReadOnly Property JPEGLosslessPredictorsCount() As Object
        Get
            Return TagValue(&H205)
        End Get
    End Property

    Public ReadOnly Property JPEGPointTransformsCount() As Object
        Get
            Return TagValue(&H206)
        End Get
    End Property

    Public ReadOnly Property JPEGProc() As Object
        Get
            Return TagValue(&H200)
        End Get
    End Property

    Public ReadOnly Property JPEGQTables() As Object
        Get
            Return TagValue(&H207)
        End Get
    End Property

    Public ReadOnly Property JPEGQualityCount() As Object
        Get
            Return TagValue(&H5010)
        End Get
    End Property

    Public ReadOnly Property JPEGRestartIntervalCount() As Object
        Get
            Return TagValue(&H203)
        End Get
    End Property

    Public ReadOnly Property LensAperture() As Object
        Get
            Return TagValue(&H9202)
        End Get
    End Property

    Public ReadOnly Property LightSource() As Object
        Get
            Return TagValue(&H9208)
        End Get
    End Property

    Public ReadOnly Property Luminance() As Object
        Get
            Return TagValue(&H5090)
        End Get
    End Property

    Public ReadOnly Property MaxAperture() As Object
        Get
            Return TagValue(&H9205)
        End Get
    End Property

    Public ReadOnly Property MaxSampleValue() As Object
        Get
            Return TagValue(&H119)
        End Get
    End Property

    Public ReadOnly Property MeteringMode() As Object
        Get
            Return TagValue(&H9207)
        End Get
    End Property

    Public ReadOnly Property MinSampleValue() As Object
        Get
            Return TagValue(&H118)
        End Get
    End Property

    Public ReadOnly Property NewSubfileType() As Object
        Get
            Return TagValue(&HFE)
        End Get
    End Property

    Public ReadOnly Property NumberOfInks() As Object
        Get
            Return TagValue(&H14E)
        End Get
    End Property

    Public ReadOnly Property Orientation() As Object
        Get
            Return TagValue(&H112)
        End Get
    End Property

    Public ReadOnly Property PageName() As Object
        Get
            Return TagValue(&H11D)
        End Get
    End Property

    Public ReadOnly Property PageNumber() As Object
        Get
            Return TagValue(&H129)
        End Get
    End Property

    Public ReadOnly Property PhotometricInterp() As Object
        Get
            Return TagValue(&H106)
        End Get
    End Property

    Public ReadOnly Property PixXDim() As Object
        Get
            Return TagValue(&HA002)
        End Get
    End Property

    Public ReadOnly Property PixYDim() As Object
        Get
            Return TagValue(&HA003)
        End Get
    End Property

    Public ReadOnly Property PixelPerUnitX() As Object
        Get
            Return TagValue(&H5111)
        End Get
    End Property

    Public ReadOnly Property PixelPerUnitY() As Object
        Get
            Return TagValue(&H5112)
        End Get
    End Property

    Public ReadOnly Property PixelUnit() As Object
        Get
            Return TagValue(&H5110)
        End Get
    End Property

    Public ReadOnly Property PlanarConfig() As Object
        Get
            Return TagValue(&H11C)
        End Get
    End Property

    Public ReadOnly Property Predictor() As Object
        Get
            Return TagValue(&H13D)
        End Get
    End Property

    Public ReadOnly Property PrimaryChromaticities() As Object
        Get
            Return TagValue(&H13F)
        End Get
    End Property

    Public ReadOnly Property PrintFlags() As Object
        Get
            Return TagValue(&H5005)
        End Get
    End Property

    Public ReadOnly Property PrintFlagsBleedWidth() As Object
        Get
            Return TagValue(&H5008)
        End Get
    End Property

    Public ReadOnly Property PrintFlagsBleedWidthScale() As Object
        Get
            Return TagValue(&H5009)
        End Get
    End Property

    Public ReadOnly Property PrintFlagsCrop() As Object
        Get
            Return TagValue(&H5007)
        End Get
    End Property

    Public ReadOnly Property PrintFlagsVersion() As Object
        Get
            Return TagValue(&H5006)
        End Get
    End Property

    Public ReadOnly Property REFBlackWhite() As Object
        Get
            Return TagValue(&H214)
        End Get
    End Property

    Public ReadOnly Property ResolutionUnit() As Object
        Get
            Return TagValue(&H128)
        End Get
    End Property

    Public ReadOnly Property ResolutionX() As Object
        Get
            Return TagValue(&H11A)
        End Get
    End Property

    Public ReadOnly Property ResolutionXLengthUnit() As Object
        Get
            Return TagValue(&H5003)
        End Get
    End Property

    Public ReadOnly Property ResolutionY() As Object
        Get
            Return TagValue(&H11B)
        End Get
    End Property

    Public ReadOnly Property ResolutionYLengthUnit() As Object
        Get
            Return TagValue(&H5004)
        End Get
    End Property

    Public ReadOnly Property RowsPerStrip() As Object
        Get
            Return TagValue(&H116)
        End Get
    End Property

    Public ReadOnly Property SampleFormatCount() As Object
        Get
            Return TagValue(&H153)
        End Get
    End Property

    Public ReadOnly Property SamplesPerPixel() As Object
        Get
            Return TagValue(&H115)
        End Get
    End Property

    Public ReadOnly Property SensingMethod() As Object
        Get
            Return TagValue(&HA217)
        End Get
    End Property

    Public ReadOnly Property ShutterSpeed() As Object
        Get
            Return TagValue(&H9201)
        End Get
    End Property

    Public ReadOnly Property SpatialFRLength() As Object
        Get
            Return TagValue(&HA20C)
        End Get
    End Property

    Public ReadOnly Property SpectralSense() As Object
        Get
            Return TagValue(&H8824)
        End Get
    End Property

    Public ReadOnly Property SrgbRenderingIntent() As Object
        Get
            Return TagValue(&H303)
        End Get
    End Property

    Public ReadOnly Property StripBytesCount() As Object
        Get
            Return TagValue(&H117)
        End Get
    End Property

    Public ReadOnly Property StripOffsets() As Object
        Get
            Return TagValue(&H111)
        End Get
    End Property

    Public ReadOnly Property SubfileType() As Object
        Get
            Return TagValue(&HFF)
        End Get
    End Property

    Public ReadOnly Property SubjectDistance() As Object
        Get
            Return TagValue(&H9206)
        End Get
    End Property

    Public ReadOnly Property SubjectLoc() As Object
        Get
            Return TagValue(&HA214)
        End Get
    End Property

    Public ReadOnly Property T4Option() As Object
        Get
            Return TagValue(&H124)
        End Get
    End Property

    Public ReadOnly Property T6Option() As Object
        Get
            Return TagValue(&H125)
        End Get
    End Property

    Public ReadOnly Property TargetPrinter() As Object
        Get
            Return TagValue(&H151)
        End Get
    End Property

    Public ReadOnly Property ThreshHolding() As Object
        Get
            Return TagValue(&H107)
        End Get
    End Property

    Public ReadOnly Property ThumbnailBitsPerSampleCount() As Object
        Get
            Return TagValue(&H5022)
        End Get
    End Property

    Public ReadOnly Property ThumbnailColorDepth() As Object
        Get
            Return TagValue(&H5015)
        End Get
    End Property

    Public ReadOnly Property ThumbnailCompressedSize() As Object
        Get
            Return TagValue(&H5019)
        End Get
    End Property

    Public ReadOnly Property ThumbnailCompression() As Object
        Get
            Return TagValue(&H5023)
        End Get
    End Property

    Public ReadOnly Property ThumbnailData() As Object
        Get
            Return TagValue(&H501B)
        End Get
    End Property

    Public ReadOnly Property ThumbnailEquipmentMake() As Object
        Get
            Return TagValue(&H5026)
        End Get
    End Property

    Public ReadOnly Property ThumbnailEquipmentModel() As Object
        Get
            Return TagValue(&H5027)
        End Get
    End Property

    Public ReadOnly Property ThumbnailFormat() As Object
        Get
            Return TagValue(&H5012)
        End Get
    End Property

    Public ReadOnly Property ThumbnailHeight() As Object
        Get
            Return TagValue(&H5021)
        End Get
    End Property

    Public ReadOnly Property ThumbnailImageDescription() As Object
        Get
            Return TagValue(&H5025)
        End Get
    End Property

    Public ReadOnly Property ThumbnailPhotometricInterp() As Object
        Get
            Return TagValue(&H5024)
        End Get
    End Property

    Public ReadOnly Property ThumbnailPlanarConfig() As Object
        Get
            Return TagValue(&H502F)
        End Get
    End Property

    Public ReadOnly Property ThumbnailPlanesCount() As Object
        Get
            Return TagValue(&H5018)
        End Get
    End Property

    Public ReadOnly Property ThumbnailPrimaryChromaticities() As Object
        Get
            Return TagValue(&H5036)
        End Get
    End Property

    Public ReadOnly Property ThumbnailREFBlackWhite() As Object
        Get
            Return TagValue(&H503A)
        End Get
    End Property

    Public ReadOnly Property ThumbnailRawBytes() As Object
        Get
            Return TagValue(&H5017)
        End Get
    End Property

    Public ReadOnly Property ThumbnailResolutionUnit() As Object
        Get
            Return TagValue(&H5030)
        End Get
    End Property

    Public ReadOnly Property ThumbnailResolutionX() As Object
        Get
            Return TagValue(&H502D)
        End Get
    End Property

    Public ReadOnly Property ThumbnailResolutionY() As Object
        Get
            Return TagValue(&H502E)
        End Get
    End Property

    Public ReadOnly Property ThumbnailRowsPerStripCount() As Object
        Get
            Return TagValue(&H502C)
        End Get
    End Property

    Public ReadOnly Property ThumbnailSamplesPerPixelCount() As Object
        Get
            Return TagValue(&H502A)
        End Get
    End Property

    Public ReadOnly Property ThumbnailSize() As Object
        Get
            Return TagValue(&H5016)
        End Get
    End Property

    Public ReadOnly Property ThumbnailSoftwareUsed() As Object
        Get
            Return TagValue(&H5034)
        End Get
    End Property

    Public ReadOnly Property ThumbnailStripBytesCount() As Object
        Get
            Return TagValue(&H502B)
        End Get
    End Property

    Public ReadOnly Property ThumbnailStripOffsets() As Object
        Get
            Return TagValue(&H5028)
        End Get
    End Property

    Public ReadOnly Property ThumbnailTransferFunction() As Object
        Get
            Return TagValue(&H5033)
        End Get
    End Property

    Public ReadOnly Property ThumbnailWhitePoint() As Object
        Get
            Return TagValue(&H5035)
        End Get
    End Property

    Public ReadOnly Property ThumbnailWidth() As Object
        Get
            Return TagValue(&H5020)
        End Get
    End Property

    Public ReadOnly Property ThumbnailYCbCrCoefficients() As Object
        Get
            Return TagValue(&H5037)
        End Get
    End Property

    Public ReadOnly Property Thumbnailorientation() As Object
        Get
            Return TagValue(&H5029)
        End Get
    End Property

    Public ReadOnly Property TileByteCounts() As Object
        Get
            Return TagValue(&H145)
        End Get
    End Property

    Public ReadOnly Property TileLength() As Object
        Get
            Return TagValue(&H143)
        End Get
    End Property

    Public ReadOnly Property TileOffset() As Object
        Get
            Return TagValue(&H144)
        End Get
    End Property

    Public ReadOnly Property TileWidth() As Object
        Get
            Return TagValue(&H142)
        End Get
    End Property

    Public ReadOnly Property TransferFunction() As Object
        Get
            Return TagValue(&H12D)
        End Get
    End Property

    Public ReadOnly Property Version() As Object
        Get
            Return TagValue(&H9000)
        End Get
    End Property

    Public ReadOnly Property WhitePoint() As Object
        Get
            Return TagValue(&H13E)
        End Get
    End Property

    Public ReadOnly Property XPosition() As Object
        Get
            Return TagValue(&H11E)
        End Get
    End Property

    Public ReadOnly Property YCbCrCoefficients() As Object
        Get
            Return TagValue(&H211)
        End Get
    End Property

    Public ReadOnly Property YCbCrPositioning() As Object
        Get
            Return TagValue(&H213)
        End Get
    End Property

    Public ReadOnly Property YCbCrSubsampling() As Object
        Get
            Return TagValue(&H212)
        End Get
    End Property

    Public ReadOnly Property YPosition() As Object
        Get
            Return TagValue(&H11F)
        End Get
    End Property

    Public ReadOnly Property chrominance() As Object
        Get
            Return TagValue(&H5091)
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        If _image IsNot Nothing Then
            _image.Dispose()
            _image = Nothing
        End If
    End Sub
End Class

End Namespace
