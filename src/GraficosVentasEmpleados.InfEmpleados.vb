' Fills the Graficos_Ventas table with chart points for one selected employee. It works in month
' mode when mes is above zero and in year mode otherwise. Zero-valued day rows come first, then
' rows from employee totals, settlements, rent settlements and employee movements; each query runs
' for anyo1 and again for anyo2 when a comparison year is set. When esMigracion is on and
' Ventas_Pant.ini exists, the same queries read that second Jet database before the main one.
' Every row collects in one in-memory DataTable that a single adapter Update inserts, followed by
' the delete by fechasel and the caption update, in that order.
Option Strict Off
Imports System.Data.OleDb
Imports System.IO
Imports Utilidades
Imports PanelTactil
Imports ConfRegional

Partial Public Class GraficosVentasEmpleados
    ''' <summary>
    ''' Builds the chart rows for the selected employee in memory, saves them in one Update, deletes
    ''' this user's chart rows inside the chosen date range and then writes the caption. In month
    ''' mode (mes &gt; 0) there is one row per day; in year mode there is one row per month.
    ''' </summary>
    Private Sub InfEmpleados()
        ' SQL is reused for every query, but each block assigns it from scratch before any
        ' Replace, so one block's year filter never leaks into the next.
        Dim SQL As String = ""
        Dim FilasVerGrafico As Integer = ConexionBD.GrabacionBD("UPDATE Empleado SET VerGrafico=False")
        ' DTReader is reassigned for each query, and each reader is read to its end before the
        ' next assignment.
        Dim DTReader As DataTableReader
        ' DTGrafico collects every chart row from both databases; nothing reaches Graficos_Ventas
        ' until the Update near the end.
        Dim DTGrafico As New DataTable
        'Abre Gráfico
        '---------------------------------------------------------
        Dim AdaptadorGrafico As OleDbDataAdapter = _
            New OleDbDataAdapter("SELECT * FROM Graficos_Ventas", DatGen.CadenaConexion)
        ' The command builder derives the INSERT from the SELECT * schema, and
        ' GetInsertCommand(True) names its parameters after the columns. Rows loaded by Fill stay
        ' Unchanged and are not sent back, so the later Update only inserts the rows added here.
        Dim CBDGraf As OleDbCommandBuilder = New OleDbCommandBuilder(AdaptadorGrafico)
        AdaptadorGrafico.InsertCommand = CBDGraf.GetInsertCommand(True)
        ' Fill loads the existing Graficos_Ventas rows for all users, which gives DTGrafico the
        ' column schema that NewRow needs. The count it returns is overwritten by the Update
        ' result.
        Dim Registros_Graficos As Integer = AdaptadorGrafico.Fill(DTGrafico)
        ' Every row added below is this user's.
        DTGrafico.Columns("codigousuario").DefaultValue = CodigoUsuario
        'Valores sin empleados
        '---------------------------------------------------------
        If mes > 0 Then
            ' The loop starts on day 1 of mes in anyo1 and adds a day until the month changes, so
            ' February of a leap year yields 29 rows and April yields 30. These zero rows give
            ' every day an entry even without sales. None are made for anyo2 or in year mode.
            Dim Dfecha As Date = New Date(anyo1, mes, 1)
            While Dfecha.Month = mes
                Dim ValorGraficoDia As DataRow = DTGrafico.NewRow
                ValorGraficoDia.Item("valor") = 0
                ' In Format, an unescaped / is the current culture's date separator, so fechastr
                ' follows the machine's setting, unlike the escaped pattern used in the delete.
                ValorGraficoDia.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                ' The series label is the month name, Chr(149) as a separator, and the year. The
                ' previous-year rows use the same layout with anyo2, so the two years form
                ' separate series.
                ValorGraficoDia.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo1
                ' Rows.Add only marks the row as Added; the actual insert waits for the adapter
                ' Update.
                DTGrafico.Rows.Add(ValorGraficoDia)
                Dfecha = Dfecha.AddDays(1)
            End While
        End If



        'Valores con empleados
        '------------------------------------------------
        If esMigracion Then

            ' The file is opened as a password-protected Jet database rather than read as text;
            ' when it is absent the whole block is skipped and only the main database feeds the
            ' chart.
            Dim Pant As String = "Ventas_Pant.ini"
            If File.Exists(Application.StartupPath & "\Informes\configuraciones\" & Pant) Then
                Dim Cnx As ConexionBD
                Dim Cnx_Pant As OleDbConnection
                Dim CadenaConexionConfiguracion As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & _
                    "\Informes\configuraciones\" & Pant & ";Jet OLEDB:Database Password=YOUR_PASSWORD"
                Cnx_Pant = New OleDbConnection(CadenaConexionConfiguracion)

                ' A connection that was just constructed is closed, so this check always leads to
                ' Open.
                If Cnx_Pant.State = ConnectionState.Closed Then
                    Cnx_Pant.Open()
                End If

                ' Cnx wraps the second connection so the same ConsultaBD_DataTableReader helper
                ' can query it.
                Cnx = New ConexionBD(Cnx_Pant)

                SQL = "SELECT *  FROM Empleado "
                ' WHERE 0=0 is always true and lets every later filter begin with AND in both
                ' modes; year mode instead starts by keeping rows whose visible year is not after
                ' the fecha year.
                If mes > 0 Then
                    SQL += "WHERE 0=0"
                Else
                    SQL += "WHERE year(visible)<=year(fecha)"
                End If
                ' The exact text year(fecha)= followed by anyo1 is what the later Replace searches
                ' for, so this clause must keep this spelling.
                SQL &= " AND year(fecha)=" & anyo1
                SQL &= " AND codigo=" & empleadoSel.codigo
                If mes > 0 Then
                    ' Month mode adds the month filter and sorts by full date; year mode sorts by
                    ' month number only.
                    SQL &= " AND Month(fecha)=" & mes & " ORDER BY fecha"
                Else
                    SQL += " ORDER BY Month(fecha)"
                End If

                ' Each Empleado row found becomes one chart row. In month mode it shares fechastr
                ' and the series label with that day's zero row, so both fall on the same day of
                ' the same series.
                DTReader = Cnx.ConsultaBD_DataTableReader(SQL)
                While DTReader.Read
                    Dim ValorGrafico As DataRow = DTGrafico.NewRow
                    ' FormatNumber rounds total to DatGen.NumDecimales, and the three
                    ' TriState.False flags drop the leading zero, the parentheses for negatives
                    ' and digit grouping. With 2 decimals, 1234.567 becomes 1234.57 and 0.5
                    ' becomes .50. The string is then converted to the valor column's type.
                    ValorGrafico.Item("valor") = FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False)
                    If mes > 0 Then
                        ' CDate reads the stored date; only its day changes the result, since the
                        ' month and year are already fixed by the query.
                        Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                        ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                        ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo1
                    Else
                        ' In year mode the month of the fecha field is shown as the month name. The
                        ' fecha column then holds only the year.
                        ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                        ValorGrafico.Item("fecha") = anyo1
                    End If
                    DTGrafico.Rows.Add(ValorGrafico)
                End While
                ' If anyo2 equals anyo1, the Replace changes nothing, and the same year's rows are
                ' added a second time under an identical label.
                If anyo2 > 0 Then
                    ' Replace swaps the year filter's value for anyo2. This runs the same
                    ' filter again for the comparison year.
                    SQL = SQL.Replace("year(fecha)=" & anyo1, "year(fecha)=" & anyo2)
                    DTReader = Cnx.ConsultaBD_DataTableReader(SQL)
                    While DTReader.Read
                        Dim ValorGrafico As DataRow = DTGrafico.NewRow
                        ValorGrafico.Item("valor") = FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False)
                        If mes > 0 Then
                            Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                            ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                            ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo2
                        Else
                            ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                            ValorGrafico.Item("fecha") = anyo2
                        End If
                        DTGrafico.Rows.Add(ValorGrafico)
                    End While
                End If

                ' Settlements are matched by their cliente column against the employee code. In
                ' year mode, settlements whose total is zero are left out.
                If control_completo Then
                    SQL = "SELECT *  FROM Liquidacion "
                    If mes > 0 Then
                        SQL += "WHERE 0=0"
                    Else
                        SQL += "WHERE total<>0"
                    End If
                    SQL &= " AND year(fecha)=" & anyo1
                    SQL &= " AND cliente=" & empleadoSel.codigo
                    If mes > 0 Then
                        ' Settlements are added newest first, the reverse of the other sources; in
                        ' year mode the order is by month alone, December first.
                        SQL &= " AND Month(fecha)=" & mes & " ORDER BY LIQUIDACION.FECHA DESC"
                    Else
                        SQL += " ORDER BY Month(LIQUIDACION.FECHA) DESC"
                    End If

                    DTReader = Cnx.ConsultaBD_DataTableReader(SQL)
                    While DTReader.Read
                        Dim ValorGrafico As DataRow = DTGrafico.NewRow
                        ValorGrafico.Item("valor") = FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False)
                        If mes > 0 Then
                            Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                            ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                            ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo1
                        Else
                            ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                            ValorGrafico.Item("fecha") = anyo1
                        End If
                        DTGrafico.Rows.Add(ValorGrafico)
                    End While
                    If anyo2 > 0 Then
                        SQL = SQL.Replace("year(fecha)=" & anyo1, "year(fecha)=" & anyo2)
                        DTReader = Cnx.ConsultaBD_DataTableReader(SQL)
                        While DTReader.Read
                            Dim ValorGrafico As DataRow = DTGrafico.NewRow
                            ValorGrafico.Item("valor") = FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False)
                            If mes > 0 Then
                                Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                                ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                                ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo2
                            Else
                                ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                                ValorGrafico.Item("fecha") = anyo2
                            End If
                            DTGrafico.Rows.Add(ValorGrafico)
                        End While
                    End If
                End If

                'Liquidaciones por Arriendo
                '-------------------------------------------
                SQL = "SELECT * FROM Liquidacion "
                If mes > 0 Then
                    SQL += "WHERE importe>0"
                Else
                    ' AND 0=0 adds no condition, so both modes filter rent settlements only by
                    ' importe above zero.
                    SQL += "WHERE importe>0 AND 0=0"
                End If
                SQL &= " AND year(fecha)=" & anyo1
                SQL &= " AND cliente=" & empleadoSel.codigo
                If mes > 0 Then
                    SQL &= " AND Month(fecha)=" & mes & " ORDER BY fecha"
                Else
                    SQL += " ORDER BY Month(fecha)"
                End If

                DTReader = Cnx.ConsultaBD_DataTableReader(SQL)
                While DTReader.Read
                    Dim ValorGrafico As DataRow = DTGrafico.NewRow
                    ' The selection uses importe, but the charted amount is total, converted back
                    ' with CDbl and negated. A total of 150 is stored as -150, lowering any sum
                    ' over the same day or month.
                    ValorGrafico.Item("valor") = -CDbl(FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False))
                    If mes > 0 Then
                        Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                        ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                        ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo1
                    Else
                        ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                        ValorGrafico.Item("fecha") = anyo1
                    End If
                    DTGrafico.Rows.Add(ValorGrafico)
                End While

                If anyo2 > 0 Then
                    SQL = SQL.Replace("year(fecha)=" & anyo1, "year(fecha)=" & anyo2)
                    DTReader = Cnx.ConsultaBD_DataTableReader(SQL)
                    While DTReader.Read
                        Dim ValorGrafico As DataRow = DTGrafico.NewRow
                        ValorGrafico.Item("valor") = -CDbl(FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False))
                        If mes > 0 Then
                            Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                            ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                            ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo2
                        Else
                            ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                            ValorGrafico.Item("fecha") = anyo2
                        End If
                        DTGrafico.Rows.Add(ValorGrafico)
                    End While
                End If

                SQL = "SELECT *  FROM  MovimientoEmpleado "
                If mes > 0 Then
                    SQL += "WHERE 0=0"
                Else
                    ' Year mode keeps only movements whose conceptomovimiento is 2; month mode
                    ' takes every movement in the month.
                    SQL += "WHERE conceptomovimiento=2"
                End If
                SQL &= " AND year(fecha)=" & anyo1
                SQL &= " AND empleado=" & empleadoSel.codigo
                If mes > 0 Then
                    SQL &= " AND Month(fecha)=" & mes
                    SQL += " ORDER BY fecha"
                Else
                    SQL += " ORDER BY Month(fecha)"
                End If

                DTReader = Cnx.ConsultaBD_DataTableReader(SQL)
                While DTReader.Read
                    Dim ValorGrafico As DataRow = DTGrafico.NewRow
                    ValorGrafico.Item("valor") = FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False)
                    If mes > 0 Then
                        Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                        ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                        ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo1
                    Else
                        ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                        ValorGrafico.Item("fecha") = anyo1
                    End If
                    DTGrafico.Rows.Add(ValorGrafico)
                End While

                If anyo2 > 0 Then
                    SQL = SQL.Replace("year(fecha)=" & anyo1, "year(fecha)=" & anyo2)
                    DTReader = Cnx.ConsultaBD_DataTableReader(SQL)
                    While DTReader.Read
                        Dim ValorGrafico As DataRow = DTGrafico.NewRow
                        ' This pass wraps the formatted value in CDbl, while the anyo1 pass
                        ' assigns the string directly; both are converted into the same valor
                        ' column.
                        ValorGrafico.Item("valor") = CDbl(FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False))
                        If mes > 0 Then
                            Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                            ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                            ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo2
                        Else
                            ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                            ValorGrafico.Item("fecha") = anyo2
                        End If
                        DTGrafico.Rows.Add(ValorGrafico)
                    End While
                End If
                ' Only the second connection is closed here; every reader built from it has
                ' already been read to its end.
                Cnx_Pant.Close()
            End If
        End If

        ' The queries from here on run against the main database whether or not the block above
        ' ran. When esMigracion is set and the configuration file exists, each source adds
        ' rows from both databases.
        SQL = "SELECT *  FROM Empleado "
        If mes > 0 Then
            SQL += "WHERE 0=0"
        Else
            SQL += "WHERE year(visible)<=year(fecha)"
        End If
        SQL &= " AND year(fecha)=" & anyo1
        SQL &= " AND codigo=" & empleadoSel.codigo
        If mes > 0 Then
            SQL &= " AND Month(fecha)=" & mes & " ORDER BY fecha"
        Else
            SQL += " ORDER BY Month(fecha)"
        End If

        ' ConexionBD here is the field on the main connection, not the Cnx instance used above.
        DTReader = ConexionBD.ConsultaBD_DataTableReader(SQL)
        ' Rows from the main database are added after those from the second one, so they are
        ' inserted after them.
        While DTReader.Read
            Dim ValorGrafico As DataRow = DTGrafico.NewRow
            ValorGrafico.Item("valor") = FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False)
            If mes > 0 Then
                Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo1
            Else
                ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                ValorGrafico.Item("fecha") = anyo1
            End If
            DTGrafico.Rows.Add(ValorGrafico)
        End While

        ' The Replace rewrites only the year filter, so the month, employee and ordering clauses
        ' stay as built for anyo1.
        If anyo2 > 0 Then
            SQL = SQL.Replace("year(fecha)=" & anyo1, "year(fecha)=" & anyo2)
            DTReader = ConexionBD.ConsultaBD_DataTableReader(SQL)
            While DTReader.Read
                Dim ValorGrafico As DataRow = DTGrafico.NewRow
                ValorGrafico.Item("valor") = FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False)
                If mes > 0 Then
                    Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                    ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                    ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo2
                Else
                    ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                    ValorGrafico.Item("fecha") = anyo2
                End If
                DTGrafico.Rows.Add(ValorGrafico)
            End While
        End If

        ' Settlements are added only when control_completo is set. Rent settlements below are
        ' always added.
        If control_completo Then
            SQL = "SELECT *  FROM Liquidacion "
            If mes > 0 Then
                SQL += "WHERE 0=0"
            Else
                SQL += "WHERE total<>0"
            End If
            SQL &= " AND year(fecha)=" & anyo1
            SQL &= " AND cliente=" & empleadoSel.codigo
            If mes > 0 Then
                SQL &= " AND Month(fecha)=" & mes & " ORDER BY LIQUIDACION.FECHA DESC"
            Else
                SQL += " ORDER BY Month(LIQUIDACION.FECHA) DESC"
            End If

            ' As in the second database, settlement rows are matched on cliente rather than on an
            ' employee column.
            DTReader = ConexionBD.ConsultaBD_DataTableReader(SQL)
            While DTReader.Read
                Dim ValorGrafico As DataRow = DTGrafico.NewRow
                ValorGrafico.Item("valor") = FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False)
                If mes > 0 Then
                    Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                    ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                    ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo1
                Else
                    ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                    ValorGrafico.Item("fecha") = anyo1
                End If
                DTGrafico.Rows.Add(ValorGrafico)
            End While

            If anyo2 > 0 Then
                SQL = SQL.Replace("year(fecha)=" & anyo1, "year(fecha)=" & anyo2)
                DTReader = ConexionBD.ConsultaBD_DataTableReader(SQL)
                While DTReader.Read
                    Dim ValorGrafico As DataRow = DTGrafico.NewRow
                    ValorGrafico.Item("valor") = FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False)
                    If mes > 0 Then
                        Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                        ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                        ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo2
                    Else
                        ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                        ValorGrafico.Item("fecha") = anyo2
                    End If
                    DTGrafico.Rows.Add(ValorGrafico)
                End While
            End If
        End If

        'Liquidaciones por Arriendo
        '-------------------------------------------
        SQL = "SELECT * FROM Liquidacion "
        If mes > 0 Then
            SQL += "WHERE importe>0"
        Else
            SQL += "WHERE importe>0 AND 0=0"
        End If
        SQL &= " AND year(fecha)=" & anyo1
        SQL &= " AND cliente=" & empleadoSel.codigo
        If mes > 0 Then
            SQL &= " AND Month(fecha)=" & mes & " ORDER BY fecha"
        Else
            SQL += " ORDER BY Month(fecha)"
        End If

        ' The filter needs importe above zero in both modes, while the amount charted comes from
        ' total.
        DTReader = ConexionBD.ConsultaBD_DataTableReader(SQL)
        While DTReader.Read
            Dim ValorGrafico As DataRow = DTGrafico.NewRow
            ' Negated as in the second database's block: a total of 80.25 is stored as -80.25.
            ValorGrafico.Item("valor") = -CDbl(FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False))
            If mes > 0 Then
                Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo1
            Else
                ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                ValorGrafico.Item("fecha") = anyo1
            End If
            DTGrafico.Rows.Add(ValorGrafico)
        End While

        ' Comparison-year rent settlements are negated too, keeping both series consistent in
        ' sign.
        If anyo2 > 0 Then
            SQL = SQL.Replace("year(fecha)=" & anyo1, "year(fecha)=" & anyo2)
            DTReader = ConexionBD.ConsultaBD_DataTableReader(SQL)
            While DTReader.Read
                Dim ValorGrafico As DataRow = DTGrafico.NewRow
                ValorGrafico.Item("valor") = -CDbl(FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False))
                If mes > 0 Then
                    Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                    ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                    ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo2
                Else
                    ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                    ValorGrafico.Item("fecha") = anyo2
                End If
                DTGrafico.Rows.Add(ValorGrafico)
            End While
        End If

        SQL = "SELECT *  FROM  MovimientoEmpleado "
        If mes > 0 Then
            SQL += "WHERE 0=0"
        Else
            SQL += "WHERE conceptomovimiento=2"
        End If
        SQL &= " AND year(fecha)=" & anyo1
        SQL &= " AND empleado=" & empleadoSel.codigo
        If mes > 0 Then
            SQL &= " AND Month(fecha)=" & mes
            SQL += " ORDER BY fecha"
        Else
            SQL += " ORDER BY Month(fecha)"
        End If

        ' Movements are the last source read, so their rows are the last inserted by the Update.
        DTReader = ConexionBD.ConsultaBD_DataTableReader(SQL)
        While DTReader.Read
            Dim ValorGrafico As DataRow = DTGrafico.NewRow
            ValorGrafico.Item("valor") = FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False)
            If mes > 0 Then
                Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo1
            Else
                ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                ValorGrafico.Item("fecha") = anyo1
            End If
            DTGrafico.Rows.Add(ValorGrafico)
        End While

        If anyo2 > 0 Then
            SQL = SQL.Replace("year(fecha)=" & anyo1, "year(fecha)=" & anyo2)
            DTReader = ConexionBD.ConsultaBD_DataTableReader(SQL)
            While DTReader.Read
                Dim ValorGrafico As DataRow = DTGrafico.NewRow
                ' As in the second database, the anyo2 movement pass passes the value through CDbl
                ' before storing it.
                ValorGrafico.Item("valor") = CDbl(FormatNumber(DTReader.Item("total"), DatGen.NumDecimales, TriState.False, TriState.False, TriState.False))
                If mes > 0 Then
                    Dim Dfecha As Date = CDate(DTReader.Item("fecha"))
                    ValorGrafico.Item("fechastr") = Format(Dfecha, "yyyy/MM/dd")
                    ValorGrafico.Item("fecha") = DatGen.NombreMes(mes) & Chr(149) & anyo2
                Else
                    ValorGrafico.Item("fechastr") = DatGen.NombreMes(Month(DTReader.Item("fecha")))
                    ValorGrafico.Item("fecha") = anyo2
                End If
                DTGrafico.Rows.Add(ValorGrafico)
            End While
        End If

        ' Update sends each row added since Fill as an INSERT, in the order added, and
        ' Registros_Graficos then holds how many were inserted. If an insert throws, the delete
        ' and the caption update below do not run.
        Registros_Graficos = AdaptadorGrafico.Update(DTGrafico)

        ' Both bounds are exclusive, so rows whose fechasel equals fechaInicio or fechaFin are
        ' kept. The dates are written month first inside Access # delimiters, as Jet reads them
        ' whatever the culture. This delete runs after the insert.
        Dim FilasBorradas As Integer = ConexionBD.GrabacionBD("DELETE FROM GRAFICOS_VENTAS WHERE codigousuario=" & CodigoUsuario & _
                                           " AND fechasel>#" & fechaInicio.ToString("MM\/dd\/yyyy") & "# AND fechasel<#" & fechaFin.ToString("MM\/dd\/yyyy") & "#")

        ' titulo is appended to, not replaced, so it must hold only the base caption when this
        ' runs. With a comparison year the caption names just the employee, since both years
        ' appear in the chart. Otherwise it ends with the month label and year, or with the year
        ' alone. Mid keeps only the first letter of apellidos, and an empty surname adds nothing.
        If anyo2 > 0 Then
            titulo = titulo & " (" & empleadoSel.nombre & " " & Mid(empleadoSel.apellidos, 1, 1) & ")"
        ElseIf mes > 0 Then
            titulo = titulo & " " & empleadoSel.nombre & " " & Mid(empleadoSel.apellidos, 1, 1) & " (" & _
                DatGen.NombreMes(mes) & Chr(149) & anyo1 & ")"
        Else
            titulo = titulo & " " & empleadoSel.nombre & " " & Mid(empleadoSel.apellidos, 1, 1) & " (" & anyo1 & ")"
        End If
        ' The caption update uses its own connection, which the Using blocks close even when
        ' ExecuteNonQuery throws.
        Using CnxTitulo As New OleDbConnection(DatGen.CadenaConexion)
            ' Only this user's rows take the caption; other users' rows keep theirs.
            Using CmdTitulo As New OleDbCommand("UPDATE Graficos_Ventas SET titulo=? WHERE codigousuario=?", CnxTitulo)
                ' OleDb binds parameters by position, so the caption must be added before the user
                ' code to match the two ? marks in order.
                CmdTitulo.Parameters.AddWithValue("?", titulo)
                CmdTitulo.Parameters.AddWithValue("?", CodigoUsuario)
                CnxTitulo.Open()
                CmdTitulo.ExecuteNonQuery()
            End Using
        End Using

    End Sub



End Class
