' Storage contract with three calls: a check that returns a PersistanceCheckResult, and separate
' calls to create and to upgrade the persistence.
Namespace Pelvera.XPlica
    Public Interface IPersistanceStorage

        '*********************************************************************************
        Function CheckPersistance() As PersistanceCheckResult

        '*********************************************************************************
        Sub CreatePersistance()

        '*********************************************************************************
        Sub UpgradePersistance()

    End Interface
End Namespace
