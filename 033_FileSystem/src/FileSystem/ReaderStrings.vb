' String tables that the second reader set (FileSystem\*) reads and the first commit does not
' hold. Every member is a placeholder that returns its own name; no text is restored.

Namespace FileSystem
    Friend NotInheritable Class TextStrings
        Friend Shared ReadOnly Property FSPDF() As String
            Get
                Return NameOf(FSPDF)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFA() As String
            Get
                Return NameOf(FSPDFA)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFCON() As String
            Get
                Return NameOf(FSPDFCON)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFCRD() As String
            Get
                Return NameOf(FSPDFCRD)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFCTO() As String
            Get
                Return NameOf(FSPDFCTO)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFFNT() As String
            Get
                Return NameOf(FSPDFFNT)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFFNTE() As String
            Get
                Return NameOf(FSPDFFNTE)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFFNTN() As String
            Get
                Return NameOf(FSPDFFNTN)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFFNTP() As String
            Get
                Return NameOf(FSPDFFNTP)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFMOD() As String
            Get
                Return NameOf(FSPDFMOD)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFPCNT() As String
            Get
                Return NameOf(FSPDFPCNT)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFPLL() As String
            Get
                Return NameOf(FSPDFPLL)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFPMD() As String
            Get
                Return NameOf(FSPDFPMD)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFPORT() As String
            Get
                Return NameOf(FSPDFPORT)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFPRO() As String
            Get
                Return NameOf(FSPDFPRO)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFSU() As String
            Get
                Return NameOf(FSPDFSU)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFTTL() As String
            Get
                Return NameOf(FSPDFTTL)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPDFVERS() As String
            Get
                Return NameOf(FSPDFVERS)
            End Get
        End Property
    End Class

    Friend NotInheritable Class FileSystemStrings
        Friend Shared ReadOnly Property APP_XML_FILE() As String
            Get
                Return NameOf(APP_XML_FILE)
            End Get
        End Property
        Friend Shared ReadOnly Property APP_XML_META_INF_FILE() As String
            Get
                Return NameOf(APP_XML_META_INF_FILE)
            End Get
        End Property
        Friend Shared ReadOnly Property APP_XML_META_INF_TEXT() As String
            Get
                Return NameOf(APP_XML_META_INF_TEXT)
            End Get
        End Property
        Friend Shared ReadOnly Property BytesSize() As String
            Get
                Return NameOf(BytesSize)
            End Get
        End Property
        Friend Shared ReadOnly Property Comma() As String
            Get
                Return NameOf(Comma)
            End Get
        End Property
        Friend Shared ReadOnly Property FSOpenOfficePackageComments() As String
            Get
                Return NameOf(FSOpenOfficePackageComments)
            End Get
        End Property
        Friend Shared ReadOnly Property FSOpenOfficePackageCreator() As String
            Get
                Return NameOf(FSOpenOfficePackageCreator)
            End Get
        End Property
        Friend Shared ReadOnly Property FSOpenOfficePackageDate() As String
            Get
                Return NameOf(FSOpenOfficePackageDate)
            End Get
        End Property
        Friend Shared ReadOnly Property FSOpenOfficePackageDateCreated() As String
            Get
                Return NameOf(FSOpenOfficePackageDateCreated)
            End Get
        End Property
        Friend Shared ReadOnly Property FSOpenOfficePackageKeywords() As String
            Get
                Return NameOf(FSOpenOfficePackageKeywords)
            End Get
        End Property
        Friend Shared ReadOnly Property FSOpenOfficePackageRevisionNumber() As String
            Get
                Return NameOf(FSOpenOfficePackageRevisionNumber)
            End Get
        End Property
        Friend Shared ReadOnly Property FSOpenOfficePackageSubject() As String
            Get
                Return NameOf(FSOpenOfficePackageSubject)
            End Get
        End Property
        Friend Shared ReadOnly Property FSOpenOfficePackageTitle() As String
            Get
                Return NameOf(FSOpenOfficePackageTitle)
            End Get
        End Property
        Friend Shared ReadOnly Property FSOpenOfficePackageTotalEditingTime() As String
            Get
                Return NameOf(FSOpenOfficePackageTotalEditingTime)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPackageAppListReadError() As String
            Get
                Return NameOf(FSPackageAppListReadError)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPackageAppListReadErrorMessage() As String
            Get
                Return NameOf(FSPackageAppListReadErrorMessage)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPackageAppZipListingError() As String
            Get
                Return NameOf(FSPackageAppZipListingError)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPackageAppZipListingErrorMessage() As String
            Get
                Return NameOf(FSPackageAppZipListingErrorMessage)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPackageAverageUncompressedSizeReadError() As String
            Get
                Return NameOf(FSPackageAverageUncompressedSizeReadError)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPackageAvgCompressedSizeReadError() As String
            Get
                Return NameOf(FSPackageAvgCompressedSizeReadError)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPackageCompressedSizeReadError() As String
            Get
                Return NameOf(FSPackageCompressedSizeReadError)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPackageCompressionMethodReadError() As String
            Get
                Return NameOf(FSPackageCompressionMethodReadError)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPackageCompressionRatioReadError() As String
            Get
                Return NameOf(FSPackageCompressionRatioReadError)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPackageFilenameReadError() As String
            Get
                Return NameOf(FSPackageFilenameReadError)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPackageReadError() As String
            Get
                Return NameOf(FSPackageReadError)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPackageZipListingDateReadError() As String
            Get
                Return NameOf(FSPackageZipListingDateReadError)
            End Get
        End Property
        Friend Shared ReadOnly Property FSPackageZipListingDateReadErrorMessage() As String
            Get
                Return NameOf(FSPackageZipListingDateReadErrorMessage)
            End Get
        End Property
        Friend Shared ReadOnly Property ListViewItemText() As String
            Get
                Return NameOf(ListViewItemText)
            End Get
        End Property
        Friend Shared ReadOnly Property META_XML_FILE() As String
            Get
                Return NameOf(META_XML_FILE)
            End Get
        End Property
        Friend Shared ReadOnly Property NewLine() As String
            Get
                Return NameOf(NewLine)
            End Get
        End Property
        Friend Shared ReadOnly Property Percentage() As String
            Get
                Return NameOf(Percentage)
            End Get
        End Property
    End Class

    Friend NotInheritable Class FSResourceAnalysers
        Friend Shared ReadOnly Property FSDImaegDisposing() As String
            Get
                Return NameOf(FSDImaegDisposing)
            End Get
        End Property
        Friend Shared ReadOnly Property FSDImaegMetaFileConstructorErrorCaption() As String
            Get
                Return NameOf(FSDImaegMetaFileConstructorErrorCaption)
            End Get
        End Property
        Friend Shared ReadOnly Property FSDImageMetaFile_StorageType() As String
            Get
                Return NameOf(FSDImageMetaFile_StorageType)
            End Get
        End Property
        Friend Shared ReadOnly Property FSDImageMetaFileDimensionDelimeter() As String
            Get
                Return NameOf(FSDImageMetaFileDimensionDelimeter)
            End Get
        End Property
        Friend Shared ReadOnly Property FSDImageMetaFileDisposeErrorCaption() As String
            Get
                Return NameOf(FSDImageMetaFileDisposeErrorCaption)
            End Get
        End Property
        Friend Shared ReadOnly Property FSDImageMetaFileWidthUnit() As String
            Get
                Return NameOf(FSDImageMetaFileWidthUnit)
            End Get
        End Property
    End Class

End Namespace

Namespace My
    Friend NotInheritable Class Strings
        Friend Shared ReadOnly Property a_GPS_Altitude() As String
            Get
                Return NameOf(a_GPS_Altitude)
            End Get
        End Property
        Friend Shared ReadOnly Property aa_Body() As String
            Get
                Return NameOf(aa_Body)
            End Get
        End Property
        Friend Shared ReadOnly Property aaas_Page_Size() As String
            Get
                Return NameOf(aaas_Page_Size)
            End Get
        End Property
        Friend Shared ReadOnly Property aadw_PrintFlagsCrop() As String
            Get
                Return NameOf(aadw_PrintFlagsCrop)
            End Get
        End Property
        Friend Shared ReadOnly Property aavl_Thumbnail_ResolutionX() As String
            Get
                Return NameOf(aavl_Thumbnail_ResolutionX)
            End Get
        End Property
        Friend Shared ReadOnly Property ab_Resolution_Y() As String
            Get
                Return NameOf(ab_Resolution_Y)
            End Get
        End Property
        Friend Shared ReadOnly Property abcd_Thumbnail_Height() As String
            Get
                Return NameOf(abcd_Thumbnail_Height)
            End Get
        End Property
        Friend Shared ReadOnly Property abdl_PrintFlagsBleedWidthScale() As String
            Get
                Return NameOf(abdl_PrintFlagsBleedWidthScale)
            End Get
        End Property
        Friend Shared ReadOnly Property abdn_PrintFlagsBleedWidth() As String
            Get
                Return NameOf(abdn_PrintFlagsBleedWidth)
            End Get
        End Property
        Friend Shared ReadOnly Property abff_Thumbnail_Bits_Per_Sample_Count() As String
            Get
                Return NameOf(abff_Thumbnail_Bits_Per_Sample_Count)
            End Get
        End Property
        Friend Shared ReadOnly Property abk_IconFile() As String
            Get
                Return NameOf(abk_IconFile)
            End Get
        End Property
        Friend Shared ReadOnly Property abm_IconIndex() As String
            Get
                Return NameOf(abm_IconIndex)
            End Get
        End Property
        Friend Shared ReadOnly Property acw_ICC_Profile_Length() As String
            Get
                Return NameOf(acw_ICC_Profile_Length)
            End Get
        End Property
        Friend Shared ReadOnly Property acxj_RowsPerStrip() As String
            Get
                Return NameOf(acxj_RowsPerStrip)
            End Get
        End Property
        Friend Shared ReadOnly Property adbh_Thumbnail_Planes_Count() As String
            Get
                Return NameOf(adbh_Thumbnail_Planes_Count)
            End Get
        End Property
        Friend Shared ReadOnly Property adbk_Thumbnail_Photometric_Interpretation() As String
            Get
                Return NameOf(adbk_Thumbnail_Photometric_Interpretation)
            End Get
        End Property
        Friend Shared ReadOnly Property adbs_Thumbnail_SoftwareUsed() As String
            Get
                Return NameOf(adbs_Thumbnail_SoftwareUsed)
            End Get
        End Property
        Friend Shared ReadOnly Property aew_From_Address() As String
            Get
                Return NameOf(aew_From_Address)
            End Get
        End Property
        Friend Shared ReadOnly Property afkg_Reply_To_User() As String
            Get
                Return NameOf(afkg_Reply_To_User)
            End Get
        End Property
        Friend Shared ReadOnly Property afl_Gpsver() As String
            Get
                Return NameOf(afl_Gpsver)
            End Get
        End Property
        Friend Shared ReadOnly Property ahat_Character_Count_with_Spaces() As String
            Get
                Return NameOf(ahat_Character_Count_with_Spaces)
            End Get
        End Property
        Friend Shared ReadOnly Property ahax_Thumbnail_ResolutionY() As String
            Get
                Return NameOf(ahax_Thumbnail_ResolutionY)
            End Get
        End Property
        Friend Shared ReadOnly Property aite_Shutter_speed() As String
            Get
                Return NameOf(aite_Shutter_speed)
            End Get
        End Property
        Friend Shared ReadOnly Property ajfl_From_Display_Name() As String
            Get
                Return NameOf(ajfl_From_Display_Name)
            End Get
        End Property
        Friend Shared ReadOnly Property ajz_SendTo_Display_Names() As String
            Get
                Return NameOf(ajz_SendTo_Display_Names)
            End Get
        End Property
        Friend Shared ReadOnly Property alb_Caption() As String
            Get
                Return NameOf(alb_Caption)
            End Get
        End Property
        Friend Shared ReadOnly Property alc_Total_editing_time() As String
            Get
                Return NameOf(alc_Total_editing_time)
            End Get
        End Property
        Friend Shared ReadOnly Property alpm_JPEG_InterLength() As String
            Get
                Return NameOf(alpm_JPEG_InterLength)
            End Get
        End Property
        Friend Shared ReadOnly Property alr_Slides() As String
            Get
                Return NameOf(alr_Slides)
            End Get
        End Property
        Friend Shared ReadOnly Property alu_From() As String
            Get
                Return NameOf(alu_From)
            End Get
        End Property
        Friend Shared ReadOnly Property amey_OdsTotalEditingTime() As String
            Get
                Return NameOf(amey_OdsTotalEditingTime)
            End Get
        End Property
        Friend Shared ReadOnly Property amfu_OdsKeywords() As String
            Get
                Return NameOf(amfu_OdsKeywords)
            End Get
        End Property
        Friend Shared ReadOnly Property amjr_Ink_Names() As String
            Get
                Return NameOf(amjr_Ink_Names)
            End Get
        End Property
        Friend Shared ReadOnly Property amk_Ink_Set() As String
            Get
                Return NameOf(amk_Ink_Set)
            End Get
        End Property
        Friend Shared ReadOnly Property ams_YCbCrSubsampling() As String
            Get
                Return NameOf(ams_YCbCrSubsampling)
            End Get
        End Property
        Friend Shared ReadOnly Property anp_Odt_Title() As String
            Get
                Return NameOf(anp_Odt_Title)
            End Get
        End Property
        Friend Shared ReadOnly Property aot_YcbCrCoefficients() As String
            Get
                Return NameOf(aot_YcbCrCoefficients)
            End Get
        End Property
        Friend Shared ReadOnly Property apv_EML_Subject() As String
            Get
                Return NameOf(apv_EML_Subject)
            End Get
        End Property
        Friend Shared ReadOnly Property aqon_Focal_Length() As String
            Get
                Return NameOf(aqon_Focal_Length)
            End Get
        End Property
        Friend Shared ReadOnly Property aqtn_Color_Representation() As String
            Get
                Return NameOf(aqtn_Color_Representation)
            End Get
        End Property
        Friend Shared ReadOnly Property art_Date_Taken() As String
            Get
                Return NameOf(art_Date_Taken)
            End Get
        End Property
        Friend Shared ReadOnly Property ask_T6Option() As String
            Get
                Return NameOf(ask_T6Option)
            End Get
        End Property
        Friend Shared ReadOnly Property atdc_Compression() As String
            Get
                Return NameOf(atdc_Compression)
            End Get
        End Property
        Friend Shared ReadOnly Property aua_HotKey() As String
            Get
                Return NameOf(aua_HotKey)
            End Get
        End Property
        Friend Shared ReadOnly Property av_Thumbnail_White_Point() As String
            Get
                Return NameOf(av_Thumbnail_White_Point)
            End Get
        End Property
        Friend Shared ReadOnly Property avkw_Summary() As String
            Get
                Return NameOf(avkw_Summary)
            End Get
        End Property
        Friend Shared ReadOnly Property ax_Thumbnail_EquipmentMake() As String
            Get
                Return NameOf(ax_Thumbnail_EquipmentMake)
            End Get
        End Property
        Friend Shared ReadOnly Property ayb_Thumbnail_EquipmentModel() As String
            Get
                Return NameOf(ayb_Thumbnail_EquipmentModel)
            End Get
        End Property
        Friend Shared ReadOnly Property bas_Flash_Mode() As String
            Get
                Return NameOf(bas_Flash_Mode)
            End Get
        End Property
        Friend Shared ReadOnly Property bau_Odf_Modified() As String
            Get
                Return NameOf(bau_Odf_Modified)
            End Get
        End Property
        Friend Shared ReadOnly Property bbh_CC_Addresses() As String
            Get
                Return NameOf(bbh_CC_Addresses)
            End Get
        End Property
        Friend Shared ReadOnly Property bbr_From_User() As String
            Get
                Return NameOf(bbr_From_User)
            End Get
        End Property
        Friend Shared ReadOnly Property beig_Spectral_sense() As String
            Get
                Return NameOf(beig_Spectral_sense)
            End Get
        End Property
        Friend Shared ReadOnly Property bf_Resolution_unit() As String
            Get
                Return NameOf(bf_Resolution_unit)
            End Get
        End Property
        Friend Shared ReadOnly Property bfq_GpsLatitudeRef() As String
            Get
                Return NameOf(bfq_GpsLatitudeRef)
            End Get
        End Property
        Friend Shared ReadOnly Property bgx_Compression_Ratio() As String
            Get
                Return NameOf(bgx_Compression_Ratio)
            End Get
        End Property
        Friend Shared ReadOnly Property bij_T4Option() As String
            Get
                Return NameOf(bij_T4Option)
            End Get
        End Property
        Friend Shared ReadOnly Property bit_Security() As String
            Get
                Return NameOf(bit_Security)
            End Get
        End Property
        Friend Shared ReadOnly Property bldf_NumberOfInks() As String
            Get
                Return NameOf(bldf_NumberOfInks)
            End Get
        End Property
        Friend Shared ReadOnly Property blg_SendTo_Date() As String
            Get
                Return NameOf(blg_SendTo_Date)
            End Get
        End Property
        Friend Shared ReadOnly Property blg_Thumbnail_YCbCrCoefficients() As String
            Get
                Return NameOf(blg_Thumbnail_YCbCrCoefficients)
            End Get
        End Property
        Friend Shared ReadOnly Property bmv_OdsAuthor() As String
            Get
                Return NameOf(bmv_OdsAuthor)
            End Get
        End Property
        Friend Shared ReadOnly Property bmz_Odf_Modified() As String
            Get
                Return NameOf(bmz_Odf_Modified)
            End Get
        End Property
        Friend Shared ReadOnly Property bn_Thumbnail_Width() As String
            Get
                Return NameOf(bn_Thumbnail_Width)
            End Get
        End Property
        Friend Shared ReadOnly Property bnsg_Exposure_Bias() As String
            Get
                Return NameOf(bnsg_Exposure_Bias)
            End Get
        End Property
        Friend Shared ReadOnly Property bof_Creator() As String
            Get
                Return NameOf(bof_Creator)
            End Get
        End Property
        Friend Shared ReadOnly Property brf_Odf_Author() As String
            Get
                Return NameOf(brf_Odf_Author)
            End Get
        End Property
        Friend Shared ReadOnly Property bru_Bcc_Count() As String
            Get
                Return NameOf(bru_Bcc_Count)
            End Get
        End Property
        Friend Shared ReadOnly Property bs_Target_Printer() As String
            Get
                Return NameOf(bs_Target_Printer)
            End Get
        End Property
        Friend Shared ReadOnly Property bsaf_JPEGDCTables() As String
            Get
                Return NameOf(bsaf_JPEGDCTables)
            End Get
        End Property
        Friend Shared ReadOnly Property bsag_JPEGHuffmanTablesCount() As String
            Get
                Return NameOf(bsag_JPEGHuffmanTablesCount)
            End Get
        End Property
        Friend Shared ReadOnly Property bsah_JPEGACTables() As String
            Get
                Return NameOf(bsah_JPEGACTables)
            End Get
        End Property
        Friend Shared ReadOnly Property bsaq_JPEGQTables() As String
            Get
                Return NameOf(bsaq_JPEGQTables)
            End Get
        End Property
        Friend Shared ReadOnly Property bscr_PrimaryChromaticities() As String
            Get
                Return NameOf(bscr_PrimaryChromaticities)
            End Get
        End Property
        Friend Shared ReadOnly Property bse_Priority() As String
            Get
                Return NameOf(bse_Priority)
            End Get
        End Property
        Friend Shared ReadOnly Property bsj_SendTo_Addresses() As String
            Get
                Return NameOf(bsj_SendTo_Addresses)
            End Get
        End Property
        Friend Shared ReadOnly Property bsm_SendTo_Hosts() As String
            Get
                Return NameOf(bsm_SendTo_Hosts)
            End Get
        End Property
        Friend Shared ReadOnly Property bsn_SendTo_Users() As String
            Get
                Return NameOf(bsn_SendTo_Users)
            End Get
        End Property
        Friend Shared ReadOnly Property bspd_InteroperabilityOffset() As String
            Get
                Return NameOf(bspd_InteroperabilityOffset)
            End Get
        End Property
        Friend Shared ReadOnly Property btbx_Compressed_Bits_Per_Pixel() As String
            Get
                Return NameOf(btbx_Compressed_Bits_Per_Pixel)
            End Get
        End Property
        Friend Shared ReadOnly Property bto_OdtAuthor() As String
            Get
                Return NameOf(bto_OdtAuthor)
            End Get
        End Property
        Friend Shared ReadOnly Property bty_Url() As String
            Get
                Return NameOf(bty_Url)
            End Get
        End Property
        Friend Shared ReadOnly Property buy_GpsDestDist() As String
            Get
                Return NameOf(buy_GpsDestDist)
            End Get
        End Property
        Friend Shared ReadOnly Property buy_SendTo_Count() As String
            Get
                Return NameOf(buy_SendTo_Count)
            End Get
        End Property
        Friend Shared ReadOnly Property bvfe_Transfer_Function() As String
            Get
                Return NameOf(bvfe_Transfer_Function)
            End Get
        End Property
        Friend Shared ReadOnly Property bw_MIME_Version() As String
            Get
                Return NameOf(bw_MIME_Version)
            End Get
        End Property
        Friend Shared ReadOnly Property bwaf_TileWidth() As String
            Get
                Return NameOf(bwaf_TileWidth)
            End Get
        End Property
        Friend Shared ReadOnly Property bwak_TileOffsets() As String
            Get
                Return NameOf(bwak_TileOffsets)
            End Get
        End Property
        Friend Shared ReadOnly Property bwal_TileLength() As String
            Get
                Return NameOf(bwal_TileLength)
            End Get
        End Property
        Friend Shared ReadOnly Property bwan_TileByteCounts() As String
            Get
                Return NameOf(bwan_TileByteCounts)
            End Get
        End Property
        Friend Shared ReadOnly Property bxw_Date_Taken_Subsec() As String
            Get
                Return NameOf(bxw_Date_Taken_Subsec)
            End Get
        End Property
        Friend Shared ReadOnly Property byw_CompressionMethod() As String
            Get
                Return NameOf(byw_CompressionMethod)
            End Get
        End Property
        Friend Shared ReadOnly Property bz_Mht_Subject() As String
            Get
                Return NameOf(bz_Mht_Subject)
            End Get
        End Property
        Friend Shared ReadOnly Property bz_Return_Path() As String
            Get
                Return NameOf(bz_Return_Path)
            End Get
        End Property
        Friend Shared ReadOnly Property bzyc_Halftone_Degree() As String
            Get
                Return NameOf(bzyc_Halftone_Degree)
            End Get
        End Property
        Friend Shared ReadOnly Property ca_Mht_XMimeOle() As String
            Get
                Return NameOf(ca_Mht_XMimeOle)
            End Get
        End Property
        Friend Shared ReadOnly Property cfat_GpsGpsMeasureMode() As String
            Get
                Return NameOf(cfat_GpsGpsMeasureMode)
            End Get
        End Property
        Friend Shared ReadOnly Property cfav_GpsGpsStatus() As String
            Get
                Return NameOf(cfav_GpsGpsStatus)
            End Get
        End Property
        Friend Shared ReadOnly Property cfge_GPSLatitude() As String
            Get
                Return NameOf(cfge_GPSLatitude)
            End Get
        End Property
        Friend Shared ReadOnly Property cfge_GPSLongitude() As String
            Get
                Return NameOf(cfge_GPSLongitude)
            End Get
        End Property
        Friend Shared ReadOnly Property cfk_GpsImgDirRef() As String
            Get
                Return NameOf(cfk_GpsImgDirRef)
            End Get
        End Property
        Friend Shared ReadOnly Property cfki_Track() As String
            Get
                Return NameOf(cfki_Track)
            End Get
        End Property
        Friend Shared ReadOnly Property cfkj_GpsDestLongRef() As String
            Get
                Return NameOf(cfkj_GpsDestLongRef)
            End Get
        End Property
        Friend Shared ReadOnly Property chtb_GpsTrackRef() As String
            Get
                Return NameOf(chtb_GpsTrackRef)
            End Get
        End Property
        Friend Shared ReadOnly Property cio_Odf_Total_Editing_Time() As String
            Get
                Return NameOf(cio_Odf_Total_Editing_Time)
            End Get
        End Property
        Friend Shared ReadOnly Property cs_Software_used() As String
            Get
                Return NameOf(cs_Software_used)
            End Get
        End Property
        Friend Shared ReadOnly Property csyr_GpsLongitudeRef() As String
            Get
                Return NameOf(csyr_GpsLongitudeRef)
            End Get
        End Property
        Friend Shared ReadOnly Property ctrs_Reply_To_Display_Name() As String
            Get
                Return NameOf(ctrs_Reply_To_Display_Name)
            End Get
        End Property
        Friend Shared ReadOnly Property ctu_CC_Display_Names() As String
            Get
                Return NameOf(ctu_CC_Display_Names)
            End Get
        End Property
        Friend Shared ReadOnly Property cu_From_Host() As String
            Get
                Return NameOf(cu_From_Host)
            End Get
        End Property
        Friend Shared ReadOnly Property cu_Odp_RevisionNumber() As String
            Get
                Return NameOf(cu_Odp_RevisionNumber)
            End Get
        End Property
        Friend Shared ReadOnly Property cwgs_Odf_Total_Editing_Time() As String
            Get
                Return NameOf(cwgs_Odf_Total_Editing_Time)
            End Get
        End Property
        Friend Shared ReadOnly Property cypz_Preview_Size() As String
            Get
                Return NameOf(cypz_Preview_Size)
            End Get
        End Property
        Friend Shared ReadOnly Property dch_TotalEditingTime() As String
            Get
                Return NameOf(dch_TotalEditingTime)
            End Get
        End Property
        Friend Shared ReadOnly Property dftd_Compressed_Bits_Per_Pixel() As String
            Get
                Return NameOf(dftd_Compressed_Bits_Per_Pixel)
            End Get
        End Property
        Friend Shared ReadOnly Property dgd_GpsSpeedRef() As String
            Get
                Return NameOf(dgd_GpsSpeedRef)
            End Get
        End Property
        Friend Shared ReadOnly Property dgi_HalftoneLPI_Unit() As String
            Get
                Return NameOf(dgi_HalftoneLPI_Unit)
            End Get
        End Property
        Friend Shared ReadOnly Property dhcj_OdfPresComment() As String
            Get
                Return NameOf(dhcj_OdfPresComment)
            End Get
        End Property
        Friend Shared ReadOnly Property dhp_Halftone_Misc() As String
            Get
                Return NameOf(dhp_Halftone_Misc)
            End Get
        End Property
        Friend Shared ReadOnly Property dhv_Font_Names() As String
            Get
                Return NameOf(dhv_Font_Names)
            End Get
        End Property
        Friend Shared ReadOnly Property dhx_OdfPresAuthor() As String
            Get
                Return NameOf(dhx_OdfPresAuthor)
            End Get
        End Property
        Friend Shared ReadOnly Property dif_Font_Types() As String
            Get
                Return NameOf(dif_Font_Types)
            End Get
        End Property
        Friend Shared ReadOnly Property dk_Odt_RevisionNumber() As String
            Get
                Return NameOf(dk_Odt_RevisionNumber)
            End Get
        End Property
        Friend Shared ReadOnly Property dmh_Content_Type() As String
            Get
                Return NameOf(dmh_Content_Type)
            End Get
        End Property
        Friend Shared ReadOnly Property dmm_Halftone_Screen() As String
            Get
                Return NameOf(dmm_Halftone_Screen)
            End Get
        End Property
        Friend Shared ReadOnly Property doc_OdpModified() As String
            Get
                Return NameOf(doc_OdpModified)
            End Get
        End Property
        Friend Shared ReadOnly Property doey_Halftone_Shape() As String
            Get
                Return NameOf(doey_Halftone_Shape)
            End Get
        End Property
        Friend Shared ReadOnly Property dpj_CompressedSize() As String
            Get
                Return NameOf(dpj_CompressedSize)
            End Get
        End Property
        Friend Shared ReadOnly Property dq_Camera_Maker() As String
            Get
                Return NameOf(dq_Camera_Maker)
            End Get
        End Property
        Friend Shared ReadOnly Property dr_Message_ID() As String
            Get
                Return NameOf(dr_Message_ID)
            End Get
        End Property
        Friend Shared ReadOnly Property dtmj_Date_Taken_Subsec() As String
            Get
                Return NameOf(dtmj_Date_Taken_Subsec)
            End Get
        End Property
        Friend Shared ReadOnly Property du_Odf_Title() As String
            Get
                Return NameOf(du_Odf_Title)
            End Get
        End Property
        Friend Shared ReadOnly Property dusf_Exposure_Index() As String
            Get
                Return NameOf(dusf_Exposure_Index)
            End Get
        End Property
        Friend Shared ReadOnly Property dwo_GpsMapDatum() As String
            Get
                Return NameOf(dwo_GpsMapDatum)
            End Get
        End Property
        Friend Shared ReadOnly Property dzx_Reference_black_white() As String
            Get
                Return NameOf(dzx_Reference_black_white)
            End Get
        End Property
        Friend Shared ReadOnly Property ebai_Thumbnail_JPG_Format() As String
            Get
                Return NameOf(ebai_Thumbnail_JPG_Format)
            End Get
        End Property
        Friend Shared ReadOnly Property ebej_Exposure_Time() As String
            Get
                Return NameOf(ebej_Exposure_Time)
            End Get
        End Property
        Friend Shared ReadOnly Property ecbo_FileCount() As String
            Get
                Return NameOf(ecbo_FileCount)
            End Get
        End Property
        Friend Shared ReadOnly Property ecbp_FileNames() As String
            Get
                Return NameOf(ecbp_FileNames)
            End Get
        End Property
        Friend Shared ReadOnly Property edr_Flash_energy() As String
            Get
                Return NameOf(edr_Flash_energy)
            End Get
        End Property
        Friend Shared ReadOnly Property edrf_Cell_Height() As String
            Get
                Return NameOf(edrf_Cell_Height)
            End Get
        End Property
        Friend Shared ReadOnly Property eei_Creation_Date() As String
            Get
                Return NameOf(eei_Creation_Date)
            End Get
        End Property
        Friend Shared ReadOnly Property efx_Message_Delivery_Time() As String
            Get
                Return NameOf(efx_Message_Delivery_Time)
            End Get
        End Property
        Friend Shared ReadOnly Property egd_SubfileType() As String
            Get
                Return NameOf(egd_SubfileType)
            End Get
        End Property
        Friend Shared ReadOnly Property egm_Pixel_Unit() As String
            Get
                Return NameOf(egm_Pixel_Unit)
            End Get
        End Property
        Friend Shared ReadOnly Property ehi_Gamma() As String
            Get
                Return NameOf(ehi_Gamma)
            End Get
        End Property
        Friend Shared ReadOnly Property eia_Date_Taken_Subsec() As String
            Get
                Return NameOf(eia_Date_Taken_Subsec)
            End Get
        End Property
        Friend Shared ReadOnly Property ek__Could_not_enumerate_specified_file_property_set__0___X___1___2_() As String
            Get
                Return NameOf(ek__Could_not_enumerate_specified_file_property_set__0___X___1___2_)
            End Get
        End Property
        Friend Shared ReadOnly Property ekn_Message_Submit_Time() As String
            Get
                Return NameOf(ekn_Message_Submit_Time)
            End Get
        End Property
        Friend Shared ReadOnly Property eoz_Message_Creation_Time() As String
            Get
                Return NameOf(eoz_Message_Creation_Time)
            End Get
        End Property
        Friend Shared ReadOnly Property etl_Total_Editing_Time() As String
            Get
                Return NameOf(etl_Total_Editing_Time)
            End Get
        End Property
        Friend Shared ReadOnly Property evg_OdpCreationDate() As String
            Get
                Return NameOf(evg_OdpCreationDate)
            End Get
        End Property
        Friend Shared ReadOnly Property ext_Comment() As String
            Get
                Return NameOf(ext_Comment)
            End Get
        End Property
        Friend Shared ReadOnly Property ezm_GpsDestDistRef() As String
            Get
                Return NameOf(ezm_GpsDestDistRef)
            End Get
        End Property
        Friend Shared ReadOnly Property faea_Album() As String
            Get
                Return NameOf(faea_Album)
            End Get
        End Property
        Friend Shared ReadOnly Property ff_Genre() As String
            Get
                Return NameOf(ff_Genre)
            End Get
        End Property
        Friend Shared ReadOnly Property fhm_Camera_Model() As String
            Get
                Return NameOf(fhm_Camera_Model)
            End Get
        End Property
        Friend Shared ReadOnly Property flce_Category() As String
            Get
                Return NameOf(flce_Category)
            End Get
        End Property
        Friend Shared ReadOnly Property fln_CC_Hosts() As String
            Get
                Return NameOf(fln_CC_Hosts)
            End Get
        End Property
        Friend Shared ReadOnly Property flt_Application_Name() As String
            Get
                Return NameOf(flt_Application_Name)
            End Get
        End Property
        Friend Shared ReadOnly Property fmt_Unable_to_read_specified_file() As String
            Get
                Return NameOf(fmt_Unable_to_read_specified_file)
            End Get
        End Property
        Friend Shared ReadOnly Property fr_Template() As String
            Get
                Return NameOf(fr_Template)
            End Get
        End Property
        Friend Shared ReadOnly Property frt_Has_Attachments() As String
            Get
                Return NameOf(frt_Has_Attachments)
            End Get
        End Property
        Friend Shared ReadOnly Property fs_Message_Title() As String
            Get
                Return NameOf(fs_Message_Title)
            End Get
        End Property
        Friend Shared ReadOnly Property fss_GpsDestLat() As String
            Get
                Return NameOf(fss_GpsDestLat)
            End Get
        End Property
        Friend Shared ReadOnly Property ftvg_Attachment_Names() As String
            Get
                Return NameOf(ftvg_Attachment_Names)
            End Get
        End Property
        Friend Shared ReadOnly Property ftvh_Attachment_Count() As String
            Get
                Return NameOf(ftvh_Attachment_Count)
            End Get
        End Property
        Friend Shared ReadOnly Property fzad_Halftone_LPI() As String
            Get
                Return NameOf(fzad_Halftone_LPI)
            End Get
        End Property
        Friend Shared ReadOnly Property ga_Headers_Count() As String
            Get
                Return NameOf(ga_Headers_Count)
            End Get
        End Property
        Friend Shared ReadOnly Property ggu_Gray_Response_Curve() As String
            Get
                Return NameOf(ggu_Gray_Response_Curve)
            End Get
        End Property
        Friend Shared ReadOnly Property gh_OdsTitle() As String
            Get
                Return NameOf(gh_OdsTitle)
            End Get
        End Property
        Friend Shared ReadOnly Property gs_Page_Name() As String
            Get
                Return NameOf(gs_Page_Name)
            End Get
        End Property
        Friend Shared ReadOnly Property gu_Author() As String
            Get
                Return NameOf(gu_Author)
            End Get
        End Property
        Friend Shared ReadOnly Property gv_Subject() As String
            Get
                Return NameOf(gv_Subject)
            End Get
        End Property
        Friend Shared ReadOnly Property gwt_Pixel_format() As String
            Get
                Return NameOf(gwt_Pixel_format)
            End Get
        End Property
        Friend Shared ReadOnly Property gyq_ThreshHolding() As String
            Get
                Return NameOf(gyq_ThreshHolding)
            End Get
        End Property
        Friend Shared ReadOnly Property hcq_Horizontal_resolution() As String
            Get
                Return NameOf(hcq_Horizontal_resolution)
            End Get
        End Property
        Friend Shared ReadOnly Property hdir_Edit_Time() As String
            Get
                Return NameOf(hdir_Edit_Time)
            End Get
        End Property
        Friend Shared ReadOnly Property hin_SpatialFRLength() As String
            Get
                Return NameOf(hin_SpatialFRLength)
            End Get
        End Property
        Friend Shared ReadOnly Property hl_() As String
            Get
                Return NameOf(hl_)
            End Get
        End Property
        Friend Shared ReadOnly Property hly_Title() As String
            Get
                Return NameOf(hly_Title)
            End Get
        End Property
        Friend Shared ReadOnly Property ho_Date_Last_Modified() As String
            Get
                Return NameOf(ho_Date_Last_Modified)
            End Get
        End Property
        Friend Shared ReadOnly Property ho_Planar_config() As String
            Get
                Return NameOf(ho_Planar_config)
            End Get
        End Property
        Friend Shared ReadOnly Property hoa_Color_space() As String
            Get
                Return NameOf(hoa_Color_space)
            End Get
        End Property
        Friend Shared ReadOnly Property hoab_StripBytesCount() As String
            Get
                Return NameOf(hoab_StripBytesCount)
            End Get
        End Property
        Friend Shared ReadOnly Property hp_Date_Taken_Original() As String
            Get
                Return NameOf(hp_Date_Taken_Original)
            End Get
        End Property
        Friend Shared ReadOnly Property hrd_Image_Description() As String
            Get
                Return NameOf(hrd_Image_Description)
            End Get
        End Property
        Friend Shared ReadOnly Property iakt_ICC_Profile_Descriptor() As String
            Get
                Return NameOf(iakt_ICC_Profile_Descriptor)
            End Get
        End Property
        Friend Shared ReadOnly Property iasc_Dimensions() As String
            Get
                Return NameOf(iasc_Dimensions)
            End Get
        End Property
        Friend Shared ReadOnly Property idm_Live_Preview() As String
            Get
                Return NameOf(idm_Live_Preview)
            End Get
        End Property
        Friend Shared ReadOnly Property iev_Last_Author() As String
            Get
                Return NameOf(iev_Last_Author)
            End Get
        End Property
        Friend Shared ReadOnly Property iex_Metering_mode() As String
            Get
                Return NameOf(iex_Metering_mode)
            End Get
        End Property
        Friend Shared ReadOnly Property iga_Odf_RevisionNumber() As String
            Get
                Return NameOf(iga_Odf_RevisionNumber)
            End Get
        End Property
        Friend Shared ReadOnly Property ihdv_Character_Count() As String
            Get
                Return NameOf(ihdv_Character_Count)
            End Get
        End Property
        Friend Shared ReadOnly Property ikh_Frame_count() As String
            Get
                Return NameOf(ikh_Frame_count)
            End Get
        End Property
        Friend Shared ReadOnly Property iko_Pixel_per_unit_X() As String
            Get
                Return NameOf(iko_Pixel_per_unit_X)
            End Get
        End Property
        Friend Shared ReadOnly Property ikpt_Flash_Mode() As String
            Get
                Return NameOf(ikpt_Flash_Mode)
            End Get
        End Property
        Friend Shared ReadOnly Property iof_FreeByteCounts() As String
            Get
                Return NameOf(iof_FreeByteCounts)
            End Get
        End Property
        Friend Shared ReadOnly Property iou_FreeOffset() As String
            Get
                Return NameOf(iou_FreeOffset)
            End Get
        End Property
        Friend Shared ReadOnly Property iov_Creation_Date() As String
            Get
                Return NameOf(iov_Creation_Date)
            End Get
        End Property
        Friend Shared ReadOnly Property iov_Odf_Creation_Date() As String
            Get
                Return NameOf(iov_Odf_Creation_Date)
            End Get
        End Property
        Friend Shared ReadOnly Property iov_Rating() As String
            Get
                Return NameOf(iov_Rating)
            End Get
        End Property
        Friend Shared ReadOnly Property iro_Orientation() As String
            Get
                Return NameOf(iro_Orientation)
            End Get
        End Property
        Friend Shared ReadOnly Property ise_FMTID_DocSummaryInformationGuidString() As String
            Get
                Return NameOf(ise_FMTID_DocSummaryInformationGuidString)
            End Get
        End Property
        Friend Shared ReadOnly Property ise_FMTID_InternetSiteGuidString() As String
            Get
                Return NameOf(ise_FMTID_InternetSiteGuidString)
            End Get
        End Property
        Friend Shared ReadOnly Property ise_FMTID_SummaryInformationGuidString() As String
            Get
                Return NameOf(ise_FMTID_SummaryInformationGuidString)
            End Get
        End Property
        Friend Shared ReadOnly Property ise_FMTID_UserDefinedPropertiesGuidString() As String
            Get
                Return NameOf(ise_FMTID_UserDefinedPropertiesGuidString)
            End Get
        End Property
        Friend Shared ReadOnly Property itwn_GPSAltitudeRef() As String
            Get
                Return NameOf(itwn_GPSAltitudeRef)
            End Get
        End Property
        Friend Shared ReadOnly Property ix_OdsRevisionNumber() As String
            Get
                Return NameOf(ix_OdsRevisionNumber)
            End Get
        End Property
        Friend Shared ReadOnly Property jfm_Pixel_Y_Dimension() As String
            Get
                Return NameOf(jfm_Pixel_Y_Dimension)
            End Get
        End Property
        Friend Shared ReadOnly Property jfn_Pixel_X_Dimension() As String
            Get
                Return NameOf(jfn_Pixel_X_Dimension)
            End Get
        End Property
        Friend Shared ReadOnly Property jv_Last_Printed() As String
            Get
                Return NameOf(jv_Last_Printed)
            End Get
        End Property
        Friend Shared ReadOnly Property k_Page_Name() As String
            Get
                Return NameOf(k_Page_Name)
            End Get
        End Property
        Friend Shared ReadOnly Property kdb_GpsGpsDop() As String
            Get
                Return NameOf(kdb_GpsGpsDop)
            End Get
        End Property
        Friend Shared ReadOnly Property kdq_JPEG_InterFormat() As String
            Get
                Return NameOf(kdq_JPEG_InterFormat)
            End Get
        End Property
        Friend Shared ReadOnly Property keeb_New_Subfile_Type() As String
            Get
                Return NameOf(keeb_New_Subfile_Type)
            End Get
        End Property
        Friend Shared ReadOnly Property kgb_GpsGpsTime() As String
            Get
                Return NameOf(kgb_GpsGpsTime)
            End Get
        End Property
        Friend Shared ReadOnly Property kk_Light_Source() As String
            Get
                Return NameOf(kk_Light_Source)
            End Get
        End Property
        Friend Shared ReadOnly Property kl_Brightness() As String
            Get
                Return NameOf(kl_Brightness)
            End Get
        End Property
        Friend Shared ReadOnly Property km_Max_Aperture() As String
            Get
                Return NameOf(km_Max_Aperture)
            End Get
        End Property
        Friend Shared ReadOnly Property kng_Subject_LOC() As String
            Get
                Return NameOf(kng_Subject_LOC)
            End Get
        End Property
        Friend Shared ReadOnly Property koa_Height() As String
            Get
                Return NameOf(koa_Height)
            End Get
        End Property
        Friend Shared ReadOnly Property kov_Orientation() As String
            Get
                Return NameOf(kov_Orientation)
            End Get
        End Property
        Friend Shared ReadOnly Property ksqr_Frame_Count() As String
            Get
                Return NameOf(ksqr_Frame_Count)
            End Get
        End Property
        Friend Shared ReadOnly Property kuie_Subject_Distance() As String
            Get
                Return NameOf(kuie_Subject_Distance)
            End Get
        End Property
        Friend Shared ReadOnly Property kv_Luminance() As String
            Get
                Return NameOf(kv_Luminance)
            End Get
        End Property
        Friend Shared ReadOnly Property kyh_GpsGpsSatellites() As String
            Get
                Return NameOf(kyh_GpsGpsSatellites)
            End Get
        End Property
        Friend Shared ReadOnly Property kyq_Page_Mode() As String
            Get
                Return NameOf(kyq_Page_Mode)
            End Get
        End Property
        Friend Shared ReadOnly Property kzb_Page_number() As String
            Get
                Return NameOf(kzb_Page_number)
            End Get
        End Property
        Friend Shared ReadOnly Property kzc_YPosition() As String
            Get
                Return NameOf(kzc_YPosition)
            End Get
        End Property
        Friend Shared ReadOnly Property lah_FileSystem() As String
            Get
                Return NameOf(lah_FileSystem)
            End Get
        End Property
        Friend Shared ReadOnly Property lch_GpsDestLatRef() As String
            Get
                Return NameOf(lch_GpsDestLatRef)
            End Get
        End Property
        Friend Shared ReadOnly Property lek_Page_Height() As String
            Get
                Return NameOf(lek_Page_Height)
            End Get
        End Property
        Friend Shared ReadOnly Property lfvp_MMClips() As String
            Get
                Return NameOf(lfvp_MMClips)
            End Get
        End Property
        Friend Shared ReadOnly Property lh_File_source() As String
            Get
                Return NameOf(lh_File_source)
            End Get
        End Property
        Friend Shared ReadOnly Property lh_Odf_Comment() As String
            Get
                Return NameOf(lh_Odf_Comment)
            End Get
        End Property
        Friend Shared ReadOnly Property lh_Pages() As String
            Get
                Return NameOf(lh_Pages)
            End Get
        End Property
        Friend Shared ReadOnly Property lh_Received() As String
            Get
                Return NameOf(lh_Received)
            End Get
        End Property
        Friend Shared ReadOnly Property li_FeedURL() As String
            Get
                Return NameOf(li_FeedURL)
            End Get
        End Property
        Friend Shared ReadOnly Property lk_ColorSpace() As String
            Get
                Return NameOf(lk_ColorSpace)
            End Get
        End Property
        Friend Shared ReadOnly Property lo_IID_IPropertySetStorageGuidString() As String
            Get
                Return NameOf(lo_IID_IPropertySetStorageGuidString)
            End Get
        End Property
        Friend Shared ReadOnly Property loup_Lens_aperture() As String
            Get
                Return NameOf(loup_Lens_aperture)
            End Get
        End Property
        Friend Shared ReadOnly Property lov_Notes() As String
            Get
                Return NameOf(lov_Notes)
            End Get
        End Property
        Friend Shared ReadOnly Property lsk_Samples_per_pixel() As String
            Get
                Return NameOf(lsk_Samples_per_pixel)
            End Get
        End Property
        Friend Shared ReadOnly Property lsnh_SamplesPerPixel() As String
            Get
                Return NameOf(lsnh_SamplesPerPixel)
            End Get
        End Property
        Friend Shared ReadOnly Property lzm_Modified_Date() As String
            Get
                Return NameOf(lzm_Modified_Date)
            End Get
        End Property
        Friend Shared ReadOnly Property ma_Thumbnail_Caption() As String
            Get
                Return NameOf(ma_Thumbnail_Caption)
            End Get
        End Property
        Friend Shared ReadOnly Property man_Host_Computer() As String
            Get
                Return NameOf(man_Host_Computer)
            End Get
        End Property
        Friend Shared ReadOnly Property md_Keywords() As String
            Get
                Return NameOf(md_Keywords)
            End Get
        End Property
        Friend Shared ReadOnly Property md_Odf_Keywords() As String
            Get
                Return NameOf(md_Odf_Keywords)
            End Get
        End Property
        Friend Shared ReadOnly Property md_Odt_Keywords() As String
            Get
                Return NameOf(md_Odt_Keywords)
            End Get
        End Property
        Friend Shared ReadOnly Property mfd_Vertical_Resolution() As String
            Get
                Return NameOf(mfd_Vertical_Resolution)
            End Get
        End Property
        Friend Shared ReadOnly Property mme_Page_Layout() As String
            Get
                Return NameOf(mme_Page_Layout)
            End Get
        End Property
        Friend Shared ReadOnly Property mmq_Halftone_Hints() As String
            Get
                Return NameOf(mmq_Halftone_Hints)
            End Get
        End Property
        Friend Shared ReadOnly Property mmtt_Message_Last_Modification_Time() As String
            Get
                Return NameOf(mmtt_Message_Last_Modification_Time)
            End Get
        End Property
        Friend Shared ReadOnly Property mnu_Page_Orientation() As String
            Get
                Return NameOf(mnu_Page_Orientation)
            End Get
        End Property
        Friend Shared ReadOnly Property mrm_Width() As String
            Get
                Return NameOf(mrm_Width)
            End Get
        End Property
        Friend Shared ReadOnly Property my_Thumbnail_CompressedSize() As String
            Get
                Return NameOf(my_Thumbnail_CompressedSize)
            End Get
        End Property
        Friend Shared ReadOnly Property nc_Thumbnail_StripBytesCount() As String
            Get
                Return NameOf(nc_Thumbnail_StripBytesCount)
            End Get
        End Property
        Friend Shared ReadOnly Property ngtl_Presentation_Format() As String
            Get
                Return NameOf(ngtl_Presentation_Format)
            End Get
        End Property
        Friend Shared ReadOnly Property nij_JPEG_Proc() As String
            Get
                Return NameOf(nij_JPEG_Proc)
            End Get
        End Property
        Friend Shared ReadOnly Property nje_Sensing_method() As String
            Get
                Return NameOf(nje_Sensing_method)
            End Get
        End Property
        Friend Shared ReadOnly Property nup_Srgb_Rendering_Intent() As String
            Get
                Return NameOf(nup_Srgb_Rendering_Intent)
            End Get
        End Property
        Friend Shared ReadOnly Property odfz_StripOffsets() As String
            Get
                Return NameOf(odfz_StripOffsets)
            End Get
        End Property
        Friend Shared ReadOnly Property old_Odt_CreationDate() As String
            Get
                Return NameOf(old_Odt_CreationDate)
            End Get
        End Property
        Friend Shared ReadOnly Property oof_Thumbnail_Reference_Black_and_White() As String
            Get
                Return NameOf(oof_Thumbnail_Reference_Black_and_White)
            End Get
        End Property
        Friend Shared ReadOnly Property oy_CC_Users() As String
            Get
                Return NameOf(oy_CC_Users)
            End Get
        End Property
        Friend Shared ReadOnly Property pf_MinSampleValue() As String
            Get
                Return NameOf(pf_MinSampleValue)
            End Get
        End Property
        Friend Shared ReadOnly Property pfur_Document_name() As String
            Get
                Return NameOf(pfur_Document_name)
            End Get
        End Property
        Friend Shared ReadOnly Property pjnd_Gray_Response_Unit() As String
            Get
                Return NameOf(pjnd_Gray_Response_Unit)
            End Get
        End Property
        Friend Shared ReadOnly Property pka_GpsDestBear() As String
            Get
                Return NameOf(pka_GpsDestBear)
            End Get
        End Property
        Friend Shared ReadOnly Property pky_MaxSampleValue() As String
            Get
                Return NameOf(pky_MaxSampleValue)
            End Get
        End Property
        Friend Shared ReadOnly Property pl_Program_Mode() As String
            Get
                Return NameOf(pl_Program_Mode)
            End Get
        End Property
        Friend Shared ReadOnly Property pof_Title() As String
            Get
                Return NameOf(pof_Title)
            End Get
        End Property
        Friend Shared ReadOnly Property pr_Photometric() As String
            Get
                Return NameOf(pr_Photometric)
            End Get
        End Property
        Friend Shared ReadOnly Property prof_Metadata_Date() As String
            Get
                Return NameOf(prof_Metadata_Date)
            End Get
        End Property
        Friend Shared ReadOnly Property pt__Could_not_retrieve_file_property_setification() As String
            Get
                Return NameOf(pt__Could_not_retrieve_file_property_setification)
            End Get
        End Property
        Friend Shared ReadOnly Property qb_Chrominance() As String
            Get
                Return NameOf(qb_Chrominance)
            End Get
        End Property
        Friend Shared ReadOnly Property qbb_Specific_properties() As String
            Get
                Return NameOf(qbb_Specific_properties)
            End Get
        End Property
        Friend Shared ReadOnly Property qh_Thread_Index() As String
            Get
                Return NameOf(qh_Thread_Index)
            End Get
        End Property
        Friend Shared ReadOnly Property qmq_Version() As String
            Get
                Return NameOf(qmq_Version)
            End Get
        End Property
        Friend Shared ReadOnly Property qq_GpsImgDir() As String
            Get
                Return NameOf(qq_GpsImgDir)
            End Get
        End Property
        Friend Shared ReadOnly Property qrjs_Transfer_Function() As String
            Get
                Return NameOf(qrjs_Transfer_Function)
            End Get
        End Property
        Friend Shared ReadOnly Property ra_Producer() As String
            Get
                Return NameOf(ra_Producer)
            End Get
        End Property
        Friend Shared ReadOnly Property rar_Date_Taken() As String
            Get
                Return NameOf(rar_Date_Taken)
            End Get
        End Property
        Friend Shared ReadOnly Property rcza_Attachment_IDs() As String
            Get
                Return NameOf(rcza_Attachment_IDs)
            End Get
        End Property
        Friend Shared ReadOnly Property rd_Bytes() As String
            Get
                Return NameOf(rd_Bytes)
            End Get
        End Property
        Friend Shared ReadOnly Property rer_Focal_plane_YResolution() As String
            Get
                Return NameOf(rer_Focal_plane_YResolution)
            End Get
        End Property
        Friend Shared ReadOnly Property rg_Lines() As String
            Get
                Return NameOf(rg_Lines)
            End Get
        End Property
        Friend Shared ReadOnly Property rj_Bits_per_pixel() As String
            Get
                Return NameOf(rj_Bits_per_pixel)
            End Get
        End Property
        Friend Shared ReadOnly Property rkws_Last_Modified_Dates() As String
            Get
                Return NameOf(rkws_Last_Modified_Dates)
            End Get
        End Property
        Friend Shared ReadOnly Property rky_White_Point() As String
            Get
                Return NameOf(rky_White_Point)
            End Get
        End Property
        Friend Shared ReadOnly Property rl_Thumbnail() As String
            Get
                Return NameOf(rl_Thumbnail)
            End Get
        End Property
        Friend Shared ReadOnly Property ro_Recipient_Names() As String
            Get
                Return NameOf(ro_Recipient_Names)
            End Get
        End Property
        Friend Shared ReadOnly Property rom_Focal_plane_XResolution() As String
            Get
                Return NameOf(rom_Focal_plane_XResolution)
            End Get
        End Property
        Friend Shared ReadOnly Property rone_Focal_plane_resolution_unit() As String
            Get
                Return NameOf(rone_Focal_plane_resolution_unit)
            End Get
        End Property
        Friend Shared ReadOnly Property rsy_Paragraphs() As String
            Get
                Return NameOf(rsy_Paragraphs)
            End Get
        End Property
        Friend Shared ReadOnly Property rv_Xmimeole() As String
            Get
                Return NameOf(rv_Xmimeole)
            End Get
        End Property
        Friend Shared ReadOnly Property rxz_GpsDestLong() As String
            Get
                Return NameOf(rxz_GpsDestLong)
            End Get
        End Property
        Friend Shared ReadOnly Property sgz_Sender() As String
            Get
                Return NameOf(sgz_Sender)
            End Get
        End Property
        Friend Shared ReadOnly Property si_Thumbnail_Planar_config() As String
            Get
                Return NameOf(si_Thumbnail_Planar_config)
            End Get
        End Property
        Friend Shared ReadOnly Property sk_Resolution_X() As String
            Get
                Return NameOf(sk_Resolution_X)
            End Get
        End Property
        Friend Shared ReadOnly Property skh_Extra_samples() As String
            Get
                Return NameOf(skh_Extra_samples)
            End Get
        End Property
        Friend Shared ReadOnly Property td_Artist() As String
            Get
                Return NameOf(td_Artist)
            End Get
        End Property
        Friend Shared ReadOnly Property tf_Revision_number() As String
            Get
                Return NameOf(tf_Revision_number)
            End Get
        End Property
        Friend Shared ReadOnly Property th_Company() As String
            Get
                Return NameOf(th_Company)
            End Get
        End Property
        Friend Shared ReadOnly Property th_GpsTrack() As String
            Get
                Return NameOf(th_GpsTrack)
            End Get
        End Property
        Friend Shared ReadOnly Property tic_Thumbnail_Compression() As String
            Get
                Return NameOf(tic_Thumbnail_Compression)
            End Get
        End Property
        Friend Shared ReadOnly Property tj_Manager() As String
            Get
                Return NameOf(tj_Manager)
            End Get
        End Property
        Friend Shared ReadOnly Property tl_Fill_Order() As String
            Get
                Return NameOf(tl_Fill_Order)
            End Get
        End Property
        Friend Shared ReadOnly Property tm_Copyright() As String
            Get
                Return NameOf(tm_Copyright)
            End Get
        End Property
        Friend Shared ReadOnly Property tnq_ResolutionXLengthUnit() As String
            Get
                Return NameOf(tnq_ResolutionXLengthUnit)
            End Get
        End Property
        Friend Shared ReadOnly Property trt_Create_date_Time() As String
            Get
                Return NameOf(trt_Create_date_Time)
            End Get
        End Property
        Friend Shared ReadOnly Property tui_Headings_Pair() As String
            Get
                Return NameOf(tui_Headings_Pair)
            End Get
        End Property
        Friend Shared ReadOnly Property txj_Mimie_Version() As String
            Get
                Return NameOf(txj_Mimie_Version)
            End Get
        End Property
        Friend Shared ReadOnly Property tyaj_JPEGPointTransformsCount() As String
            Get
                Return NameOf(tyaj_JPEGPointTransformsCount)
            End Get
        End Property
        Friend Shared ReadOnly Property tye_JPEGRestartIntervalCount() As String
            Get
                Return NameOf(tye_JPEGRestartIntervalCount)
            End Get
        End Property
        Friend Shared ReadOnly Property tyh_JPEGQualityCount() As String
            Get
                Return NameOf(tyh_JPEGQualityCount)
            End Get
        End Property
        Friend Shared ReadOnly Property uail_Thumbnail_ResolutionUnit() As String
            Get
                Return NameOf(uail_Thumbnail_ResolutionUnit)
            End Get
        End Property
        Friend Shared ReadOnly Property uao_ResolutionYLengthUnit() As String
            Get
                Return NameOf(uao_ResolutionYLengthUnit)
            End Get
        End Property
        Friend Shared ReadOnly Property ue_Thumbnail_ColorDepth() As String
            Get
                Return NameOf(ue_Thumbnail_ColorDepth)
            End Get
        End Property
        Friend Shared ReadOnly Property uotz_Last_saved_by() As String
            Get
                Return NameOf(uotz_Last_saved_by)
            End Get
        End Property
        Friend Shared ReadOnly Property uqon_Thumbnail_StripOffsets() As String
            Get
                Return NameOf(uqon_Thumbnail_StripOffsets)
            End Get
        End Property
        Friend Shared ReadOnly Property us_Date_Modified() As String
            Get
                Return NameOf(us_Date_Modified)
            End Get
        End Property
        Friend Shared ReadOnly Property usfk_XPosition() As String
            Get
                Return NameOf(usfk_XPosition)
            End Get
        End Property
        Friend Shared ReadOnly Property uwk_Recipient_Address() As String
            Get
                Return NameOf(uwk_Recipient_Address)
            End Get
        End Property
        Friend Shared ReadOnly Property vc_Predictor() As String
            Get
                Return NameOf(vc_Predictor)
            End Get
        End Property
        Friend Shared ReadOnly Property vcsa_Version() As String
            Get
                Return NameOf(vcsa_Version)
            End Get
        End Property
        Friend Shared ReadOnly Property vde_Print_Flags() As String
            Get
                Return NameOf(vde_Print_Flags)
            End Get
        End Property
        Friend Shared ReadOnly Property vdgs_Word_count() As String
            Get
                Return NameOf(vdgs_Word_count)
            End Get
        End Property
        Friend Shared ReadOnly Property vjl_PrintFlagsVersion() As String
            Get
                Return NameOf(vjl_PrintFlagsVersion)
            End Get
        End Property
        Friend Shared ReadOnly Property vkk_Reply_To_Address() As String
            Get
                Return NameOf(vkk_Reply_To_Address)
            End Get
        End Property
        Friend Shared ReadOnly Property vwfs_Thumbnail_Size() As String
            Get
                Return NameOf(vwfs_Thumbnail_Size)
            End Get
        End Property
        Friend Shared ReadOnly Property vz_Rows_per_strip() As String
            Get
                Return NameOf(vz_Rows_per_strip)
            End Get
        End Property
        Friend Shared ReadOnly Property wb_Hidden() As String
            Get
                Return NameOf(wb_Hidden)
            End Get
        End Property
        Friend Shared ReadOnly Property we_Cc_Count() As String
            Get
                Return NameOf(we_Cc_Count)
            End Get
        End Property
        Friend Shared ReadOnly Property whw_UnCompressedSize() As String
            Get
                Return NameOf(whw_UnCompressedSize)
            End Get
        End Property
        Friend Shared ReadOnly Property wicq_Thumbnail_Primary_Chromaticities() As String
            Get
                Return NameOf(wicq_Thumbnail_Primary_Chromaticities)
            End Get
        End Property
        Friend Shared ReadOnly Property wigv_Thumbnail_row_bytes() As String
            Get
                Return NameOf(wigv_Thumbnail_row_bytes)
            End Get
        End Property
        Friend Shared ReadOnly Property wmi_ISO_Speed() As String
            Get
                Return NameOf(wmi_ISO_Speed)
            End Get
        End Property
        Friend Shared ReadOnly Property woq_OdpTitle() As String
            Get
                Return NameOf(woq_OdpTitle)
            End Get
        End Property
        Friend Shared ReadOnly Property wpm_Thumbnail_Format() As String
            Get
                Return NameOf(wpm_Thumbnail_Format)
            End Get
        End Property
        Friend Shared ReadOnly Property xcw_Reply_To_Host() As String
            Get
                Return NameOf(xcw_Reply_To_Host)
            End Get
        End Property
        Friend Shared ReadOnly Property xgm_Bcc_Addresses() As String
            Get
                Return NameOf(xgm_Bcc_Addresses)
            End Get
        End Property
        Friend Shared ReadOnly Property xgo_Bcc_Display_Names() As String
            Get
                Return NameOf(xgo_Bcc_Display_Names)
            End Get
        End Property
        Friend Shared ReadOnly Property xhs_Bcc_Hosts() As String
            Get
                Return NameOf(xhs_Bcc_Hosts)
            End Get
        End Property
        Friend Shared ReadOnly Property xht_Bcc_Users() As String
            Get
                Return NameOf(xht_Bcc_Users)
            End Get
        End Property
        Friend Shared ReadOnly Property xk_OdsModifiedDate() As String
            Get
                Return NameOf(xk_OdsModifiedDate)
            End Get
        End Property
        Friend Shared ReadOnly Property xm_Content_Class() As String
            Get
                Return NameOf(xm_Content_Class)
            End Get
        End Property
        Friend Shared ReadOnly Property Xm_Odt_Comment() As String
            Get
                Return NameOf(Xm_Odt_Comment)
            End Get
        End Property
        Friend Shared ReadOnly Property yce_Author() As String
            Get
                Return NameOf(yce_Author)
            End Get
        End Property
        Friend Shared ReadOnly Property yk_SampleFormatCount() As String
            Get
                Return NameOf(yk_SampleFormatCount)
            End Get
        End Property
        Friend Shared ReadOnly Property ym_OdsCreationDate() As String
            Get
                Return NameOf(ym_OdsCreationDate)
            End Get
        End Property
        Friend Shared ReadOnly Property zad_Year() As String
            Get
                Return NameOf(zad_Year)
            End Get
        End Property
        Friend Shared ReadOnly Property zbg_Rev_Number() As String
            Get
                Return NameOf(zbg_Rev_Number)
            End Get
        End Property
        Friend Shared ReadOnly Property zbh_Modified_Date() As String
            Get
                Return NameOf(zbh_Modified_Date)
            End Get
        End Property
        Friend Shared ReadOnly Property zbi_Keywords() As String
            Get
                Return NameOf(zbi_Keywords)
            End Get
        End Property
        Friend Shared ReadOnly Property zed_Pixel_per_unit_Y() As String
            Get
                Return NameOf(zed_Pixel_per_unit_Y)
            End Get
        End Property
        Friend Shared ReadOnly Property zfu_Odp_Keywords() As String
            Get
                Return NameOf(zfu_Odp_Keywords)
            End Get
        End Property
        Friend Shared ReadOnly Property zld_OdsComment() As String
            Get
                Return NameOf(zld_OdsComment)
            End Get
        End Property
        Friend Shared ReadOnly Property zncg_GpsDestBearRef() As String
            Get
                Return NameOf(zncg_GpsDestBearRef)
            End Get
        End Property
        Friend Shared ReadOnly Property zxh_GpsSpeed() As String
            Get
                Return NameOf(zxh_GpsSpeed)
            End Get
        End Property
        Friend Shared ReadOnly Property zyx_YCbCrPositioning() As String
            Get
                Return NameOf(zyx_YCbCrPositioning)
            End Get
        End Property
        Friend Shared ReadOnly Property zzr_Cell_Width() As String
            Get
                Return NameOf(zzr_Cell_Width)
            End Get
        End Property
    End Class

    Friend NotInheritable Class ResourceString
        Friend Shared ReadOnly Property _date() As String
            Get
                Return NameOf(_date)
            End Get
        End Property
        Friend Shared ReadOnly Property AppName() As String
            Get
                Return NameOf(AppName)
            End Get
        End Property
        Friend Shared ReadOnly Property ArgumentSeparator() As String
            Get
                Return NameOf(ArgumentSeparator)
            End Get
        End Property
        Friend Shared ReadOnly Property arpn() As String
            Get
                Return NameOf(arpn)
            End Get
        End Property
        Friend Shared ReadOnly Property Attachement() As String
            Get
                Return NameOf(Attachement)
            End Get
        End Property
        Friend Shared ReadOnly Property attachmelongfilename() As String
            Get
                Return NameOf(attachmelongfilename)
            End Get
        End Property
        Friend Shared ReadOnly Property AttachmentFilenameKey() As String
            Get
                Return NameOf(AttachmentFilenameKey)
            End Get
        End Property
        Friend Shared ReadOnly Property Body() As String
            Get
                Return NameOf(Body)
            End Get
        End Property
        Friend Shared ReadOnly Property CcNames() As String
            Get
                Return NameOf(CcNames)
            End Get
        End Property
        Friend Shared ReadOnly Property Comma() As String
            Get
                Return NameOf(Comma)
            End Get
        End Property
        Friend Shared ReadOnly Property ContentClass() As String
            Get
                Return NameOf(ContentClass)
            End Get
        End Property
        Friend Shared ReadOnly Property ContentType() As String
            Get
                Return NameOf(ContentType)
            End Get
        End Property
        Friend Shared ReadOnly Property dash() As String
            Get
                Return NameOf(dash)
            End Get
        End Property
        Friend Shared ReadOnly Property DisplayNameskey() As String
            Get
                Return NameOf(DisplayNameskey)
            End Get
        End Property
        Friend Shared ReadOnly Property eapr() As String
            Get
                Return NameOf(eapr)
            End Get
        End Property
        Friend Shared ReadOnly Property eeomm() As String
            Get
                Return NameOf(eeomm)
            End Get
        End Property
        Friend Shared ReadOnly Property Eep() As String
            Get
                Return NameOf(Eep)
            End Get
        End Property
        Friend Shared ReadOnly Property eequ() As String
            Get
                Return NameOf(eequ)
            End Get
        End Property
        Friend Shared ReadOnly Property eeqv() As String
            Get
                Return NameOf(eeqv)
            End Get
        End Property
        Friend Shared ReadOnly Property eeqz() As String
            Get
                Return NameOf(eeqz)
            End Get
        End Property
        Friend Shared ReadOnly Property eer() As String
            Get
                Return NameOf(eer)
            End Get
        End Property
        Friend Shared ReadOnly Property eesd() As String
            Get
                Return NameOf(eesd)
            End Get
        End Property
        Friend Shared ReadOnly Property eesl() As String
            Get
                Return NameOf(eesl)
            End Get
        End Property
        Friend Shared ReadOnly Property eesm() As String
            Get
                Return NameOf(eesm)
            End Get
        End Property
        Friend Shared ReadOnly Property eesn() As String
            Get
                Return NameOf(eesn)
            End Get
        End Property
        Friend Shared ReadOnly Property eeso() As String
            Get
                Return NameOf(eeso)
            End Get
        End Property
        Friend Shared ReadOnly Property eesp() As String
            Get
                Return NameOf(eesp)
            End Get
        End Property
        Friend Shared ReadOnly Property eesq() As String
            Get
                Return NameOf(eesq)
            End Get
        End Property
        Friend Shared ReadOnly Property eeva() As String
            Get
                Return NameOf(eeva)
            End Get
        End Property
        Friend Shared ReadOnly Property eex() As String
            Get
                Return NameOf(eex)
            End Get
        End Property
        Friend Shared ReadOnly Property eey() As String
            Get
                Return NameOf(eey)
            End Get
        End Property
        Friend Shared ReadOnly Property efa() As String
            Get
                Return NameOf(efa)
            End Get
        End Property
        Friend Shared ReadOnly Property Eimapi() As String
            Get
                Return NameOf(Eimapi)
            End Get
        End Property
        Friend Shared ReadOnly Property EndTwou() As String
            Get
                Return NameOf(EndTwou)
            End Get
        End Property
        Friend Shared ReadOnly Property ePmm() As String
            Get
                Return NameOf(ePmm)
            End Get
        End Property
        Friend Shared ReadOnly Property FirstColon() As String
            Get
                Return NameOf(FirstColon)
            End Get
        End Property
        Friend Shared ReadOnly Property HasAttachment() As String
            Get
                Return NameOf(HasAttachment)
            End Get
        End Property
        Friend Shared ReadOnly Property HeaderCc() As String
            Get
                Return NameOf(HeaderCc)
            End Get
        End Property
        Friend Shared ReadOnly Property HeaderCcName() As String
            Get
                Return NameOf(HeaderCcName)
            End Get
        End Property
        Friend Shared ReadOnly Property HeaderFrom() As String
            Get
                Return NameOf(HeaderFrom)
            End Get
        End Property
        Friend Shared ReadOnly Property HeaderFromName() As String
            Get
                Return NameOf(HeaderFromName)
            End Get
        End Property
        Friend Shared ReadOnly Property HeaderReplyTo() As String
            Get
                Return NameOf(HeaderReplyTo)
            End Get
        End Property
        Friend Shared ReadOnly Property HeaderReplyToName() As String
            Get
                Return NameOf(HeaderReplyToName)
            End Get
        End Property
        Friend Shared ReadOnly Property HeaderSeparator() As String
            Get
                Return NameOf(HeaderSeparator)
            End Get
        End Property
        Friend Shared ReadOnly Property HeaderSubject() As String
            Get
                Return NameOf(HeaderSubject)
            End Get
        End Property
        Friend Shared ReadOnly Property HeaderSubjectName() As String
            Get
                Return NameOf(HeaderSubjectName)
            End Get
        End Property
        Friend Shared ReadOnly Property HeaderTo() As String
            Get
                Return NameOf(HeaderTo)
            End Get
        End Property
        Friend Shared ReadOnly Property HeaderToName() As String
            Get
                Return NameOf(HeaderToName)
            End Get
        End Property
        Friend Shared ReadOnly Property HtmlBody() As String
            Get
                Return NameOf(HtmlBody)
            End Get
        End Property
        Friend Shared ReadOnly Property IdRecipientDisplayName() As String
            Get
                Return NameOf(IdRecipientDisplayName)
            End Get
        End Property
        Friend Shared ReadOnly Property IdRecipientEmailAddress() As String
            Get
                Return NameOf(IdRecipientEmailAddress)
            End Get
        End Property
        Friend Shared ReadOnly Property IdRecipientMetaProperty() As String
            Get
                Return NameOf(IdRecipientMetaProperty)
            End Get
        End Property
        Friend Shared ReadOnly Property IdSenderEmailAddress() As String
            Get
                Return NameOf(IdSenderEmailAddress)
            End Get
        End Property
        Friend Shared ReadOnly Property MailMessage() As String
            Get
                Return NameOf(MailMessage)
            End Get
        End Property
        Friend Shared ReadOnly Property MessageId() As String
            Get
                Return NameOf(MessageId)
            End Get
        End Property
        Friend Shared ReadOnly Property MimieVersion() As String
            Get
                Return NameOf(MimieVersion)
            End Get
        End Property
        Friend Shared ReadOnly Property OpenMailMessageEnd() As String
            Get
                Return NameOf(OpenMailMessageEnd)
            End Get
        End Property
        Friend Shared ReadOnly Property OpenMailMessageStart() As String
            Get
                Return NameOf(OpenMailMessageStart)
            End Get
        End Property
        Friend Shared ReadOnly Property PidTagCreationTime() As String
            Get
                Return NameOf(PidTagCreationTime)
            End Get
        End Property
        Friend Shared ReadOnly Property PidTagLastModificationTime() As String
            Get
                Return NameOf(PidTagLastModificationTime)
            End Get
        End Property
        Friend Shared ReadOnly Property PidTagMessageDeliveryTime() As String
            Get
                Return NameOf(PidTagMessageDeliveryTime)
            End Get
        End Property
        Friend Shared ReadOnly Property PidTagMessageSubmitTime() As String
            Get
                Return NameOf(PidTagMessageSubmitTime)
            End Get
        End Property
        Friend Shared ReadOnly Property Received() As String
            Get
                Return NameOf(Received)
            End Get
        End Property
        Friend Shared ReadOnly Property RecipientMetaKey() As String
            Get
                Return NameOf(RecipientMetaKey)
            End Get
        End Property
        Friend Shared ReadOnly Property RecipientType() As String
            Get
                Return NameOf(RecipientType)
            End Get
        End Property
        Friend Shared ReadOnly Property Regexp_1() As String
            Get
                Return NameOf(Regexp_1)
            End Get
        End Property
        Friend Shared ReadOnly Property Returnpath() As String
            Get
                Return NameOf(Returnpath)
            End Get
        End Property
        Friend Shared ReadOnly Property rstfoup() As String
            Get
                Return NameOf(rstfoup)
            End Get
        End Property
        Friend Shared ReadOnly Property Sender() As String
            Get
                Return NameOf(Sender)
            End Get
        End Property
        Friend Shared ReadOnly Property SenderMailAddress() As String
            Get
                Return NameOf(SenderMailAddress)
            End Get
        End Property
        Friend Shared ReadOnly Property smc() As String
            Get
                Return NameOf(smc)
            End Get
        End Property
        Friend Shared ReadOnly Property Subject() As String
            Get
                Return NameOf(Subject)
            End Get
        End Property
        Friend Shared ReadOnly Property ThreadIndex() As String
            Get
                Return NameOf(ThreadIndex)
            End Get
        End Property
        Friend Shared ReadOnly Property Title() As String
            Get
                Return NameOf(Title)
            End Get
        End Property
        Friend Shared ReadOnly Property ToAndPropertyKey() As String
            Get
                Return NameOf(ToAndPropertyKey)
            End Get
        End Property
        Friend Shared ReadOnly Property Xmimeole() As String
            Get
                Return NameOf(Xmimeole)
            End Get
        End Property
    End Class

    Friend NotInheritable Class a
        Friend Shared Function qe() As String
            Return NameOf(qe)
        End Function
        Friend Shared Function rx() As String
            Return NameOf(rx)
        End Function
        Friend Shared Function ry() As String
            Return NameOf(ry)
        End Function
        Friend Shared Function rz() As String
            Return NameOf(rz)
        End Function
        Friend Shared Function sa() As String
            Return NameOf(sa)
        End Function
        Friend Shared Function sh() As String
            Return NameOf(sh)
        End Function
        Friend Shared Function sk() As String
            Return NameOf(sk)
        End Function
        Friend Shared Function sr() As String
            Return NameOf(sr)
        End Function
        Friend Shared Function tb() As String
            Return NameOf(tb)
        End Function
        Friend Shared Function tc() As String
            Return NameOf(tc)
        End Function
        Friend Shared Function td() As String
            Return NameOf(td)
        End Function
        Friend Shared Function te() As String
            Return NameOf(te)
        End Function
        Friend Shared Function th() As String
            Return NameOf(th)
        End Function
        Friend Shared Function ti() As String
            Return NameOf(ti)
        End Function
        Friend Shared Function tj() As String
            Return NameOf(tj)
        End Function
        Friend Shared Function tk() As String
            Return NameOf(tk)
        End Function
        Friend Shared Function tl() As String
            Return NameOf(tl)
        End Function
        Friend Shared Function tm() As String
            Return NameOf(tm)
        End Function
        Friend Shared Function tn() As String
            Return NameOf(tn)
        End Function
        Friend Shared Function [to]() As String
            Return NameOf([to])
        End Function
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MailTexts
        Friend ReadOnly Property addrsscollectn() As String
            Get
                Return NameOf(addrsscollectn)
            End Get
        End Property
        Friend ReadOnly Property Attachmnt() As String
            Get
                Return NameOf(Attachmnt)
            End Get
        End Property
        Friend ReadOnly Property Bcc() As String
            Get
                Return NameOf(Bcc)
            End Get
        End Property
        Friend ReadOnly Property bcccount() As String
            Get
                Return NameOf(bcccount)
            End Get
        End Property
        Friend ReadOnly Property bcchst() As String
            Get
                Return NameOf(bcchst)
            End Get
        End Property
        Friend ReadOnly Property bcchttxt() As String
            Get
                Return NameOf(bcchttxt)
            End Get
        End Property
        Friend ReadOnly Property bccusrid() As String
            Get
                Return NameOf(bccusrid)
            End Get
        End Property
        Friend ReadOnly Property bccusrtxt() As String
            Get
                Return NameOf(bccusrtxt)
            End Get
        End Property
        Friend ReadOnly Property cc() As String
            Get
                Return NameOf(cc)
            End Get
        End Property
        Friend ReadOnly Property ccadd() As String
            Get
                Return NameOf(ccadd)
            End Get
        End Property
        Friend ReadOnly Property ccdsplynme() As String
            Get
                Return NameOf(ccdsplynme)
            End Get
        End Property
        Friend ReadOnly Property cchst() As String
            Get
                Return NameOf(cchst)
            End Get
        End Property
        Friend ReadOnly Property cchstid() As String
            Get
                Return NameOf(cchstid)
            End Get
        End Property
        Friend ReadOnly Property ccusr() As String
            Get
                Return NameOf(ccusr)
            End Get
        End Property
        Friend ReadOnly Property ccusrtxt() As String
            Get
                Return NameOf(ccusrtxt)
            End Get
        End Property
        Friend ReadOnly Property cntttype() As String
            Get
                Return NameOf(cntttype)
            End Get
        End Property
        Friend ReadOnly Property cnttypechk() As String
            Get
                Return NameOf(cnttypechk)
            End Get
        End Property
        Friend ReadOnly Property cnttypexst() As String
            Get
                Return NameOf(cnttypexst)
            End Get
        End Property
        Friend ReadOnly Property contentClass() As String
            Get
                Return NameOf(contentClass)
            End Get
        End Property
        Friend ReadOnly Property contentType() As String
            Get
                Return NameOf(contentType)
            End Get
        End Property
        Friend ReadOnly Property dateKey() As String
            Get
                Return NameOf(dateKey)
            End Get
        End Property
        Friend ReadOnly Property dblquote() As String
            Get
                Return NameOf(dblquote)
            End Get
        End Property
        Friend ReadOnly Property desposes() As String
            Get
                Return NameOf(desposes)
            End Get
        End Property
        Friend ReadOnly Property disposefunct() As String
            Get
                Return NameOf(disposefunct)
            End Get
        End Property
        Friend ReadOnly Property eml() As String
            Get
                Return NameOf(eml)
            End Get
        End Property
        Friend ReadOnly Property emlprtsdr() As String
            Get
                Return NameOf(emlprtsdr)
            End Get
        End Property
        Friend ReadOnly Property execpLine() As String
            Get
                Return NameOf(execpLine)
            End Get
        End Property
        Friend ReadOnly Property expressions() As String
            Get
                Return NameOf(expressions)
            End Get
        End Property
        Friend ReadOnly Property frm() As String
            Get
                Return NameOf(frm)
            End Get
        End Property
        Friend ReadOnly Property fromm() As String
            Get
                Return NameOf(fromm)
            End Get
        End Property
        Friend ReadOnly Property gethdrval() As String
            Get
                Return NameOf(gethdrval)
            End Get
        End Property
        Friend ReadOnly Property getsndfunct() As String
            Get
                Return NameOf(getsndfunct)
            End Get
        End Property
        Friend ReadOnly Property ghdragval() As String
            Get
                Return NameOf(ghdragval)
            End Get
        End Property
        Friend ReadOnly Property hasAttch() As String
            Get
                Return NameOf(hasAttch)
            End Get
        End Property
        Friend ReadOnly Property hdrDelimiter() As String
            Get
                Return NameOf(hdrDelimiter)
            End Get
        End Property
        Friend ReadOnly Property hdrLineSep() As String
            Get
                Return NameOf(hdrLineSep)
            End Get
        End Property
        Friend ReadOnly Property hdrval() As String
            Get
                Return NameOf(hdrval)
            End Get
        End Property
        Friend ReadOnly Property intnTab() As String
            Get
                Return NameOf(intnTab)
            End Get
        End Property
        Friend ReadOnly Property logLine() As String
            Get
                Return NameOf(logLine)
            End Get
        End Property
        Friend ReadOnly Property messageID() As String
            Get
                Return NameOf(messageID)
            End Get
        End Property
        Friend ReadOnly Property mimeVersion() As String
            Get
                Return NameOf(mimeVersion)
            End Get
        End Property
        Friend ReadOnly Property mltpart() As String
            Get
                Return NameOf(mltpart)
            End Get
        End Property
        Friend ReadOnly Property obsoleteKeyCc() As String
            Get
                Return NameOf(obsoleteKeyCc)
            End Get
        End Property
        Friend ReadOnly Property obsoleteKeyFrom() As String
            Get
                Return NameOf(obsoleteKeyFrom)
            End Get
        End Property
        Friend ReadOnly Property obsoleteKeyReplyTo() As String
            Get
                Return NameOf(obsoleteKeyReplyTo)
            End Get
        End Property
        Friend ReadOnly Property obsoleteKeySubject() As String
            Get
                Return NameOf(obsoleteKeySubject)
            End Get
        End Property
        Friend ReadOnly Property obsoleteKeyTo() As String
            Get
                Return NameOf(obsoleteKeyTo)
            End Get
        End Property
        Friend ReadOnly Property parseEml() As String
            Get
                Return NameOf(parseEml)
            End Get
        End Property
        Friend ReadOnly Property parsemsg() As String
            Get
                Return NameOf(parsemsg)
            End Get
        End Property
        Friend ReadOnly Property parserset() As String
            Get
                Return NameOf(parserset)
            End Get
        End Property
        Friend ReadOnly Property priority() As String
            Get
                Return NameOf(priority)
            End Get
        End Property
        Friend ReadOnly Property readmsg() As String
            Get
                Return NameOf(readmsg)
            End Get
        End Property
        Friend ReadOnly Property received() As String
            Get
                Return NameOf(received)
            End Get
        End Property
        Friend ReadOnly Property ReplyTo() As String
            Get
                Return NameOf(ReplyTo)
            End Get
        End Property
        Friend ReadOnly Property returnPath() As String
            Get
                Return NameOf(returnPath)
            End Get
        End Property
        Friend ReadOnly Property rpto() As String
            Get
                Return NameOf(rpto)
            End Get
        End Property
        Friend ReadOnly Property SendTo() As String
            Get
                Return NameOf(SendTo)
            End Get
        End Property
        Friend ReadOnly Property sendtoaddrs() As String
            Get
                Return NameOf(sendtoaddrs)
            End Get
        End Property
        Friend ReadOnly Property sendtodsply() As String
            Get
                Return NameOf(sendtodsply)
            End Get
        End Property
        Friend ReadOnly Property sendtohst() As String
            Get
                Return NameOf(sendtohst)
            End Get
        End Property
        Friend ReadOnly Property sendtouser() As String
            Get
                Return NameOf(sendtouser)
            End Get
        End Property
        Friend ReadOnly Property subjt() As String
            Get
                Return NameOf(subjt)
            End Get
        End Property
        Friend ReadOnly Property textmlid() As String
            Get
                Return NameOf(textmlid)
            End Get
        End Property
        Friend ReadOnly Property threadIndex() As String
            Get
                Return NameOf(threadIndex)
            End Get
        End Property
        Friend ReadOnly Property thwapChrText() As String
            Get
                Return NameOf(thwapChrText)
            End Get
        End Property
        Friend ReadOnly Property tocc() As String
            Get
                Return NameOf(tocc)
            End Get
        End Property
        Friend ReadOnly Property tolist() As String
            Get
                Return NameOf(tolist)
            End Get
        End Property
        Friend ReadOnly Property txthtml() As String
            Get
                Return NameOf(txthtml)
            End Get
        End Property
        Friend ReadOnly Property txtplain() As String
            Get
                Return NameOf(txtplain)
            End Get
        End Property
        Friend ReadOnly Property validemil() As String
            Get
                Return NameOf(validemil)
            End Get
        End Property
        Friend ReadOnly Property validhdr() As String
            Get
                Return NameOf(validhdr)
            End Get
        End Property
        Friend ReadOnly Property validhview() As String
            Get
                Return NameOf(validhview)
            End Get
        End Property
        Friend ReadOnly Property validtecons() As String
            Get
                Return NameOf(validtecons)
            End Get
        End Property
        Friend ReadOnly Property VbCr() As String
            Get
                Return NameOf(VbCr)
            End Get
        End Property
        Friend ReadOnly Property vld_eml() As String
            Get
                Return NameOf(vld_eml)
            End Get
        End Property
        Friend ReadOnly Property vldconstruct() As String
            Get
                Return NameOf(vldconstruct)
            End Get
        End Property
        Friend ReadOnly Property x0020() As String
            Get
                Return NameOf(x0020)
            End Get
        End Property
        Friend ReadOnly Property xMimeOle() As String
            Get
                Return NameOf(xMimeOle)
            End Get
        End Property
        Friend ReadOnly Property xunsentKey() As String
            Get
                Return NameOf(xunsentKey)
            End Get
        End Property
    End Module
End Namespace

Namespace FileSystem
    ''' <summary>
    ''' The compression method names that FsPackageSpecialPropertyReader reports (placeholders
    ''' that return their own names).
    ''' </summary>
    Friend Module PackageTexts
        Friend ReadOnly Property CompressionDeflate() As String
            Get
                Return NameOf(CompressionDeflate)
            End Get
        End Property
        Friend ReadOnly Property CompressionStore() As String
            Get
                Return NameOf(CompressionStore)
            End Get
        End Property
    End Module
End Namespace

Namespace FileSystem.UI
    ''' <summary>
    ''' Punctuation that the readers put between values.
    ''' </summary>
    Friend NotInheritable Class Literals
        Friend Const Semicolon As String = ";"
    End Class
End Namespace
