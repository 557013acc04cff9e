' Defines an assembly-internal contract requiring one parameterless Synchronize method.
Namespace Synchronization
    Friend Interface ISynchronizable
        Sub Synchronize()
    End Interface
End Namespace
