Imports System.Globalization

''' <summary>
''' Each chart through its public call, as the host makes it, on databases the tests fill, in the
''' shop's Spanish culture (month names, decimal comma, dd/MM/yyyy dates).
''' </summary>
Public Class Trabajos
    Private Const Configuracion As String = "INSERT INTO Configuracion VALUES ('Tienda Sol', 'Sol S.L.', '2026-03-01 10:00:00');"
    Private ReadOnly ana As New Empleado With {.codigo = 7, .nombre = "Ana", .apellidos = "García"}

    Public Sub New()
        ' The default culture covers threads started later, but the thread already running needs
        ' its own culture set, so both are set to es-ES; month names such as "marzo", the decimal
        ' comma and the dd/MM/yyyy dates in the expected rows depend on it.
        CultureInfo.DefaultThreadCurrentCulture = New CultureInfo("es-ES")
        Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.DefaultThreadCurrentCulture
    End Sub

    ''' <summary>
    ''' Rows the tests insert into Graficos_Ventas carry a fechasel, and zero rows are excluded, so
    ''' this returns only the valued rows a chart call added, in insertion order by rowid.
    ''' </summary>
    Private Shared Function NuevasFilas() As String()
        Return Base.Consultar("SELECT fechastr, fecha, valor, titulo FROM Graficos_Ventas WHERE fechasel IS NULL AND valor<>0 ORDER BY rowid")
    End Function

    <Fact>
    Public Sub TodosLosEmpleadosUnMes()
        ' Only the gasto row for 10 whose first column is 1 shows up (as -25), only the
        ' DatosOperaciones row (101, 1, 15) shows up, and T_psc row 12, with 4 where the others
        ' have 3, is absent from the expected rows.
        Base.Crear(Base.Tienda, Configuracion & "
            INSERT INTO Clientes VALUES ('C1', 'Bar Pepe'), ('C2', 'Hotel Luna');
            INSERT INTO Operarios VALUES (1, 1), (2, 2);
            INSERT INTO T_psc VALUES (10, 100, 'C1', 'Ana', 1, 3, 1234.5, 200), (11, 101, 'C2', 'Luis', 2, 3, 300, 50),
                (12, 102, 'C1', 'Luis', 2, 4, 999, 9), (13, 103, 'C2', 'Eva', 1, 3, -40, 0);
            INSERT INTO C_GastosProp VALUES (1, 10, 25), (2, 10, 99);
            INSERT INTO DatosOperaciones VALUES (101, 1, 15), (101, 2, 77);")

        ' With empleadoTodos, year 2026 and month 3, the call fills TmpGraficosVentasEmpleados
        ' with one row per amount, each carrying its employee and customer name.
        Dim ventana = Base.Mostrar(False, Sub(g) g.MostrarVentasXEmpleados("Ventas", VariablesGlobales.empleadoTodos, 2026, 3, True, "", "Barras"))

        Assert.Equal("Graficos.VentasEmpleadosBarras.rdlc", ventana.ReportViewer1.LocalReport.ReportEmbeddedResource)
        ' Production, sales, the expense (negative) and the commission, each with its customer; a
        ' month's negative production too.
        Assert.Equal({"Ana|Bar Pepe|-25", "Ana|Bar Pepe|200", "Ana|Bar Pepe|1234.5", "Eva|Hotel Luna|-40", "Eva|Hotel Luna|0",
                      "Luis|Hotel Luna|15", "Luis|Hotel Luna|50", "Luis|Hotel Luna|300"},
                     Base.Consultar("SELECT NombreEmpleado, NombreCliente, Produccion FROM TmpGraficosVentasEmpleados ORDER BY NombreEmpleado, Produccion"))
        ' Every row shares the shop's commercial name, the month's span (2026-03-01 to 2026-03-31)
        ' and a title built from the given title and the month number.
        Assert.Equal({"Tienda Sol|2026-03-01|2026-03-31|Ventas - 3"},
                     Base.Consultar("SELECT DISTINCT NombreComercial, substr(FechaDesde, 1, 10), substr(FechaHasta, 1, 10), Titulo FROM TmpGraficosVentasEmpleados"))
    End Sub

    <Fact>
    Public Sub TodosLosEmpleadosConMigracionSumaElArchivoYSinListaCompletaDejaLasVentas()
        Base.Crear(Base.Tienda, Configuracion & "
            INSERT INTO Clientes VALUES ('C1', 'Bar Pepe'), ('C2', 'Hotel Luna');
            INSERT INTO Operarios VALUES (1, 1);
            INSERT INTO T_psc VALUES (10, 100, 'C1', 'Ana', 1, 3, 1234.5, 200);")
        ' With migracion set, the Sumas database is read as well; with the flag False, Ana's 200
        ' and 5 from the main file do not appear, while production and the expense as -3 do.
        Base.Crear(Base.Sumas, "
            INSERT INTO Operarios VALUES (1, 1);
            INSERT INTO T_psc VALUES (20, 200, 'C2', 'Ana', 1, 3, 40, 5);
            INSERT INTO C_GastosProp VALUES (1, 20, 3);")

        Base.Mostrar(True, Sub(g) g.MostrarVentasXEmpleados("Ventas", VariablesGlobales.empleadoTodos, 2026, 3, False, "", "Barras"))

        Assert.Equal({"Ana|Bar Pepe|1234.5", "Ana|Hotel Luna|-3", "Ana|Hotel Luna|40"},
                     Base.Consultar("SELECT NombreEmpleado, NombreCliente, Produccion FROM TmpGraficosVentasEmpleados ORDER BY NombreCliente, Produccion"))
    End Sub

    <Fact>
    Public Sub UnEmpleadoUnMes()
        ' Employee 8's row, and employee 7's April row of 55, must stay out of March's chart for
        ' code 7.
        Base.Crear(Base.Tienda, Configuracion & "
            INSERT INTO Empleado VALUES (7, '2026-03-05', '2020-01-01', 100, 1), (7, '2026-04-05', '2020-01-01', 55, 1),
                (8, '2026-03-05', '2020-01-01', 999, 1);
            INSERT INTO Liquidacion VALUES (7, '2026-03-10', 30, 0), (7, '2026-03-11', 12, 5);
            INSERT INTO MovimientoEmpleado VALUES (7, '2026-03-15', 8, 1);
            INSERT INTO Graficos_Ventas VALUES (7, '2026-03-10', 'x', 'dentro', 1, ''), (7, '2026-03-01', 'x', 'en el borde', 1, ''),
                (9, '2026-03-10', 'x', 'de otro', 1, '');")

        Dim ventana = Base.Mostrar(False, Sub(g) g.MostrarVentasXEmpleados("Ventas", ana, 2026, 3, True, "", "Lineas"))

        Assert.Equal("Graficos.VentasEmpleadosLineas.rdlc", ventana.ReportViewer1.LocalReport.ReportEmbeddedResource)
        ' One zero row per day of March, 31 in all, is written alongside the valued rows.
        Assert.Equal({"31"}, Base.Consultar("SELECT count(*) FROM Graficos_Ventas WHERE valor=0 AND fecha='marzo•2026'"))
        ' Records, then the settlements, the rent settlement negated, and the movements.
        Dim titulo = "|Ventas Ana G (marzo•2026)"
        ' The settlement with 5 in its last column shows up twice, as 12 with the other
        ' settlements and again as -12.
        Assert.Equal({"2026/03/05|marzo•2026|100" & titulo, "2026/03/11|marzo•2026|12" & titulo, "2026/03/10|marzo•2026|30" & titulo,
                      "2026/03/11|marzo•2026|-12" & titulo, "2026/03/15|marzo•2026|8" & titulo}, NuevasFilas())
        ' The employee's earlier rows strictly inside the month go; the others stay, and only the
        ' employee's take the caption.
        Assert.Equal({"en el borde" & titulo, "de otro|"}, Base.Consultar("SELECT fechastr, titulo FROM Graficos_Ventas WHERE fechasel IS NOT NULL ORDER BY rowid"))
    End Sub

    <Fact>
    Public Sub UnEmpleadoUnAnyoSinListaCompleta()
        ' The 77 row, whose third column is 2027-01-01, is left out, while the June row dated from
        ' 2026-01-01 is kept.
        Base.Crear(Base.Tienda, Configuracion & "
            INSERT INTO Empleado VALUES (7, '2026-03-05', '2020-01-01', 100, 1), (7, '2026-06-02', '2026-01-01', 5, 1),
                (7, '2026-05-01', '2027-01-01', 77, 1);
            INSERT INTO Liquidacion VALUES (7, '2026-03-10', 30, 0), (7, '2026-03-11', 12, 5);
            INSERT INTO MovimientoEmpleado VALUES (7, '2026-03-15', 8, 2), (7, '2026-03-16', 4, 1);")

        ' Month 0 asks for the whole year, so rows are labelled by month name and year rather than
        ' by day.
        Base.Mostrar(False, Sub(g) g.MostrarVentasXEmpleados("Ventas", ana, 2026, 0, False, "", "Barras"))

        ' Labelled with their month's name; no settlements but the rent one; movements of concept 2.
        Dim titulo = "|Ventas Ana G (2026)"
        ' Unlike the monthly case, the settlement of 30 with 0 in its last column is absent here,
        ' and of the movements only the one with 2 in its last column appears.
        Assert.Equal({"marzo|2026|100" & titulo, "junio|2026|5" & titulo, "marzo|2026|-12" & titulo, "marzo|2026|8" & titulo}, NuevasFilas())
    End Sub

    <Fact>
    Public Sub UnEmpleadoConMigracionSumaVentasPant()
        Base.Crear(Base.Tienda, Configuracion & "INSERT INTO Empleado VALUES (7, '2026-03-05', '2020-01-01', 100, 1);")
        ' The ini path is made as an SQLite database from the same schema, and with migracion its
        ' row of 11 is expected before the main file's 100.
        Base.Crear(Base.Pantalla, "INSERT INTO Empleado VALUES (7, '2026-03-06', '2020-01-01', 11, 1);")

        Base.Mostrar(True, Sub(g) g.MostrarVentasXEmpleados("Ventas", ana, 2026, 3, False, "", "Barras"))

        Assert.Equal({"2026/03/06|marzo•2026|11", "2026/03/05|marzo•2026|100"},
                     Base.Consultar("SELECT fechastr, fecha, valor FROM Graficos_Ventas WHERE valor<>0 ORDER BY rowid"))
    End Sub

    <Fact>
    Public Sub UnEmpleadoDosAnyos()
        Base.Crear(Base.Tienda, Configuracion & "
            INSERT INTO Empleado VALUES (7, '2026-03-05', '2020-01-01', 100, 1), (7, '2025-03-07', '2020-01-01', 70, 1);
            INSERT INTO Liquidacion VALUES (7, '2025-03-11', 12, 5);
            INSERT INTO MovimientoEmpleado VALUES (7, '2026-03-15', 8, 2), (7, '2025-03-15', 6, 2);")

        ' The comparison takes both years and a month; its caption names the employee without a
        ' period, and each source lists the first year's rows before the second's.
        Dim ventana = Base.Mostrar(False, Sub(g) g.MostrarVentasXEmpleadosComparacion("Ventas", ana, 2026, 2025, 3, False, "", "Barras"))

        Assert.Equal("Graficos.VentasEmpleadosComparacionBarras.rdlc", ventana.ReportViewer1.LocalReport.ReportEmbeddedResource)
        ' The second year beside the first, each source with the same sign in both.
        Dim titulo = "|Ventas (Ana G)"
        Assert.Equal({"2026/03/05|marzo•2026|100" & titulo, "2025/03/07|marzo•2025|70" & titulo, "2025/03/11|marzo•2025|-12" & titulo,
                      "2026/03/15|marzo•2026|8" & titulo, "2025/03/15|marzo•2025|6" & titulo}, NuevasFilas())
    End Sub

    <Fact>
    Public Sub TodosLosEmpleadosDosAnyosSeDetieneEnLosTextosOcultos()
        ' The worker's exception ends the program, so the example makes the call in its own process.
        Base.Crear(Base.Tienda, Configuracion)
        ' Standard error can only be redirected when UseShellExecute is False; the arguments ask
        ' for all employees in bars for March 2026 against 2025.
        Dim inicio As New ProcessStartInfo("mono", "Ejemplo.exe Barras 2026 3 --anyo2 2025") With {
            .WorkingDirectory = Application.StartupPath, .UseShellExecute = False, .RedirectStandardError = True}

        Using ejemplo = Process.Start(inicio)
            ' Reading standard error to its end before WaitForExit keeps the child from blocking
            ' on a full pipe while the test waits for it.
            Dim errores = ejemplo.StandardError.ReadToEnd()
            ejemplo.WaitForExit()

            ' The failure must end the example with a nonzero code and name both the exception
            ' type and the comparison routine in its error output.
            Assert.NotEqual(0, ejemplo.ExitCode)
            Assert.Contains("NotSupportedException", errores)
            Assert.Contains("VentasGlobalesXEmpleados_Comparacion", errores)
        End Using
    End Sub

    <Fact>
    Public Sub FormatoDesconocidoNoEligeInforme()
        ' No extra SQL: the database holds only the schema, without even the Configuracion row.
        Base.Crear(Base.Tienda)

        Dim ventana = Base.Mostrar(False, Sub(g) g.MostrarVentasXEmpleados("Ventas", VariablesGlobales.empleadoTodos, 2026, 3, True, "", "Tarta"))

        ' "Tarta" matches no report, so no resource name is ever set and the viewer's property
        ' keeps its default Nothing.
        Assert.Null(ventana.ReportViewer1.LocalReport.ReportEmbeddedResource)
    End Sub
End Class
