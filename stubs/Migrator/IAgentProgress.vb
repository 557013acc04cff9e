' Stand-in for Migrator.exe: the one operation of the agent's WCF contract (ISharePointAgent) that the migrator calls to
' report a request's progress. The contract name matches the agent's, so the same SOAP action reaches it.
Imports System.ServiceModel

<ServiceContract(Name:="ISharePointAgent")>
Public Interface IAgentProgress

    <OperationContract()>
    Function UpdateExportRequest(ByVal id As String, ByVal message As String) As Boolean

End Interface
