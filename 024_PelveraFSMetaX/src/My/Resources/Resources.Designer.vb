Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(Global.App.StringTable.lt(), GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property AddFolder() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.ls(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property AddMetadata() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.lr(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property bmp() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.lq(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property button_word() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.lp(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property custom() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.lo(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property delete() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.ln(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property docm() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.lm(), resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property docx() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.ll(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property dotm() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.lk(), resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property dotx() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.lj(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property eml() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.li(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property excel() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.lh(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property General() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.kc(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property JPG() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.lg(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property MoveNext() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.lf(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property MovePrevious() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.le(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property msg() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.ld(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property pdf() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.lc(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PNG() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.lb(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property potx() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.la(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property powerpoint16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.kz(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ppsx() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.ky(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property pptx() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.kx(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property RemoveAll() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.kw(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Tiff() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.kv(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property wma() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.ku(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property xlsb() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.kt(), resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property xlsm() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.ks(), resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property xlsx() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.Ѓ(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
        '''</summary>
        Friend ReadOnly Property xltm() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.kr(), resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property xltx() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject(Global.App.StringTable.kq(), resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AppHeader() As String
            Get
                Return ResourceManager.GetString("AppHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AppName() As String
            Get
                Return ResourceManager.GetString("AppName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CUSTOMATTRIBUTE() As String
            Get
                Return ResourceManager.GetString("CUSTOMATTRIBUTE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CUSTOMATTRIBUTEDEL() As String
            Get
                Return ResourceManager.GetString("CUSTOMATTRIBUTEDEL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CUSTOMPROPINVALID() As String
            Get
                Return ResourceManager.GetString("CUSTOMPROPINVALID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CUSTOMPROPMSG() As String
            Get
                Return ResourceManager.GetString("CUSTOMPROPMSG", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CUSTOMPROPNULL() As String
            Get
                Return ResourceManager.GetString("CUSTOMPROPNULL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CustomProperty() As String
            Get
                Return ResourceManager.GetString("CustomProperty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorHeader() As String
            Get
                Return ResourceManager.GetString("ErrorHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchFileFolderErrorLog() As String
            Get
                Return ResourceManager.GetString("SearchFileFolderErrorLog", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _ObjectOpenDoubleBraces() As String
            Get
                Return ResourceManager.GetString("_ObjectOpenDoubleBraces", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _XML() As String
            Get
                Return ResourceManager.GetString("_XML", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _allFilesType() As String
            Get
                Return ResourceManager.GetString("_allFilesType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _entering() As String
            Get
                Return ResourceManager.GetString("_entering", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _error() As String
            Get
                Return ResourceManager.GetString("_error", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _errorCheckingMetadataFile() As String
            Get
                Return ResourceManager.GetString("_errorCheckingMetadataFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _errorCreatingStreamMetadataFile() As String
            Get
                Return ResourceManager.GetString("_errorCreatingStreamMetadataFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _errorCreatingXMLFile() As String
            Get
                Return ResourceManager.GetString("_errorCreatingXMLFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _errorGettingFileExtension() As String
            Get
                Return ResourceManager.GetString("_errorGettingFileExtension", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _errorGettingPropertyItem() As String
            Get
                Return ResourceManager.GetString("_errorGettingPropertyItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _errorPrefix() As String
            Get
                Return ResourceManager.GetString("_errorPrefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _errorWhileProcessingFile() As String
            Get
                Return ResourceManager.GetString("_errorWhileProcessingFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _errorWritingDataRow() As String
            Get
                Return ResourceManager.GetString("_errorWritingDataRow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _errorWritingDataTable() As String
            Get
                Return ResourceManager.GetString("_errorWritingDataTable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _errorWritingHeaderRow() As String
            Get
                Return ResourceManager.GetString("_errorWritingHeaderRow", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _exiting() As String
            Get
                Return ResourceManager.GetString("_exiting", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _fileIterSubDir() As String
            Get
                Return ResourceManager.GetString("_fileIterSubDir", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _fstExtn() As String
            Get
                Return ResourceManager.GetString("_fstExtn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _fstFieldPrefix() As String
            Get
                Return ResourceManager.GetString("_fstFieldPrefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _fstFieldSuffix() As String
            Get
                Return ResourceManager.GetString("_fstFieldSuffix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _getFileExtension() As String
            Get
                Return ResourceManager.GetString("_getFileExtension", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _getPropertyItem() As String
            Get
                Return ResourceManager.GetString("_getPropertyItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _iName() As String
            Get
                Return ResourceManager.GetString("_iName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _message() As String
            Get
                Return ResourceManager.GetString("_message", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _metadataFileCheck() As String
            Get
                Return ResourceManager.GetString("_metadataFileCheck", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _metadataFileCreationStarted() As String
            Get
                Return ResourceManager.GetString("_metadataFileCreationStarted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _metadataFileIndexExceeded() As String
            Get
                Return ResourceManager.GetString("_metadataFileIndexExceeded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _metadataStopped() As String
            Get
                Return ResourceManager.GetString("_metadataStopped", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _processingRootDirectory() As String
            Get
                Return ResourceManager.GetString("_processingRootDirectory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _replyClosedDoubleQuotes() As String
            Get
                Return ResourceManager.GetString("_replyClosedDoubleQuotes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _replyOpenDoubleQuotes() As String
            Get
                Return ResourceManager.GetString("_replyOpenDoubleQuotes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property _streamMetadata() As String
            Get
                Return ResourceManager.GetString("_streamMetadata", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property dupliacteColumn() As String
            Get
                Return ResourceManager.GetString("dupliacteColumn", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
