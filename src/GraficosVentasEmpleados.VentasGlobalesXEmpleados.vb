' Builds the rows behind the per-employee sales chart: it empties TmpGraficosVentasEmpleados,
' gathers per-customer and per-salesperson totals for month mes, and writes them back with the
' report header. Up to four groups of totals are read: production, sales (only when
' control_completo is set), expenses (stored negated) and a fourth sum from DatosOperaciones. When
' esMigracion is set and ProduccionSumas.mdb exists, the same queries run on that file first, then
' on the main database. A customer can therefore get two rows per group, one from each source. All
' rows go into one DataTable and are inserted with a single adapter Update, after which header
' UPDATEs fill every row.
Imports System.Data.OleDb

Partial Public Class GraficosVentasEmpleados

	Private Sub VentasGlobalesXEmpleados()
		Dim sql As String = ""
		' The table is emptied before Fill so dt starts empty, and Update later inserts only the
		' rows built here.
		ConexionBD.GrabacionBD("DELETE FROM TmpGraficosVentasEmpleados")

		Dim dt As New DataTable
		Dim dbadpt As New OleDbDataAdapter("SELECT * FROM TmpGraficosVentasEmpleados", cad_con)
		Dim cb As New OleDbCommandBuilder(dbadpt)

		' Passing True makes the generated INSERT parameters take the column names; Update needs
		' this command because every row it sends is in the Added state.
		dbadpt.InsertCommand = cb.GetInsertCommand(True)    ' Crea el objeto de inserción y lo asigna al adaptador de datos
		dbadpt.Fill(dt)

		Dim drp As DataRow
		Dim drv As DataRow
		Dim drg As DataRow
		Dim drc As DataRow
		If esMigracion Then
			Dim ArchivoSumas As String = "ProduccionSumas.mdb"
			' The migration totals come only from this file in the Datos folder under the startup
			' path; if it is missing, only the main database is read.
			If System.IO.File.Exists(Application.StartupPath & "\Datos\" & ArchivoSumas) = True Then    'Existe el archivo
				Dim CadenaConexionSum As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Datos\" & ArchivoSumas & ";Jet OLEDB:Database Password=<password>"
				Dim cnSum As New OleDbConnection(CadenaConexionSum)
				If cnSum.State = ConnectionState.Closed Then
					cnSum.Open()
				End If
				' Every migration query below runs through this wrapper on the open cnSum
				' connection, and none of them runs through ConexionBD.
				Dim conSum As New Utilidades.ConexionBD(cnSum)

				' A cfiltro of zero or less leaves out the category condition, so operators of all
				' categories count.
				Dim sqls As String = "SELECT Componentes.Cod_cliente, Componentes.NomComercial, Sum(Componentes.Produccion) as Totalizador FROM T_psc AS Componentes, operarios WHERE Componentes.Operario=Operarios.cod AND Componentes.Mes=" & mes
				If cfiltro > 0 Then
					sqls = sqls & " AND Operarios.cat=" & cfiltro
				End If
				sqls &= " GROUP BY Componentes.Cod_cliente, Componentes.NomComercial"
				Dim rtvSum As DataTableReader = conSum.ConsultaBD_DataTableReader(sqls)
				While rtvSum.Read
					drp = dt.NewRow()
					' Formats with NumDecimales places, a leading zero, a minus sign for negatives (the
					' number column reads no parentheses back) and digit grouping, e.g. 1234.5 with
					' 2 decimals gives "1,234.50" and -5 gives "-5.00".
					drp("Produccion") = FormatNumber(rtvSum("Totalizador"), NumDecimales, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.True)
					drp("NombreEmpleado") = rtvSum("NomComercial")
					drp("NombreCliente") = ObtenerNombreCliente(CStr(rtvSum("Cod_cliente")))
					dt.Rows.Add(drp)
				End While
				If control_completo Then
					sqls = "SELECT Visitas.Cod_cliente, Visitas.NomComercial, Sum(Visitas.IVENTAS) AS Totalizador FROM T_psc AS Visitas, operarios WHERE Visitas.Operario=Operarios.cod AND Visitas.Mes=" & mes
					If cfiltro > 0 Then
						sqls = sqls & " AND Operarios.cat = " & cfiltro
					End If
					sqls &= " GROUP BY Visitas.Cod_cliente, Visitas.NomComercial"

					Dim rtvVen As DataTableReader = conSum.ConsultaBD_DataTableReader(sqls)
					While rtvVen.Read
						drv = dt.NewRow()
						drv("Produccion") = FormatNumber(rtvVen("Totalizador"), NumDecimales, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.True)
						drv("NombreEmpleado") = rtvVen("NomComercial")
						drv("NombreCliente") = ObtenerNombreCliente(CStr(rtvVen("Cod_cliente")))
						dt.Rows.Add(drv)
					End While
				End If
				' Expenses are the C_GastosProp rows with Cod=1. They join on Visitas.Cod, while
				' the query at 78 joins on Visitas.Nro.
				sqls = "SELECT Visitas.Cod_cliente, Visitas.NomComercial, Sum(C_GastosProp.Valor) AS Totalizador FROM C_GastosProp, T_psc AS Visitas, operarios WHERE C_GastosProp.Cod=1 AND C_GastosProp.Visita=Visitas.Cod AND Visitas.Operario=Operarios.cod AND Visitas.Mes=" & mes
				If cfiltro > 0 Then
					sqls = sqls & " AND (Operarios.cat=" & cfiltro & ")"
				End If
				sqls &= " GROUP BY Visitas.Cod_cliente, Visitas.NomComercial"

				Dim rtvDesp As DataTableReader = conSum.ConsultaBD_DataTableReader(sqls)
				While rtvDesp.Read
					drg = dt.NewRow()
					' The unary minus turns the formatted text back into a number and negates it,
					' so expense rows are stored as negative values.
					drg("Produccion") = -FormatNumber(rtvDesp("Totalizador"), NumDecimales, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.True)
					drg("NombreEmpleado") = rtvDesp("NomComercial")
					drg("NombreCliente") = ObtenerNombreCliente(CStr(rtvDesp("Cod_cliente")))
					dt.Rows.Add(drg)
				End While

				sqls = "SELECT Visitas.Cod_cliente, Visitas.NomComercial, SUM(CDS.Valor) as Totalizador FROM T_psc AS Visitas, DatosOperaciones as CDS, operarios " & _
				"WHERE Visitas.Nro=CDS.Visita and CPg_MTot=1 AND Visitas.Operario=Operarios.cod AND Visitas.Mes=" & mes

				If cfiltro > 0 Then
					sqls = sqls & " AND Operarios.cat=" & cfiltro
				End If
				sqls &= " GROUP BY Visitas.Cod_cliente, Visitas.NomComercial"

				Dim rtvCom As DataTableReader = conSum.ConsultaBD_DataTableReader(sqls)
				While rtvCom.Read
					drc = dt.NewRow()
					drc("Produccion") = FormatNumber(rtvCom("Totalizador"), NumDecimales, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.True)
					drc("NombreEmpleado") = rtvCom("NomComercial")
					drc("NombreCliente") = ObtenerNombreCliente(CStr(rtvCom("Cod_cliente")))
					dt.Rows.Add(drc)
				End While
				' cnSum is closed only on this path, after all four migration readers have been
				' consumed.
				cnSum.Close()
			End If
		End If
		' These main-database queries run whether or not the migration block ran, and their rows
		' are appended after any migration rows.
		sql = "SELECT Componentes.Cod_cliente, Componentes.NomComercial, Sum(Componentes.Produccion) as Totalizador FROM T_psc AS Componentes, operarios WHERE Componentes.Operario=Operarios.cod AND Componentes.Mes=" & mes
		If cfiltro > 0 Then
			sql = sql & " AND Operarios.cat=" & cfiltro
		End If
		sql &= " GROUP BY Componentes.Cod_cliente, Componentes.NomComercial"
		Dim rtv As DataTableReader = ConexionBD.ConsultaBD_DataTableReader(sql)
		While rtv.Read
			drp = dt.NewRow()
			drp("Produccion") = FormatNumber(rtv("Totalizador"), NumDecimales, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.True)
			drp("NombreEmpleado") = rtv("NomComercial")
			drp("NombreCliente") = ObtenerNombreCliente(CStr(rtv("Cod_cliente")))
			dt.Rows.Add(drp)
		End While

		' Sales totals are added only when control_completo is set.
		If control_completo Then
			sql = "SELECT Visitas.Cod_cliente, Visitas.NomComercial, Sum(Visitas.IVENTAS) AS Totalizador FROM T_psc AS Visitas, operarios WHERE Visitas.Operario=Operarios.cod AND Visitas.Mes=" & mes
			If cfiltro > 0 Then
				sql = sql & " AND Operarios.cat = " & cfiltro
			End If
			sql &= " GROUP BY Visitas.Cod_cliente, Visitas.NomComercial"
			Dim rtv_ven As DataTableReader = ConexionBD.ConsultaBD_DataTableReader(sql)
			While rtv_ven.Read
				drv = dt.NewRow()
				drv("Produccion") = FormatNumber(rtv_ven("Totalizador"), NumDecimales, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.True)
				drv("NombreEmpleado") = rtv_ven("NomComercial")
				drv("NombreCliente") = ObtenerNombreCliente(CStr(rtv_ven("Cod_cliente")))
				dt.Rows.Add(drv)
			End While
		End If
		sql = "SELECT Visitas.Cod_cliente, Visitas.NomComercial, Sum(C_GastosProp.Valor) AS Totalizador FROM C_GastosProp, T_psc AS Visitas, operarios WHERE C_GastosProp.Cod=1 AND C_GastosProp.Visita=Visitas.Cod AND Visitas.Operario=Operarios.cod AND Visitas.Mes=" & mes
		If cfiltro > 0 Then
			sql = sql & " AND (Operarios.cat=" & cfiltro & ")"
		End If
		sql &= " GROUP BY Visitas.Cod_cliente, Visitas.NomComercial"
		Dim rtv_Desp As DataTableReader = ConexionBD.ConsultaBD_DataTableReader(sql)
		While rtv_Desp.Read
			drg = dt.NewRow()
			' As at 72, expense totals are negated, e.g. a total of 150 with 2 decimals is stored
			' as -150.
			drg("Produccion") = -FormatNumber(rtv_Desp("Totalizador"), NumDecimales, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.True)
			drg("NombreEmpleado") = rtv_Desp("NomComercial")
			drg("NombreCliente") = ObtenerNombreCliente(CStr(rtv_Desp("Cod_cliente")))
			dt.Rows.Add(drg)
		End While

		' CPg_MTot carries no table prefix, so the database decides which joined table supplies
		' it.
		sql = "SELECT Visitas.Cod_cliente, Visitas.NomComercial, SUM(CDS.Valor) as Totalizador FROM T_psc AS Visitas, DatosOperaciones as CDS, operarios " & _
		"WHERE Visitas.Nro=CDS.Visita and CPg_MTot=1 AND Visitas.Operario=Operarios.cod AND Visitas.Mes=" & mes

		If cfiltro > 0 Then
			sql = sql & " AND Operarios.cat=" & cfiltro
		End If
		sql &= " GROUP BY Visitas.Cod_cliente, Visitas.NomComercial"

		Dim rtv_Com As DataTableReader = ConexionBD.ConsultaBD_DataTableReader(sql)
		While rtv_Com.Read
			drc = dt.NewRow()
			drc("Produccion") = FormatNumber(rtv_Com("Totalizador"), NumDecimales, Microsoft.VisualBasic.TriState.True, Microsoft.VisualBasic.TriState.False, Microsoft.VisualBasic.TriState.True)
			drc("NombreEmpleado") = rtv_Com("NomComercial")
			drc("NombreCliente") = ObtenerNombreCliente(CStr(rtv_Com("Cod_cliente")))
			dt.Rows.Add(drc)
		End While

		' This single call inserts every row collected from both sources. It must run before the
		' header UPDATEs below, which only change rows that already exist.
		dbadpt.Update(dt)   ' Actualiza la tabla de datos
		' There is no WHERE clause, so every row gets the same name and date range. The dates are
		' written month first, as Jet reads a #date# whatever the culture.
		ConexionBD.GrabacionBD("UPDATE TmpGraficosVentasEmpleados SET NombreComercial=" & TextoSQL(emp1 & "") & ",FechaDesde=#" & fechaInicio.ToString("MM\/dd\/yyyy") & "#,FechaHasta=#" & fechaFin.ToString("MM\/dd\/yyyy") & "#")
		' With a category filter the title reads "titulo - category name / mes"; without one it
		' reads "titulo - mes".
		If cfiltro > 0 Then
			ConexionBD.GrabacionBD("UPDATE TmpGraficosVentasEmpleados SET Titulo=" & TextoSQL(titulo & " - " & NombreCategoria(cfiltro) & " / " & mes))
		Else
			ConexionBD.GrabacionBD("UPDATE TmpGraficosVentasEmpleados SET Titulo=" & TextoSQL(titulo & " - " & mes))
		End If
	End Sub

	''' <summary>
	''' Wraps the value in single quotes and doubles any quote inside it, e.g. O'Brien becomes
	''' 'O''Brien'. Nothing is treated as an empty string, giving ''.
	''' </summary>
	Private Shared Function TextoSQL(ByVal valor As String) As String
		If valor Is Nothing Then valor = ""
		Return "'" & valor.Replace("'", "''") & "'"
	End Function

	''' <summary>The name of the customer with that code; "" when there is none.</summary>
	Private Function ObtenerNombreCliente(ByVal codigo As String) As String
		' Runs once for every row added, and each call opens its own connection through
		' ConsultarNombre.
		Return ConsultarNombre("SELECT Nombre FROM Clientes WHERE Codigo=?", codigo)
	End Function

	''' <summary>The name of the staff category; "" when there is none.</summary>
	Private Function NombreCategoria(ByVal cat As Integer) As String
		Return ConsultarNombre("SELECT Nombre FROM Categorias WHERE Codigo=?", cat)
	End Function

	''' <summary>
	''' Opens a fresh connection on DatGen.CadenaConexion for each lookup. The Using blocks close
	''' the connection and dispose of the command even if the query throws. OleDb binds the single ?
	''' by position, so valor must match the one placeholder in sql.
	''' </summary>
	Private Shared Function ConsultarNombre(ByVal sql As String, ByVal valor As Object) As String
		Using CnxNombre As New OleDbConnection(DatGen.CadenaConexion)
			Using CmdNombre As New OleDbCommand(sql, CnxNombre)
				CmdNombre.Parameters.AddWithValue("?", valor)
				CnxNombre.Open()
				' ExecuteScalar returns Nothing when no row matches and DBNull for a null column,
				' and Convert.ToString turns both into "".
				Return Convert.ToString(CmdNombre.ExecuteScalar())
			End Using
		End Using
	End Function
End Class
