''' <summary>
''' Holds the strings and numbers of GraficosVentasEmpleados.VentasGlobalesXEmpleados_Comparacion.vb,
''' which that part hides from a reader. They are not in these sources: each function says so, and
''' that chart stops here.
''' </summary>
Friend Class A
    Private Const TextosOcultos As String = "Los textos de GraficosVentasEmpleados.VentasGlobalesXEmpleados_Comparacion.vb están ocultos y no están en estas fuentes."

    Friend Class Textos
        Friend Shared Function Texto(ByVal n As Integer) As String
            Throw New NotSupportedException(TextosOcultos)
        End Function
    End Class

    Friend Class Numeros
        Friend Shared Function Numero(ByVal n As Integer) As Integer
            Throw New NotSupportedException(TextosOcultos)
        End Function
    End Class
End Class
