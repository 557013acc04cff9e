' Declares the WCF service contract through which a remote client starts migration work on this
' machine and tracks it. The create and calculate operations return an identifier as text, and the
' client then passes it to the message and update operations. Every parameter crosses the wire as
' a string.
Imports System.ServiceModel
<System.ServiceModel.ServiceContract()>  _
Public Interface ISharePointAgent

    <System.ServiceModel.OperationContract()>  _
    Function CreateExportRequest(ByVal url As String, ByVal ot As String, ByVal exDep As String, ByVal loc As String, ByVal des As String, ByVal sec As String, ByVal ver As String, ByVal port As String, ByVal isUpgrade As String) As String

    <System.ServiceModel.OperationContract()>  _
    Function CreateImportRequest(ByVal url As String, ByVal loc As String, ByVal webPart As String, ByVal sec As String, ByVal uVer As String, ByVal imUserOp As String, ByVal sVer As String, ByVal objType As String, ByVal port As String, ByVal isUpgrade As String) As String

    ''' <summary>
    ''' The id is the GUID text that one of the create operations or CalculateMemorySpaceNeeded
    ''' returned.
    ''' </summary>
    <System.ServiceModel.OperationContract()>  _
    Function GetExportRequestMessage(ByVal id As String) As String

    <System.ServiceModel.OperationContract()>  _
    Function UpdateExportRequest(ByVal id As String, ByVal message As String) As Boolean

    <System.ServiceModel.OperationContract()>  _
    Function CalculateMemorySpaceNeeded(ByVal url As String, ByVal port As String, ByVal objectType As String, ByVal descandants As String) As String

    <System.ServiceModel.OperationContract()>
    Sub StopMigration(ByVal id As String)

    <System.ServiceModel.OperationContract()>
    Function UpdateUserNameAndPassword(ByVal userName As String, ByVal password As String, ByVal domain As String) As String
End Interface
