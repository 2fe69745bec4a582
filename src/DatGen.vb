Module DatGen
    Public NumDecimales As Integer = 2

    ''' <summary>The main connection's string, read each time so that a re-pointed connection is followed.</summary>
    Public ReadOnly Property CadenaConexion As String
        Get
            Return ConstantesProyecto.cadenaConexion.ConnectionString
        End Get
    End Property

    ''' <summary>The name of month n (1 to 12) in the current culture.</summary>
    Public Function NombreMes(ByVal n As Integer) As String
        Return MonthName(n)
    End Function
End Module
