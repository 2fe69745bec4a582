Imports System.Data.OleDb
Imports Utilidades

''' <summary>
''' The program's connections, to the shop's database and to the archived one, both under the
''' program's Datos folder, and the helpers its windows share.
''' </summary>
Public Module ConstantesProyecto
    Public cadenaConexion As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Datos\Graficos.mdb")
    Public cadenaConexionMigracion As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Datos\Migracion.mdb")
    Public cColorear As New Colorear
    Public cRedimensionar As New Redimensionar
    Public idiomaTrad As String = "es"
End Module
