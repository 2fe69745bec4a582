''' <summary>
''' Holds the strings and numbers of GraficosVentasEmpleados.4.vb, which that part hides from a
''' reader. They are not in these sources: each function says so, and that job stops here.
''' </summary>
Friend Class A
    Private Const TextosOcultos As String = "Los textos de GraficosVentasEmpleados.4.vb están ocultos y no están en estas fuentes."

    Friend Class c8bc10cb5d25b7161c1a6f181b2f5607a
        Friend Shared Function c2116125bdef47f9f4bdc5304693b00c1(ByVal n As Integer) As String
            Throw New NotSupportedException(TextosOcultos)
        End Function
    End Class

    Friend Class c6cce473baeeae476c9cb7a06e78e132a
        Friend Shared Function cd6d6f34d2c82c9c9b04e8336c1ee6609(ByVal n As Integer) As Integer
            Throw New NotSupportedException(TextosOcultos)
        End Function
    End Class
End Class
