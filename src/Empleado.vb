''' <summary>
''' Holds the employee a chart is for: codigo filters the queries, and the names build the caption.
''' </summary>
Public Class Empleado
    Public codigo As Integer
    Public nombre As String
    Public apellidos As String
End Class
