' Builds sales-by-employee charts and opens them in a report window. Each public Mostrar method
' creates a fresh instance, sets its year, month, employee and listing flag, and computes the
' period. It then starts a worker method of that instance on its own thread, choosing the
' all-staff path or the single-employee path. While the worker runs, the calling thread keeps the
' interface responsive behind a wait form. The constructor reads two employee values and an
' optional chart update date from the main database.
Imports Utilidades
Imports System.Data.OleDb
Imports System.Threading
Imports Microsoft.Reporting.WinForms

Partial Public Class GraficosVentasEmpleados
    ''' <summary>
    ''' Filled by the constructor from the first row of query GraficosTextos(0). They stay empty
    ''' when there is no row or the column is DB null.
    ''' </summary>
    Private emp1 As String = ""
    Private emp2 As String = ""

    Private control_completo As Boolean
    Private ConexionBD As ConexionBD
    Private con_migracion As ConexionBD
    Private esMigracion As Boolean
    Private cad_con As OleDbConnection
    Private posEspera As Point
    Private tamEspera As Size
    Private col As Utilidades.Colorear
    Private [redim] As Utilidades.Redimensionar
    Private idioma_trad As String
    ''' <summary>
    ''' The instance each Mostrar call builds. The worker thread runs its methods, so everything the
    ''' worker needs is set on it rather than on Me.
    ''' </summary>
    Dim grafico As GraficosVentasEmpleados
    Dim t As Thread
    Private fechaInicio As DateTime
    Private fechaFin As DateTime
    Private anyo1 As Integer
    Private anyo2 As Integer
    Private mes As Integer
    Private dia As Integer
    Private titulo As String
    Private otr_cat As Boolean
    Private empleadoSel As Empleado
    ''' <summary>
    ''' Set only when the stored text is longer than 9 characters and parses with the format in
    ''' GraficosTextos(15). The flag below tells whether it holds a real value.
    ''' </summary>
    Private fechaActualizacionVtaCotizGrafico As DateTime
    Private controlFechaActualizacionVtaCotizGraficos As Boolean
    ' The main database's connection, under the program's name too.
    Private TPVNET As ConexionBD
    ' The user whose chart rows these are: the chosen employee.
    Private CodigoUsuario As Integer
    ' No caller passes a staff category: 0 keeps all staff.
    Private cfiltro As Integer
    Sub New(ByVal _posicionEspera As Point, ByVal _tamañoEspera As Size, ByVal _idiomaTrad As String, ByVal _migracion As Boolean)

        otr_cat = False
        controlFechaActualizacionVtaCotizGraficos = False
        esMigracion = _migracion
        ' Both the main and the migration connection are opened. esMigracion is kept so that
        ' instances built by the Mostrar methods get the same setting.
        ConexionBD = New ConexionBD(ConstantesProyecto.cadenaConexion)
        TPVNET = ConexionBD
        con_migracion = New ConexionBD(ConstantesProyecto.cadenaConexionMigracion)
        cad_con = ConstantesProyecto.cadenaConexion
        posEspera = _posicionEspera
        tamEspera = _tamañoEspera
        col = ConstantesProyecto.cColorear
        [redim] = ConstantesProyecto.cRedimensionar
        idioma_trad = _idiomaTrad

        Dim reader As DataTableReader
        reader = ConexionBD.ConsultaBD_DataTableReader(GraficosTextos(0))
        If reader.Read Then
            emp1 = If(IsDBNull(reader(GraficosTextos(17))), "", reader(GraficosTextos(17)))
            emp2 = If(IsDBNull(reader(GraficosTextos(18))), "", reader(GraficosTextos(18)))
        End If

        reader = ConexionBD.ConsultaBD_DataTableReader(GraficosTextos(11))

        If reader.Read Then
            If IsDBNull(reader(GraficosTextos(14))) = False Then
                ' Text of 9 characters or fewer is skipped, leaving the date at its default and
                ' the flag False. Longer text that doesn't match the format makes ParseExact throw
                ' a FormatException.
                If reader(GraficosTextos(14)).ToString.Length > 9 Then
                    fechaActualizacionVtaCotizGrafico = DateTime.ParseExact(reader(GraficosTextos(14)), GraficosTextos(15), System.Globalization.DateTimeFormatInfo.InvariantInfo)
                    controlFechaActualizacionVtaCotizGraficos = True
                End If
            End If
        End If
        reader.Close()
    End Sub

    Sub MostrarVentasXEmpleados(ByVal _titulo As String, ByVal _empleado As Empleado, ByVal _anyo As Integer, ByVal _mes As Integer, ByVal List_Completo As Boolean, ByVal tiendaSel As String, ByVal formato As String)
        ' A new instance per call means a previous call's year, month or employee can't reach this
        ' worker.
        grafico = New GraficosVentasEmpleados(posEspera, tamEspera, idioma_trad, esMigracion)
        Dim espera As frmEspera
        grafico.anyo1 = _anyo
        grafico.mes = _mes
        grafico.control_completo = List_Completo
        grafico.titulo = _titulo
        grafico.empleadoSel = _empleado
        grafico.CodigoUsuario = _empleado.codigo
        ' Must run after anyo1 and mes are set, because it reads them.
        grafico.AsignarPeriodo()

        ' "Is" compares references, so only the shared empleadoTodos object selects the all-staff
        ' path. Any other Empleado, even one with equal values, goes to InfEmpleados.
        If _empleado Is VariablesGlobales.empleadoTodos Then
            t = New Thread(AddressOf grafico.VentasGlobalesXEmpleados)
        Else
            t = New Thread(AddressOf grafico.InfEmpleados)
        End If
        t.Start()

        espera = New frmEspera(ConstantesProyecto.cadenaConexion, posEspera, tamEspera, ConstantesProyecto.cColorear, ConstantesProyecto.cRedimensionar, ConstantesProyecto.idiomaTrad, False)
        espera.Show()

        Dim control = True
        ' Polls IsAlive and calls DoEvents on each pass so the wait form keeps painting. The first
        ' pass that finds the thread finished closes that form and leaves the loop.
        Do While (True)
            control = t.IsAlive
            Application.DoEvents()

            If control = False Then
                espera.Cerrar()
            End If
            If control = False Then
                Exit Do

            End If
        Loop
        ' This second wait form is shown modally, so the report window opens only after it closes.
        espera = New frmEspera(cad_con, posEspera, tamEspera, col, [redim], idioma_trad, True)

        Dim dialogResult As DialogResult
        dialogResult = espera.ShowDialog()

        Dim frmRep = New frmGrafico

        ' Any formato other than GraficosTextos(19) or (20) leaves ReportEmbeddedResource unset,
        ' yet the report window is still shown.
        Select Case formato
            Case GraficosTextos(19)
                frmRep.ReportViewer1.LocalReport.ReportEmbeddedResource = GraficosTextos(21)
            Case GraficosTextos(20)
                frmRep.ReportViewer1.LocalReport.ReportEmbeddedResource = GraficosTextos(22)
        End Select
        frmRep.Show()
    End Sub

    Sub MostrarVentasXEmpleadosComparacion(ByVal _titulo As String, ByVal _emp As Empleado, ByVal _anyo1 As Integer, ByVal _anyo2 As Integer, ByVal _mes As Integer, ByVal List_Completo As Boolean, ByVal tiendaSel As String, ByVal formato As String)
        grafico = New GraficosVentasEmpleados(posEspera, tamEspera, idioma_trad, esMigracion)
        Dim espera As frmEspera
        grafico.anyo1 = _anyo1
        grafico.anyo2 = _anyo2
        grafico.mes = _mes
        grafico.control_completo = List_Completo
        grafico.titulo = _titulo
        grafico.empleadoSel = _emp
        grafico.CodigoUsuario = _emp.codigo
        ' The period is built from anyo1 alone; anyo2 is only stored on the instance.
        grafico.AsignarPeriodo()

        If _emp Is VariablesGlobales.empleadoTodos Then
            t = New Thread(AddressOf grafico.VentasGlobalesXEmpleados_Comparacion)
        Else
            t = New Thread(AddressOf grafico.InfEmpleados)
        End If
        t.Start()

        espera = New frmEspera(ConstantesProyecto.cadenaConexion, posEspera, tamEspera, ConstantesProyecto.cColorear, ConstantesProyecto.cRedimensionar, ConstantesProyecto.idiomaTrad, False)
        espera.Show()

        Dim control = True
        Do While (True)
            control = t.IsAlive
            Application.DoEvents()

            If control = False Then
                espera.Cerrar()
            End If
            If control = False Then
                Exit Do

            End If
        Loop
        espera = New frmEspera(cad_con, posEspera, tamEspera, col, [redim], idioma_trad, True)

        espera.ShowDialog()

        Dim frmRep = New frmGrafico

        ' Same choice as the single-year chart, but it picks the comparison report resources.
        Select Case formato
            Case GraficosTextos(19)
                frmRep.ReportViewer1.LocalReport.ReportEmbeddedResource = GraficosTextos(23)
            Case GraficosTextos(20)
                frmRep.ReportViewer1.LocalReport.ReportEmbeddedResource = GraficosTextos(24)
        End Select

        frmRep.Show()
    End Sub

    ''' <summary>
    ''' Sets fechaInicio and fechaFin to the first and last day of the asked month of anyo1, or of
    ''' that whole year when mes is 0.
    ''' </summary>
    Private Sub AsignarPeriodo()
        ' Math.Max turns mes 0 or below into January, and the whole year is then used. With mes 2
        ' in a leap year, the start is day 1 of month 2, AddMonths gives day 1 of month 3, and
        ' minus one day gives the 29th. A mes above 12 makes the DateTime constructor throw
        ' ArgumentOutOfRangeException.
        fechaInicio = New DateTime(anyo1, Math.Max(mes, 1), 1)
        fechaFin = If(mes > 0, fechaInicio.AddMonths(1), fechaInicio.AddYears(1)).AddDays(-1)
    End Sub

End Class
