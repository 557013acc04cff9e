Namespace App.Documents
Partial Friend Class FilePropertyReader

    ''' <summary>
    ''' The package reader that ReadPackageSummary and ReadPackageAdvancedProperties open; close()
    ''' drops it.
    ''' </summary>
    Public Sub New()
        m_PackageReader = New DocumentProperties()
    End Sub

    ''' <summary>
    ''' Reads the DocumentSummaryInformation property set of an OLE structured storage file
    ''' (category, presentation format, counts, manager, company) in the same steps as
    ''' ReadSummaryInformation.
    ''' </summary>
    Private Function hy(ByVal filePath As String) As FileSystem.IFSAdvancedProperties
        Try
            Dim fsPropertyHelper As FilePropertyReader = New FilePropertyReader()
            Dim propertySetStorage As FileSystem.IPropertySetStorage = Nothing
            Dim hresult As Integer = OleStorageNative.StgOpenStorageEx(filePath, FileSystem.FSFileOpenAttr.Type.ShareExclusive, FileSystem.StgFmt.Any, 0, 0, 0, _
                                                                        IID_IPropertySetStorage, propertySetStorage)
            If hresult <> 0 Then
                Throw New Exception(String.Format(StringTable.LookupText249(), CType(hresult, FileSystem.StorageHResults).ToString(), hresult))
            End If
            Dim propStorage As FileSystem.IPropertyStorage = Nothing
            hresult = propertySetStorage.Open(FMTID_DocSummaryInformation, FileSystem.FSFileOpenAttr.Type.ShareExclusive, propStorage)
            If hresult <> 0 Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(propertySetStorage)
                If propStorage IsNot Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(propStorage)
                End If
                Return fsPropertyHelper
            End If
            Dim propEnum As FileSystem.IEnumStatPropertyStorage = Nothing
            Try
            hresult = propStorage.Enum(propEnum)
            If hresult <> 0 Then
                Throw New Exception(String.Format(StringTable.LookupText248(), hresult, Convert.ToString(hresult, 16), CType(hresult, FileSystem.StorageHResults).ToString()))
            End If
            Dim celtFetched As Int32 = 0
            Do
                Dim statPropStg1 As FileSystem.StatPropStg = New FileSystem.StatPropStg()
                hresult = propEnum.Next(1, statPropStg1, celtFetched)
                If celtFetched > 0 Then
                    Dim propertySpec As FileSystem.PropSpec = New FileSystem.PropSpec
                    propertySpec.propertyID = statPropStg1.propid
                    propertySpec.ulKind = PropertyKindId
                    Dim propValue As FileSystem.Variant = New FileSystem.Variant
                    hresult = propStorage.ReadMultiple(1, propertySpec, propValue)
                    Dim isText As Boolean = statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR OrElse statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR
                    Dim text As String = Nothing
                    If statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPSTR Then
                        text = propValue.GetAnsiString()
                    ElseIf statPropStg1.vt = FileSystem.PROPVARIANTDataType.VT_LPWSTR Then
                        text = propValue.GetUniString()
                    End If
                    Select Case CType(statPropStg1.propid, FileSystem.FSAdvancedPropertyID)
                        Case FileSystem.FSAdvancedPropertyID.PID_CATEGORY
                            If isText Then fsPropertyHelper.Category = text
                        Case FileSystem.FSAdvancedPropertyID.PID_PRESFORMAT
                            If isText Then fsPropertyHelper.PresentationFormat = text
                        Case FileSystem.FSAdvancedPropertyID.PID_MANAGER
                            If isText Then fsPropertyHelper.Manager = text
                        Case FileSystem.FSAdvancedPropertyID.PID_COMPANY
                            If isText Then fsPropertyHelper.Comapany = text
                        Case FileSystem.FSAdvancedPropertyID.PID_BYTECOUNT
                            fsPropertyHelper.ByteCount = propValue.GetInteger()
                        Case FileSystem.FSAdvancedPropertyID.PID_LINECOUNT
                            fsPropertyHelper.LineCount = propValue.GetInteger()
                        Case FileSystem.FSAdvancedPropertyID.PID_PARCOUNT
                            fsPropertyHelper.ParagraphCount = propValue.GetInteger()
                        Case FileSystem.FSAdvancedPropertyID.PID_SLIDECOUNT
                            fsPropertyHelper.SlideCount = propValue.GetInteger()
                        Case FileSystem.FSAdvancedPropertyID.PID_NOTECOUNT
                            fsPropertyHelper.NoteCount = propValue.GetInteger()
                        Case FileSystem.FSAdvancedPropertyID.PID_HIDDENCOUNT
                            fsPropertyHelper.HiddenCount = propValue.GetInteger()
                        Case FileSystem.FSAdvancedPropertyID.PID_MMCLIPCOUNT
                            fsPropertyHelper.MultiMediaClipCount = propValue.GetInteger()
                        Case FileSystem.FSAdvancedPropertyID.PID_LINKSDIRTY
                            fsPropertyHelper.LinksDirty = propValue.GetBoolean()
                        Case FileSystem.FSAdvancedPropertyID.PID_CCHWITHSPACES
                            fsPropertyHelper.CharacterCountWithSpaces = propValue.GetInteger()
                    End Select
                End If
            Loop While celtFetched <> 0
            Finally
            If propEnum IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(propEnum)
            End If
            System.Runtime.InteropServices.Marshal.ReleaseComObject(propertySetStorage)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(propStorage)
            End Try
            Return fsPropertyHelper
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The special properties of a Visio drawing (.vsd): its SummaryInformation set.
    ''' </summary>
    Private Function hq(ByVal filePath As String) As IDictionary(Of String, Object)
        Return DirectCast(ReadSummaryInformation(filePath), FilePropertyReader).SummaryEnum()
    End Function

End Class
End Namespace
