Partial Public Class GraficosVentasEmpleados
    ''' <summary>
    ''' The texts of GraficosVentasEmpleados.vb: the configuration's query and columns, the two
    ''' formato values and the reports each one picks. Only these indices carry text.
    ''' </summary>
    Private Shared ReadOnly GraficosTextos As String() = TablaTextos()

    Private Shared Function TablaTextos() As String()
        Dim textos(24) As String
        textos(0) = "SELECT Empresa1, Empresa2 FROM Configuracion"
        textos(11) = "SELECT FechaActualizacionGraficos FROM Configuracion"
        textos(14) = "FechaActualizacionGraficos"
        textos(15) = "yyyy-MM-dd HH:mm:ss"
        textos(17) = "Empresa1"
        textos(18) = "Empresa2"
        textos(19) = "Barras"
        textos(20) = "Lineas"
        textos(21) = "Graficos.VentasEmpleadosBarras.rdlc"
        textos(22) = "Graficos.VentasEmpleadosLineas.rdlc"
        textos(23) = "Graficos.VentasEmpleadosComparacionBarras.rdlc"
        textos(24) = "Graficos.VentasEmpleadosComparacionLineas.rdlc"
        Return textos
    End Function
End Class
