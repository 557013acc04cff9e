' Tracks one file opened as an OLE structured-storage property store and hands out its summary,
' advanced, custom and special property sets through reader objects created in the constructor.
' Open checks that the file can be opened through StgOpenStorageEx and records its path. Each
' property then passes that path to a reader on every access. Close releases the main reader and
' sets the path to Nothing, after which every property throws.
Imports App.Documents
Imports Pelvera.Windows.Application.Logging

Namespace FileSystem
''' <summary>
''' This class contains properties and methods, which can be used for manipulating the properties of a file.
''' </summary>
Public Class FSFile
    Private CustomPropertyNames As IDictionary(Of String, Object)
    Private objFSPropertiesMaster As FilePropertyReader
    Private strfilepath As String
    Private objFSCustomProps As CustomPropertyReader
    ''' <summary>
    ''' This constructor creates a new instance of the <see cref="FSFile"/> class.
    ''' </summary>
    Public Sub New()
        objFSPropertiesMaster = New FilePropertyReader()
        strfilepath = String.Empty
        objFSCustomProps = New CustomPropertyReader()
    End Sub

    Public ReadOnly Property SummaryProperties() As IFSSummaryProperties
        Get
            ' Only a Nothing path, as left by Close, is rejected here. The reader is queried again
            ' on each read, so the result reflects the file at the time of the call.
            If strfilepath IsNot Nothing Then
                Return objFSPropertiesMaster.GetSummaryProperties(strfilepath)
            Else
                Throw New Exception(StringTable.LookupText753())
            End If
        End Get
    End Property


    Public ReadOnly Property AdvancedSummaryProperties() As IFSAdvancedProperties
        Get
            If strfilepath IsNot Nothing Then
                Return objFSPropertiesMaster.GetAdvancedSummaryProperties(strfilepath)
            Else
                Throw New Exception(StringTable.LookupText753())
            End If
        End Get
    End Property

    ''' <summary>
    ''' This property returns the <see cref="IFSCustomProperties"/> object.
    ''' </summary>
    Public ReadOnly Property CustomProperties() As IFSCustomProperties
        Get
            If strfilepath IsNot Nothing Then
                ' The same reader object is reopened on the current path at each access and then
                ' returned, so all callers share one instance.
                objFSCustomProps.OpenPropertyReader(strfilepath)
                Return objFSCustomProps
            Else
                Throw New Exception(StringTable.LookupText753())
            End If
        End Get
    End Property

    Public ReadOnly Property SpecialProperties() As IDictionary(Of String, Object)
        Get
            If strfilepath IsNot Nothing Then
                ' The latest result is kept in a field and replaced on each access.
                CustomPropertyNames = objFSPropertiesMaster.GetSpecialPropertiesInfo(strfilepath)
                Return CustomPropertyNames
            Else
                Throw New Exception(StringTable.LookupText753())
            End If
        End Get
    End Property

    ''' <summary>
    ''' This procedure allows to open an existing property storage.
    ''' </summary>
    Sub Open(ByVal filename As String, ByVal [readonly] As Boolean)
        Try
            Dim lpipropertysetstorage As IPropertySetStorage = Nothing
            Dim hr As Integer
            Dim iidPropertySetStorage As Guid = OleStorageNative.IID_IPropertySetStorage()
            ' Opens the file with exclusive sharing and any storage format, asking for
            ' IPropertySetStorage. A nonzero HRESULT means the file could not be opened as
            ' property storage.
            hr = OleStorageNative.StgOpenStorageEx(filename, FSFileOpenAttr.Type.ShareExclusive, StgFmt.ANY, 0, 0, 0, iidPropertySetStorage, lpipropertysetstorage)
            If hr <> 0 Then
                ' Enum ToString gives the name of a known HRESULT, or its number otherwise, and
                ' the raw code follows it in the message.
                Throw New Exception(String.Format(StringTable.LookupText249(), CType(hr, StorageHResults).ToString(), hr))
            End If
            ' The path is recorded only after a successful open, so a failure keeps the earlier
            ' path.
            strfilepath = filename
            ' The interface serves only as a check and is released at once; the readers receive
            ' just the path.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(lpipropertysetstorage)
        Catch ex As Exception
            ' Errors are logged here and not rethrown to the caller.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText748(), StringTable.LookupText751(), StringTable.LookupText752() + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This method releases all the resources that were consumed by the FSFile object.
    ''' </summary>
    Public Sub Close()
        Try
            ' The reader is closed before the fields are cleared. If close throws, the catch logs
            ' the error and the fields keep their values.
            objFSPropertiesMaster.close()
            objFSPropertiesMaster = Nothing
            objFSCustomProps = Nothing
            strfilepath = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LookupText748(), StringTable.LookupText749(), StringTable.LookupText750() + ex.Message)
        End Try
    End Sub
End Class
End Namespace
