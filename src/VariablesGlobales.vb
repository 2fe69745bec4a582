Public Module VariablesGlobales
    ''' <summary>
    ''' The one Empleado that means "all employees": the charts compare against this very object.
    ''' </summary>
    Public ReadOnly empleadoTodos As New Empleado With {.nombre = "Todos"}
End Module
