Imports Utilidades
Imports System.IO
Partial Public Class GraficosVentasEmpleados
    ''' <summary>
    ''' Builds the comparison rows for two years, anyo1 and anyo2, in the one DataTable dt, and
    ''' writes them all with a single da.Update at the end. Each query runs once per year. It reads
    ''' first from the archive file, when esMigracion is set and the file exists, and then always
    ''' through TPVNET. Rows from the two sources are appended and never merged, so one name and
    ''' label can appear in several rows.
    ''' </summary>
    Private Sub VentasGlobalesXEmpleados_Comparacion()
        Dim sql As String = ""

        ' Runs through ConexionBD before da.Fill, so whatever this statement changes is already in
        ' place when dt is loaded; the row count it returns is not kept.
        ConexionBD.GrabacionBD(A.Textos.Texto(487))

        Dim reader As DataTableReader
        Dim dt As New DataTable
        ' The adapter is given the connection string cad_con rather than an open connection, so it
        ' works on a connection of its own, separate from the ones ConexionBD and TPVNET use.
        Dim da As New OleDb.OleDbDataAdapter(A.Textos.Texto(532), cad_con)
        Dim cb As New OleDb.OleDbCommandBuilder(da)
        ' da.Update uses this command for each row added to dt with Rows.Add; rows that Fill
        ' loaded are not inserted again.
        da.InsertCommand = cb.GetInsertCommand(A.Numeros.Numero(876))
        Dim Registros As Integer

        ' Besides returning the number of rows read, Fill gives dt the table's columns. NewRow
        ' needs them, because the rows below are filled by column name.
        Registros = da.Fill(dt)

        If esMigracion Then
            Dim rutaCC As String = A.Textos.Texto(577) 'RUTA DEL ARCHIVO
            ' With no such file under StartupPath, the archive part is skipped and only TPVNET is
            ' read.
            If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & A.Textos.Texto(592) & rutaCC) Then
                Dim conex1 As Utilidades.ConexionBD
                Dim Conn2 As OleDb.OleDbConnection
                Dim constrin As String = A.Textos.Texto(607) & System.Windows.Forms.Application.StartupPath & A.Textos.Texto(592) & rutaCC & A.Textos.Texto(700)
                Conn2 = New OleDb.OleDbConnection(constrin)
                ' Open is called only when State equals that value, so a connection in any other
                ' state is left as it is.
                If Conn2.State = A.Numeros.Numero(904) Then Conn2.Open()
                ' When Conn2 was opened above, ConexionBD leaves it open between queries, so every
                ' archive query below reuses it until the Close after the last one.
                conex1 = New ConexionBD(Conn2)

                ' Every query in this method is built the same way: a leading text, the year, a
                ' month clause with mes only when mes exceeds the given threshold, then a closing
                ' text. With mes above it, this one reads Texto(787) & anyo1 & Texto(9704) & mes &
                ' Texto(1608).
                sql = A.Textos.Texto(787) & anyo1
                If mes > A.Numeros.Numero(908) Then sql = sql & A.Textos.Texto(9704) & mes
                sql = sql & A.Textos.Texto(1608)
                reader = conex1.ConsultaBD_DataTableReader(sql)

                ' ConsultaBD_DataTableReader has already read the whole result into memory, so
                ' reader can be reassigned to the next query without closing anything.
                Do While reader.Read()
                    Dim dr As DataRow = dt.NewRow()
                    ' FormatNumber rounds to NumDecimales places and returns text, e.g. 12.3 with
                    ' 2 places gives "12.30"; that text is what is assigned to the column.
                    dr(A.Textos.Texto(1760)) = FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales)
                    dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
                    dr(A.Textos.Texto(1844)) = anyo1
                    ' The label column holds the plain year, or, when mes exceeds the threshold,
                    ' the period name followed by Texto(5412) and the year. Rows of both years
                    ' share one table and are told apart only by this label.
                    If mes > A.Numeros.Numero(924) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo1
                    dt.Rows.Add(dr)
                Loop

                ' The same query for anyo2; its rows come after those of anyo1 in dt.
                sql = A.Textos.Texto(787) & anyo2
                If mes > A.Numeros.Numero(928) Then sql = sql & A.Textos.Texto(9704) & mes
                sql = sql & A.Textos.Texto(1608)
                reader = conex1.ConsultaBD_DataTableReader(sql)

                Do While reader.Read()
                    Dim dr As DataRow = dt.NewRow()
                    dr(A.Textos.Texto(1760)) = FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales)
                    dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
                    dr(A.Textos.Texto(1844)) = anyo2
                    If mes > A.Numeros.Numero(944) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo2
                    dt.Rows.Add(dr)
                Loop

                ' These two queries, built from Texto(1878), Texto(2994) and Texto(3103), run only
                ' when control_completo is True, both here and again for TPVNET below.
                If control_completo Then
                    sql = A.Textos.Texto(1878) & anyo1
                    If mes > A.Numeros.Numero(948) Then sql = sql & A.Textos.Texto(2994) & mes
                    sql = sql & A.Textos.Texto(3103)
                    reader = conex1.ConsultaBD_DataTableReader(sql)
                    Do While reader.Read()
                        Dim dr As DataRow = dt.NewRow()
                        dr(A.Textos.Texto(1760)) = FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales)
                        dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
                        dr(A.Textos.Texto(1844)) = anyo1
                        If mes > A.Numeros.Numero(964) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo1
                        dt.Rows.Add(dr)
                    Loop

                    sql = A.Textos.Texto(1878) & anyo2
                    If mes > A.Numeros.Numero(968) Then sql = sql & A.Textos.Texto(2994) & mes
                    sql = sql & A.Textos.Texto(3103)
                    reader = conex1.ConsultaBD_DataTableReader(sql)
                    Do While reader.Read()
                        Dim dr As DataRow = dt.NewRow()
                        dr(A.Textos.Texto(1760)) = FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales)
                        dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
                        dr(A.Textos.Texto(1844)) = anyo2
                        If mes > A.Numeros.Numero(984) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo2
                        dt.Rows.Add(dr)
                    Loop
                End If

                '***************************************
                'DEVOLUCIONES

                sql = A.Textos.Texto(3279) & anyo1
                ' Unlike the other blocks, this one uses Texto(3981) as its month clause and
                ' Texto(4062) as its closing text.
                If mes > A.Numeros.Numero(988) Then sql = sql & A.Textos.Texto(3981) & mes
                sql = sql & A.Textos.Texto(4062)
                reader = conex1.ConsultaBD_DataTableReader(sql)

                Do While reader.Read()
                    Dim dr As DataRow = dt.NewRow()
                    ' The unary minus turns the formatted text back into a number and flips its
                    ' sign, so these totals are stored negative: "12.30" becomes -12.3.
                    dr(A.Textos.Texto(1760)) = (-FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales))
                    dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
                    dr(A.Textos.Texto(1844)) = anyo1
                    If mes > A.Numeros.Numero(1004) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo1
                    dt.Rows.Add(dr)
                Loop


                sql = A.Textos.Texto(3279) & anyo2
                If mes > A.Numeros.Numero(1008) Then sql = sql & A.Textos.Texto(3981) & mes
                sql = sql & A.Textos.Texto(4062)
                reader = conex1.ConsultaBD_DataTableReader(sql)
                Do While reader.Read()
                    Dim dr As DataRow = dt.NewRow()
                    dr(A.Textos.Texto(1760)) = (-FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales))
                    dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
                    dr(A.Textos.Texto(1844)) = anyo2
                    If mes > A.Numeros.Numero(1024) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo2
                    dt.Rows.Add(dr)
                Loop

                '***************************************
                'CTAS INCOBRABLES

                sql = A.Textos.Texto(4208) & anyo1
                If mes > A.Numeros.Numero(1028) Then sql = sql & A.Textos.Texto(9704) & mes
                sql = sql & A.Textos.Texto(4994)
                reader = conex1.ConsultaBD_DataTableReader(sql)
                Do While reader.Read()
                    Dim dr As DataRow = dt.NewRow()
                    ' These totals keep their sign, unlike the block above.
                    dr(A.Textos.Texto(1760)) = FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales)
                    dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
                    dr(A.Textos.Texto(1844)) = anyo1
                    If mes > A.Numeros.Numero(1044) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo1
                    dt.Rows.Add(dr)
                Loop

                sql = A.Textos.Texto(4208) & anyo2
                If mes > A.Numeros.Numero(1048) Then sql = sql & A.Textos.Texto(9704) & mes
                sql = sql & A.Textos.Texto(4994)
                reader = conex1.ConsultaBD_DataTableReader(sql)
                Do While reader.Read()
                    Dim dr As DataRow = dt.NewRow()
                    dr(A.Textos.Texto(1760)) = FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales)
                    dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
                    dr(A.Textos.Texto(1844)) = anyo2
                    If mes > A.Numeros.Numero(1064) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo2
                    dt.Rows.Add(dr)
                Loop

                ' Closed only after the last archive query, since conex1 reads every archive block
                ' through this connection.
                Conn2.Close()
            End If
        End If

        '---------------------------------
        'sin licencia

        sql = A.Textos.Texto(787) & anyo1
        If mes > A.Numeros.Numero(1068) Then sql = sql & A.Textos.Texto(9704) & mes
        sql = sql & A.Textos.Texto(1608)

        ' Runs whether or not the archive was read; these rows are added to dt after any archive
        ' rows.
        reader = TPVNET.ConsultaBD_DataTableReader(sql)
        Do While reader.Read()
            Dim dr As DataRow = dt.NewRow()
            dr(A.Textos.Texto(1760)) = FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales)
            dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
            dr(A.Textos.Texto(1844)) = anyo1
            If mes > A.Numeros.Numero(1084) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo1

            dt.Rows.Add(dr)
        Loop

        sql = A.Textos.Texto(787) & anyo2
        If mes > A.Numeros.Numero(1088) Then sql = sql & A.Textos.Texto(9704) & mes
        sql = sql & A.Textos.Texto(1608)

        reader = TPVNET.ConsultaBD_DataTableReader(sql)
        Do While reader.Read()
            Dim dr As DataRow = dt.NewRow()
            dr(A.Textos.Texto(1760)) = FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales)
            dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
            dr(A.Textos.Texto(1844)) = anyo2
            If mes > A.Numeros.Numero(1104) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo2

            dt.Rows.Add(dr)
        Loop


        ' The same control_completo condition as in the archive part, so either both sources add
        ' these rows or neither does.
        If control_completo Then
            sql = A.Textos.Texto(1878) & anyo1
            If mes > A.Numeros.Numero(1108) Then sql = sql & A.Textos.Texto(2994) & mes
            sql = sql & A.Textos.Texto(3103)

            reader = TPVNET.ConsultaBD_DataTableReader(sql)
            Do While reader.Read()
                Dim dr As DataRow = dt.NewRow()
                dr(A.Textos.Texto(1760)) = FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales)
                dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
                dr(A.Textos.Texto(1844)) = anyo1
                If mes > A.Numeros.Numero(1124) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo1
                dt.Rows.Add(dr)
            Loop

            sql = A.Textos.Texto(1878) & anyo2
            If mes > A.Numeros.Numero(1128) Then sql = sql & A.Textos.Texto(2994) & mes
            sql = sql & A.Textos.Texto(3103)

            reader = TPVNET.ConsultaBD_DataTableReader(sql)
            Do While reader.Read()
                Dim dr As DataRow = dt.NewRow()
                dr(A.Textos.Texto(1760)) = FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales)
                dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
                dr(A.Textos.Texto(1844)) = anyo2
                If mes > A.Numeros.Numero(1144) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo2
                dt.Rows.Add(dr)
            Loop
        End If



        '***************************************
        'DEVOLUCIONES

        sql = A.Textos.Texto(3279) & anyo1
        If mes > A.Numeros.Numero(1148) Then sql = sql & A.Textos.Texto(3981) & mes
        sql = sql & A.Textos.Texto(4062)

        reader = TPVNET.ConsultaBD_DataTableReader(sql)

        Do While reader.Read()
            Dim dr As DataRow = dt.NewRow()
            ' Negated as in the archive part, so these totals are stored negative here too.
            dr(A.Textos.Texto(1760)) = (-FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales))
            dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
            dr(A.Textos.Texto(1844)) = anyo1
            If mes > A.Numeros.Numero(1164) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo1

            dt.Rows.Add(dr)
        Loop

        sql = A.Textos.Texto(3279) & anyo2
        If mes > A.Numeros.Numero(1168) Then sql = sql & A.Textos.Texto(3981) & mes
        sql = sql & A.Textos.Texto(4062)

        reader = TPVNET.ConsultaBD_DataTableReader(sql)

        Do While reader.Read()
            Dim dr As DataRow = dt.NewRow()
            dr(A.Textos.Texto(1760)) = (-FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales))
            dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
            dr(A.Textos.Texto(1844)) = anyo2
            If mes > A.Numeros.Numero(1184) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo2

            dt.Rows.Add(dr)
        Loop

        '***************************************
        'CTAS INCOBRABLES

        sql = A.Textos.Texto(4208) & anyo1
        If mes > A.Numeros.Numero(1188) Then sql = sql & A.Textos.Texto(9704) & mes
        sql = sql & A.Textos.Texto(4994)
        reader = TPVNET.ConsultaBD_DataTableReader(sql)

        Do While reader.Read()
            Dim dr As DataRow = dt.NewRow()
            ' Kept positive, as in the archive part.
            dr(A.Textos.Texto(1760)) = FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales)
            dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
            dr(A.Textos.Texto(1844)) = anyo1
            If mes > A.Numeros.Numero(1204) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo1
            dt.Rows.Add(dr)
        Loop

        sql = A.Textos.Texto(4208) & anyo2
        If mes > A.Numeros.Numero(1208) Then sql = sql & A.Textos.Texto(9704) & mes
        sql = sql & A.Textos.Texto(4994)
        reader = TPVNET.ConsultaBD_DataTableReader(sql)

        Do While reader.Read()
            Dim dr As DataRow = dt.NewRow()
            dr(A.Textos.Texto(1760)) = FormatNumber(reader(A.Textos.Texto(1779)), NumDecimales)
            dr(A.Textos.Texto(1802)) = reader(A.Textos.Texto(1815))
            dr(A.Textos.Texto(1844)) = anyo2
            If mes > A.Numeros.Numero(1224) Then dr(A.Textos.Texto(1844)) = NombrePeriodo(mes) & A.Textos.Texto(5412) & anyo2
            dt.Rows.Add(dr)
        Loop

        'FIN SIN LICENCIA


        Dim registrosBD As Integer = da.Update(dt)

        ' Runs after da.Update, so any rows it touches include the ones just inserted. emp1 and
        ' both dates are joined into the text as they are. ToShortDateString writes each date in
        ' the current culture's short date pattern, so the same dates give different text on
        ' machines with different regional settings.
        Dim registrosFechas As Integer = ConexionBD.GrabacionBD(A.Textos.Texto(5152) & emp1 & A.Textos.Texto(5213) & fechaInicio.ToShortDateString & A.Textos.Texto(5278) & fechaFin.ToShortDateString & A.Textos.Texto(5343))
        ' Also runs after Update; titulo goes into the statement text as it is.
        Dim REG_TPVNet2 As Integer = ConexionBD.GrabacionBD(A.Textos.Texto(5346) & titulo & A.Textos.Texto(9617))

    End Sub

    ''' <summary>The name of period n, a month.</summary>
    Private Function NombrePeriodo(ByVal n As Integer) As String
        Return DatGen.NombreMes(n)
    End Function

End Class
