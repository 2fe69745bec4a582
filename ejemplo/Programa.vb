''' <summary>
''' The host's part, as the till program does it: builds GraficosVentasEmpleados and asks it for one
''' chart, then runs until the chart window is closed.
''' Ejemplo.exe formato año mes [--anyo2 AÑO] [--completo] [--migracion] [--empleado CÓDIGO NOMBRE APELLIDOS]
''' Month 0 is the whole year; with no --empleado the chart is of all employees.
''' </summary>
Module Programa
    <STAThread>
    Sub Main(ByVal args As String())
        Dim argumentos As New List(Of String)(args)
        Dim migracion As Boolean = argumentos.Remove("--migracion")
        Dim completo As Boolean = argumentos.Remove("--completo")
        Dim anyo2 As Integer = 0
        Dim i As Integer = argumentos.IndexOf("--anyo2")
        If i >= 0 Then
            anyo2 = CInt(argumentos(i + 1))
            argumentos.RemoveRange(i, 2)
        End If
        Dim empleado As Empleado = VariablesGlobales.empleadoTodos
        i = argumentos.IndexOf("--empleado")
        If i >= 0 Then
            empleado = New Empleado With {.codigo = CInt(argumentos(i + 1)), .nombre = argumentos(i + 2), .apellidos = argumentos(i + 3)}
            argumentos.RemoveRange(i, 4)
        End If
        Dim formato As String = argumentos(0)
        Dim anyo As Integer = CInt(argumentos(1))
        Dim mes As Integer = CInt(argumentos(2))

        Dim grafico As New GraficosVentasEmpleados(New Point(200, 200), New Size(360, 140), ConstantesProyecto.idiomaTrad, migracion)
        If anyo2 > 0 Then
            grafico.MostrarVentasXEmpleadosComparacion("Ventas por empleado", empleado, anyo, anyo2, mes, completo, "", formato)
        Else
            grafico.MostrarVentasXEmpleados("Ventas por empleado", empleado, anyo, mes, completo, "", formato)
        End If
        ' The chart window is the one left open.
        Application.Run(Application.OpenForms(Application.OpenForms.Count - 1))
    End Sub
End Module
