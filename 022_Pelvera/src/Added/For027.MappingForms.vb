' 027's ActivityExport.MappingForm, compiled in this project (it opens this project's FormulaDialog): the mapping host
' it is given (its constructor keeps it; the first commit declares no field for it).
Namespace ActivityExport

    Partial Public Class MappingForm
        Private mappingHost As AppEnvironmentHost.IMappingHost
    End Class

End Namespace
