Imports System.Globalization
Imports Mono.Data.Sqlite

''' <summary>
''' The databases the tests fill, made afresh from src/Datos/Graficos.sql where the program looks for
''' them (under Application.StartupPath), and the host's side of a chart call.
''' </summary>
Module Base
    Public Const Tienda As String = "Datos/Graficos.mdb"
    Public Const Sumas As String = "Datos/ProduccionSumas.mdb"
    Public Const Pantalla As String = "Informes/configuraciones/Ventas_Pant.ini"

    Private Function Archivo(ByVal ruta As String) As String
        Return Path.Combine(Application.StartupPath, ruta)
    End Function

    ''' <summary>Makes the file afresh from the schema, then runs the SQL on it.</summary>
    Public Sub Crear(ByVal ruta As String, Optional ByVal sql As String = "")
        Directory.CreateDirectory(Path.GetDirectoryName(Archivo(ruta)))
        File.Delete(Archivo(ruta))
        Using conexion As New SqliteConnection("Data Source=" & Archivo(ruta))
            conexion.Open()
            Using comando As New SqliteCommand(File.ReadAllText(Archivo("Graficos.sql")) & sql, conexion)
                comando.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>The rows of the main database's query, each as its values joined by "|".</summary>
    Public Function Consultar(ByVal sql As String) As String()
        Dim filas As New List(Of String)
        Using conexion As New SqliteConnection("Data Source=" & Archivo(Tienda))
            conexion.Open()
            Using lector = New SqliteCommand(sql, conexion).ExecuteReader()
                While lector.Read()
                    Dim valores(lector.FieldCount - 1) As Object
                    lector.GetValues(valores)
                    filas.Add(String.Join("|", valores.Select(Function(v) Convert.ToString(v, CultureInfo.InvariantCulture))))
                End While
            End Using
        End Using
        Return filas.ToArray()
    End Function

    ''' <summary>
    ''' Builds GraficosVentasEmpleados and makes the call as the host does, pressing the ready
    ''' notice's Aceptar button when it shows; returns the chart window that the call opened, closed.
    ''' </summary>
    Public Function Mostrar(ByVal migracion As Boolean, ByVal llamada As Action(Of GraficosVentasEmpleados)) As frmGrafico
        Dim grafico As New GraficosVentasEmpleados(New Point(10, 10), New Size(300, 120), "es", migracion)
        Dim reloj As New Timer With {.Interval = 50}
        AddHandler reloj.Tick, Sub()
                                   Dim aviso = Application.OpenForms.OfType(Of frmEspera)().FirstOrDefault(Function(f) f.Modal)
                                   If aviso IsNot Nothing Then aviso.AcceptButton.PerformClick()
                               End Sub
        reloj.Start()
        llamada(grafico)
        reloj.Stop()
        Dim ventana = Application.OpenForms.OfType(Of frmGrafico)().Single()
        ventana.Close()
        Return ventana
    End Function
End Module
