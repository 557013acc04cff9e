' Keeps shared install and data folder paths, reads named values from a settings file beside the
' executable, and configures the product's error log writer. GetKeyValue deserialises the file
' with SoapFormatter into a Hashtable and scans an array of dictionaries stored under one entry.
' It records any problem in the shared _dataRetrieveError, which callers read back through the
' instance property DataRetrieveError. InitializeProductErrorLogWriter creates a text-format
' writer, sets the product names, version and log path, and shows failures in a message box.
#Region "Imports"

Imports Pelvera.Windows.Application.Logging

Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization
Imports System.IO
Imports Microsoft.Win32

Imports App


#End Region

Namespace Pelvera.FSMetaX

    Public Class TaskManagerBase

#Region "Variable Declarations"

        Private Shared _programFilesPath As String = String.Empty
        Private Shared _commonAppDataPath As String = String.Empty
        ''' <summary>
        ''' Shared, so every instance's DataRetrieveError shows the result of the latest GetKeyValue
        ''' call made through any instance; each call clears it first.
        ''' </summary>
        Private Shared _dataRetrieveError As String = String.Empty

#End Region

#Region "Properties"

        ''' <summary>
        ''' Program files path 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Property ProgramFilesPath() As String
            Get
                Return _programFilesPath
            End Get
            Set(ByVal value As String)
                _programFilesPath = value
            End Set
        End Property

        ''' <summary>
        ''' Common application data path
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Property CommonAppDataPath() As String
            Get
                Return _commonAppDataPath
            End Get
            Set(ByVal value As String)
                _commonAppDataPath = value
            End Set
        End Property

        Public Shared ReadOnly Property LogFolderPath() As String
            Get
                ' If CommonAppDataPath is still empty, Path.Combine returns the table text alone,
                ' which is a path relative to the current directory.
                Return Path.Combine(CommonAppDataPath, StringTable.ResourceText07())
            End Get
        End Property

        ''' <summary>
        ''' Returns error details of the process
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DataRetrieveError() As String
            Get
                Return _dataRetrieveError
            End Get
        End Property

#End Region

#Region "Functions (Private)"

        ''' <summary>
        ''' Returns the value stored for the given key in the settings file
        ''' </summary>
        ''' <param name="keyName"></param>
        ''' <param name="keyDefault"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function GetKeyValue(ByVal keyName As String, ByVal keyDefault As String) As Object
            ' Starts as keyDefault, so every failure path returns the default; the value returned
            ' is always a String despite the Object return type.
            Dim keyValue As String = keyDefault
            Try
                _dataRetrieveError = String.Empty
                ' The file is looked for in Application.StartupPath, not under CommonAppDataPath.
                Dim settingsFilePath As String = Path.Combine(Application.StartupPath, StringTable.ResourceText08())
                If File.Exists(settingsFilePath) Then
                    Dim settingsStream As FileStream = Nothing
                    Dim found As Boolean = False
                    Dim formatter As SoapFormatter = Nothing
                    Dim settings As Hashtable = Nothing
                    Try
                        settingsStream = New FileStream(settingsFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                        formatter = New SoapFormatter()
                        settings = CType(formatter.Deserialize(settingsStream), Hashtable)
                        If Not settings Is Nothing AndAlso settings.ContainsKey(StringTable.ResourceText09()) Then
                            ' The entry must hold an array of IDictionary; anything else makes the
                            ' cast throw, and the inner Catch turns that into the default plus an
                            ' error message.
                            Dim keyTables() As System.Collections.IDictionary = CType(settings(StringTable.ResourceText09()), System.Collections.IDictionary())
                            If Not keyTables Is Nothing Then
                                Dim keyTable As System.Collections.IDictionary
                                ' The loop does not stop at a match, so when several tables hold
                                ' keyName, the value from the last one wins.
                                For Each keyTable In keyTables
                                    If keyTable.Contains(keyName) Then
                                        keyValue = keyTable(keyName).ToString()
                                        found = True
                                    End If
                                Next
                            End If
                        End If
                        If Not found Then
                            ' Reached both when the entry is absent and when no table holds the
                            ' key; the path and key name are passed as format arguments.
                            _dataRetrieveError = String.Format(StringTable.ResourceText10(), settingsFilePath, keyName)
                        End If
                    Catch readEx As Exception
                        _dataRetrieveError = readEx.Message
                        keyValue = keyDefault
                    Finally
                        ' Closing in Finally releases the file even when deserialisation fails.
                        If Not settingsStream Is Nothing Then
                            settingsStream.Flush()
                            settingsStream.Close()
                            settingsStream = Nothing
                        End If
                        formatter = Nothing : settings = Nothing
                    End Try
                Else
                    _dataRetrieveError = String.Format(StringTable.ResourceText11(), settingsFilePath)
                    keyValue = keyDefault
                End If
            Catch ex As Exception
                _dataRetrieveError = ex.Message
                keyValue = keyDefault
            End Try
            Return keyValue
        End Function

#End Region

#Region "Functions (Public)"

        ''' <summary>
        ''' Initializes the product error log writer and populate the error log properties.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function InitializeProductErrorLogWriter() As Boolean
            ' Stays False unless all four writer properties are set without an exception.
            Dim success As Boolean = False
            Dim writer As IErrorLogWriter = Nothing
            Dim FileTypeName As LogFileType = LogFileType.Text
            Try
                ' The returned writer stays in this local, while the settings below go through
                ' ErrorLog.ActiveErrorLogWriter.
                writer = ErrorLog.CreateErrorLogWriter(FileTypeName)
                ErrorLog.ActiveErrorLogWriter.ProductLongName = FSMetaX.Product.FullName & StringTable.ResourceText01() & FSMetaX.Product.ShortName & StringTable.ResourceText02()
                ErrorLog.ActiveErrorLogWriter.ProductName = FSMetaX.Product.ShortName
                ErrorLog.ActiveErrorLogWriter.ProductVersion = FSMetaX.Product.Version
                ' Joined with & rather than Path.Combine, so any separator between the folder and
                ' the rest must come from the table text.
                ErrorLog.ActiveErrorLogWriter.ErrorLogPath = Application.StartupPath & StringTable.ResourceText03()
                success = True
            Catch ex As FileOpenFailedException
                MessageBox.Show(FSMetaX.Product.FullName & StringTable.ResourceText04() & ex.Message, FSMetaX.Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex As HeaderCheckingFailedException
                MessageBox.Show(FSMetaX.Product.FullName & StringTable.ResourceText05() & ex.Message, FSMetaX.Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex As Exception
                MessageBox.Show(FSMetaX.Product.FullName & StringTable.ResourceText06() & ex.Message, FSMetaX.Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return success
        End Function

#End Region

    End Class

End Namespace
