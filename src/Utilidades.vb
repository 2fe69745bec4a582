Imports System.Data.OleDb

Namespace Global.Utilidades

    ''' <summary>
    ''' Runs the program's SQL on one connection. A closed connection is opened for the call and
    ''' closed after it; one that is already open stays open.
    ''' </summary>
    Public Class ConexionBD
        Private ReadOnly conexion As OleDbConnection

        Public Sub New(ByVal conexion As OleDbConnection)
            Me.conexion = conexion
        End Sub

        ''' <summary>Reads the whole result of the query into memory.</summary>
        Public Function ConsultaBD_DataTableReader(ByVal sql As String) As DataTableReader
            Dim tabla As New DataTable
            Dim adaptador As New OleDbDataAdapter(sql, conexion)
            adaptador.Fill(tabla)
            Return tabla.CreateDataReader()
        End Function

        ''' <summary>Runs an INSERT, UPDATE or DELETE and returns the number of rows it changed.</summary>
        Public Function GrabacionBD(ByVal sql As String) As Integer
            Dim cerrada As Boolean = conexion.State = ConnectionState.Closed
            If cerrada Then conexion.Open()
            Try
                Using comando As New OleDbCommand(sql, conexion)
                    Return comando.ExecuteNonQuery()
                End Using
            Finally
                If cerrada Then conexion.Close()
            End Try
        End Function
    End Class

    ''' <summary>Gives a window and all its controls the program's colours.</summary>
    Public Class Colorear
        Public Sub Aplicar(ByVal control As Control)
            control.BackColor = Color.WhiteSmoke
            control.ForeColor = Color.Navy
            For Each hijo As Control In control.Controls
                Aplicar(hijo)
            Next
        End Sub
    End Class

    ''' <summary>Places a window at a point of the screen, with a size.</summary>
    Public Class Redimensionar
        Public Sub Aplicar(ByVal formulario As Form, ByVal posicion As Point, ByVal tamaño As Size)
            formulario.StartPosition = FormStartPosition.Manual
            formulario.Location = posicion
            formulario.Size = tamaño
        End Sub
    End Class

End Namespace
