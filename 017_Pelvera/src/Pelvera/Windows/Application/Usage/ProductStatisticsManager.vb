Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Xml.Linq

Namespace Pelvera.Windows.Application.Usage

    ''' <summary>
    ''' Usage counters of the product (data transferred, files and folders processed), kept per task
    ''' and in total in ProductStatisticsManager.dat under Product.CommonAppDataPath, with the
    ''' install date and the evaluation start date. EvalRestrictor and UsageInformationDialog read
    ''' the totals; the engines add to them with IncrementFileCount/IncrementFolderCount and Save.
    ''' Sizes are in bytes. A statistics file that exists but cannot be read is not replaced: the
    ''' error reaches the caller, so the counters never start again from zero that way.
    ''' </summary>
    Public NotInheritable Class ProductStatisticsManager

        Private Const StatisticsFileName As String = "ProductStatisticsManager.dat"
        Private Const RootElement As String = "ProductStatistics"
        Private Const EvalElement As String = "Eval"
        Private Const ProductElement As String = "Product"
        Private Const TaskElement As String = "Task"
        Private Const StartedDateAttribute As String = "StartedDate"
        Private Const InstallDateAttribute As String = "InstallDate"
        Private Const NameAttribute As String = "Name"
        Private Const TypeAttribute As String = "Type"
        Private Const CreatedOnAttribute As String = "CreatedOn"
        Private Const DataAttribute As String = "DataTransferred"
        Private Const FilesAttribute As String = "FilesProcessed"
        Private Const FoldersAttribute As String = "FoldersProcessed"
        Private Const ExcludedAttribute As String = "DataToExclude"

        Private Shared ReadOnly _sync As New Object
        Private Shared _statistics As XElement
        Private Shared _statisticsFile As String
        Private Shared _gateway As Semaphore

        Private Shared _totalDataTransferred As String = String.Empty
        Private Shared _totalItemProcessed As String = String.Empty
        Private Shared _totalFilesProcessed As String = String.Empty
        Private Shared _totalFoldersProcessed As String = String.Empty

        Private Sub New()
        End Sub

#Region " Storage "

        ''' <summary>
        ''' Folder of the statistics file: the product's common application data folder.
        ''' </summary>
        Private Shared ReadOnly Property StatisticsFolder() As String
            Get
                Return Product.CommonAppDataPath
            End Get
        End Property

        ''' <summary>
        ''' Creates (or opens) the named semaphore that serialises access to the statistics file
        ''' across the product's processes.
        ''' </summary>
        Public Shared Function CreateGatewayObject(ByVal gatewayName As String) As Boolean
            SyncLock _sync
                If _gateway Is Nothing Then
                    Try
                        _gateway = New Semaphore(1, 1, gatewayName)
                    Catch ex As Exception
                        ' Platforms without named semaphores guard this process only.
                        _gateway = New Semaphore(1, 1)
                    End Try
                End If
            End SyncLock
            Return True
        End Function

        ''' <summary>
        ''' Loads the statistics file. A missing file starts a new record dated today.
        ''' </summary>
        Public Shared Sub CreateInstance()
            SyncLock _sync
                Dim file As String = Path.Combine(StatisticsFolder, StatisticsFileName)
                EnterGateway()
                Try
                    If IO.File.Exists(file) Then
                        _statistics = XElement.Load(file)
                    Else
                        _statistics = New XElement(RootElement)
                    End If
                Finally
                    LeaveGateway()
                End Try
                _statisticsFile = file
                Dim today As String = Date.Today.ToString("d", CultureInfo.InvariantCulture)
                Dim productNode As XElement = GetProductNode()
                If productNode.Attribute(InstallDateAttribute) Is Nothing Then
                    productNode.SetAttributeValue(InstallDateAttribute, today)
                End If
                If _statistics.Element(EvalElement) Is Nothing Then
                    _statistics.Add(New XElement(EvalElement, New XAttribute(StartedDateAttribute, today)))
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Writes the counters back to the statistics file.
        ''' </summary>
        Public Shared Sub Save()
            SyncLock _sync
                If _statistics Is Nothing Then Exit Sub
                Directory.CreateDirectory(Path.GetDirectoryName(_statisticsFile))
                EnterGateway()
                Try
                    _statistics.Save(_statisticsFile)
                Finally
                    LeaveGateway()
                End Try
            End SyncLock
        End Sub

#End Region

#Region " Counting "

        Public Shared Sub IncrementFileCount(ByVal taskName As String, ByVal taskType As Object, ByVal size As Double, ByVal fileCount As Double, ByVal createdOn As String)
            SyncLock _sync
                EnsureLoaded()
                Dim taskNode As XElement = GetTaskNode(taskName, createdOn, taskType)
                AddTo(taskNode, DataAttribute, size)
                AddTo(taskNode, FilesAttribute, fileCount)
                Dim productNode As XElement = GetProductNode()
                AddTo(productNode, DataAttribute, size)
                AddTo(productNode, FilesAttribute, fileCount)
            End SyncLock
        End Sub

        Public Shared Sub IncrementFolderCount(ByVal taskName As String, ByVal taskType As Object, ByVal createdOn As String)
            SyncLock _sync
                EnsureLoaded()
                AddTo(GetTaskNode(taskName, createdOn, taskType), FoldersAttribute, 1)
                AddTo(GetProductNode(), FoldersAttribute, 1)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Loads one task's counters into TotalDataTransferred, TotalItemProcessed,
        ''' TotalFilesProcessed and TotalFoldersProcessed.
        ''' </summary>
        Public Shared Sub Read(ByVal taskName As String, ByVal createdOn As String)
            SyncLock _sync
                EnsureLoaded()
                Dim taskNode As XElement = FindTaskNode(taskName, createdOn)
                Dim files As Double = GetValue(taskNode, FilesAttribute)
                Dim folders As Double = GetValue(taskNode, FoldersAttribute)
                _totalDataTransferred = ConvertSize(GetValue(taskNode, DataAttribute).ToString(CultureInfo.InvariantCulture))
                _totalFilesProcessed = files.ToString(CultureInfo.InvariantCulture)
                _totalFoldersProcessed = folders.ToString(CultureInfo.InvariantCulture)
                _totalItemProcessed = (files + folders).ToString(CultureInfo.InvariantCulture)
            End SyncLock
        End Sub

#End Region

#Region " Product totals "

        ''' <summary>
        ''' Bytes transferred by the whole product, as a number in text.
        ''' </summary>
        Public Shared ReadOnly Property ProductTotalDataTransferred() As String
            Get
                Return ProductValue(DataAttribute).ToString(CultureInfo.CurrentCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProductTotalDataTransferredText() As String
            Get
                Return ConvertSize(ProductValue(DataAttribute).ToString(CultureInfo.CurrentCulture))
            End Get
        End Property

        Public Shared ReadOnly Property ProductTotalFilesProcessed() As String
            Get
                Return ProductValue(FilesAttribute).ToString(CultureInfo.InvariantCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProductTotalFoldersProceeded() As String
            Get
                Return ProductValue(FoldersAttribute).ToString(CultureInfo.InvariantCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProductTotalItemsProceeded() As String
            Get
                Return (ProductValue(FilesAttribute) + ProductValue(FoldersAttribute)).ToString(CultureInfo.InvariantCulture)
            End Get
        End Property

        ''' <summary>
        ''' Bytes that the evaluation limit does not count.
        ''' </summary>
        Public Shared ReadOnly Property DataToExclude() As Double
            Get
                Return ProductValue(ExcludedAttribute)
            End Get
        End Property

        Public Shared ReadOnly Property InstallDate() As String
            Get
                SyncLock _sync
                    EnsureLoaded()
                    Return CStr(GetProductNode().Attribute(InstallDateAttribute))
                End SyncLock
            End Get
        End Property

        Public Shared ReadOnly Property EvalStartedDate() As String
            Get
                SyncLock _sync
                    EnsureLoaded()
                    Return CStr(_statistics.Element(EvalElement).Attribute(StartedDateAttribute))
                End SyncLock
            End Get
        End Property

#End Region

#Region " Task totals (after Read) "

        Public Shared ReadOnly Property TotalDataTransferred() As String
            Get
                Return _totalDataTransferred
            End Get
        End Property

        Public Shared ReadOnly Property TotalItemProcessed() As String
            Get
                Return _totalItemProcessed
            End Get
        End Property

        Public Shared ReadOnly Property TotalFilesProcessed() As String
            Get
                Return _totalFilesProcessed
            End Get
        End Property

        Public Shared ReadOnly Property TotalFoldersProcessed() As String
            Get
                Return _totalFoldersProcessed
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Formats a size in bytes as text in B, KB, MB, GB or TB.
        ''' </summary>
        Public Shared Function ConvertSize(ByVal size As String) As String
            Dim bytes As Double = 0
            If Not Double.TryParse(size, NumberStyles.Float, CultureInfo.CurrentCulture, bytes) Then
                Double.TryParse(size, NumberStyles.Float, CultureInfo.InvariantCulture, bytes)
            End If
            Dim units() As String = {"B", "KB", "MB", "GB", "TB"}
            Dim unit As Integer = 0
            While Math.Abs(bytes) >= 1024 AndAlso unit < units.Length - 1
                bytes /= 1024
                unit += 1
            End While
            Return bytes.ToString(If(unit = 0, "0", "0.##"), CultureInfo.CurrentCulture) & " " & units(unit)
        End Function

#Region " Private Routines "

        Private Shared Sub EnsureLoaded()
            If _statistics Is Nothing Then
                CreateInstance()
            End If
        End Sub

        Private Shared Sub EnterGateway()
            If _gateway IsNot Nothing Then _gateway.WaitOne()
        End Sub

        Private Shared Sub LeaveGateway()
            If _gateway IsNot Nothing Then _gateway.Release()
        End Sub

        Private Shared Function ProductValue(ByVal attributeName As String) As Double
            SyncLock _sync
                EnsureLoaded()
                Return GetValue(GetProductNode(), attributeName)
            End SyncLock
        End Function

        Private Shared Function GetProductNode() As XElement
            Dim productNode As XElement = _statistics.Element(ProductElement)
            If productNode Is Nothing Then
                productNode = New XElement(ProductElement)
                _statistics.Add(productNode)
            End If
            Return productNode
        End Function

        Private Shared Function FindTaskNode(ByVal taskName As String, ByVal createdOn As String) As XElement
            For Each taskNode As XElement In _statistics.Elements(TaskElement)
                If String.Equals(CStr(taskNode.Attribute(NameAttribute)), taskName, StringComparison.InvariantCultureIgnoreCase) AndAlso _
                   String.Equals(CStr(taskNode.Attribute(CreatedOnAttribute)), If(createdOn, String.Empty), StringComparison.InvariantCulture) Then
                    Return taskNode
                End If
            Next
            Return Nothing
        End Function

        Private Shared Function GetTaskNode(ByVal taskName As String, ByVal createdOn As String, ByVal taskType As Object) As XElement
            Dim taskNode As XElement = FindTaskNode(taskName, createdOn)
            If taskNode Is Nothing Then
                taskNode = New XElement(TaskElement, New XAttribute(NameAttribute, If(taskName, String.Empty)), New XAttribute(CreatedOnAttribute, If(createdOn, String.Empty)))
                _statistics.Add(taskNode)
            End If
            taskNode.SetAttributeValue(TypeAttribute, If(taskType Is Nothing, String.Empty, taskType.ToString()))
            Return taskNode
        End Function

        Private Shared Function GetValue(ByVal node As XElement, ByVal attributeName As String) As Double
            If node Is Nothing OrElse node.Attribute(attributeName) Is Nothing Then Return 0
            Return Double.Parse(node.Attribute(attributeName).Value, CultureInfo.InvariantCulture)
        End Function

        Private Shared Sub AddTo(ByVal node As XElement, ByVal attributeName As String, ByVal amount As Double)
            node.SetAttributeValue(attributeName, (GetValue(node, attributeName) + amount).ToString("R", CultureInfo.InvariantCulture))
        End Sub

#End Region

    End Class
End Namespace
