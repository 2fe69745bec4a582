' Stand-in for Access through OLE DB, which Mono leaves unimplemented ("OleDb is not implemented").
' Only the members the project calls, handing on to Mono.Data.Sqlite, which does the real work on a
' SQLite file: the .mdb (or .ini) named by "Data Source=" is a SQLite database made from
' src/Datos/Graficos.sql. It is compiled into the Graficos assembly, where its names win over
' System.Data's; callers outside Graficos re-point a connection through its ConnectionString.
Imports System.Data.Common
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Sqlite As New SqliteConnection()
        Private cadena As String

        Shared Sub New()
            ' The Jet functions that the given SQL calls: Year() and Month().
            SqliteFunction.RegisterFunction(GetType(FuncionYear))
            SqliteFunction.RegisterFunction(GetType(FuncionMes))
        End Sub

        Public Sub New(ByVal cadenaConexion As String)
            ConnectionString = cadenaConexion
        End Sub

        Public Property ConnectionString As String
            Get
                Return cadena
            End Get
            Set(ByVal value As String)
                Dim claves As New DbConnectionStringBuilder With {.ConnectionString = value}
                ' As OLE DB does, a string that names no provider (an ODBC one, say) is refused.
                If Not claves.ContainsKey("Provider") Then
                    Throw New ArgumentException("An OLE DB Provider was not specified in the ConnectionString.")
                End If
                ' Like Access, a missing file is an error and not a new, empty database.
                Sqlite.ConnectionString = "Data Source=" & CStr(claves("Data Source")).Replace("\", "/") & ";FailIfMissing=True"
                cadena = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return Sqlite.State
            End Get
        End Property

        Public Sub Open()
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Sqlite.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Friend ReadOnly Sqlite As SqliteCommand

        Public Sub New(ByVal sql As String, ByVal conexion As OleDbConnection)
            ' SQLite keeps dates as ISO text, which compares in date order.
            sql = Regex.Replace(sql, "#([^#]*)#", Function(m) "'" & FechaJet(m.Groups(1).Value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'")
            Sqlite = New SqliteCommand(sql, conexion.Sqlite)
        End Sub

        Friend Sub New(ByVal comando As SqliteCommand)
            Sqlite = comando
        End Sub

        ''' <summary>
        ''' A #date# literal as Jet reads it, whatever the culture: month first, and day first only
        ''' where month first gives no date.
        ''' </summary>
        Private Shared Function FechaJet(ByVal texto As String) As Date
            Dim fecha As Date
            If Date.TryParse(texto, CultureInfo.InvariantCulture, DateTimeStyles.None, fecha) Then Return fecha
            Return Date.ParseExact(texto, "d/M/yyyy", CultureInfo.InvariantCulture)
        End Function

        Public ReadOnly Property Parameters As New OleDbParameterCollection(Me)

        Public Function ExecuteNonQuery() As Integer
            Return Sqlite.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return Sqlite.ExecuteScalar()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Sqlite.Dispose()
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Private ReadOnly comando As OleDbCommand

        Friend Sub New(ByVal comando As OleDbCommand)
            Me.comando = comando
        End Sub

        ''' <summary>
        ''' OLE DB binds the "?" of the SQL by position, whatever the name: a parameter with no name
        ''' is bound the same way by SQLite.
        ''' </summary>
        Public Sub AddWithValue(ByVal nombre As String, ByVal valor As Object)
            comando.Sqlite.Parameters.Add(New SqliteParameter With {.Value = valor})
        End Sub
    End Class

    Public Class OleDbDataAdapter
        ' Fill and Update open a closed connection for the call and close it after.
        Friend ReadOnly Sqlite As SqliteDataAdapter

        Public Sub New(ByVal sql As String, ByVal conexion As OleDbConnection)
            Sqlite = New SqliteDataAdapter(New OleDbCommand(sql, conexion).Sqlite)
        End Sub

        Public Sub New(ByVal sql As String, ByVal cadenaConexion As String)
            Me.New(sql, New OleDbConnection(cadenaConexion))
        End Sub

        Public WriteOnly Property InsertCommand As OleDbCommand
            Set(ByVal value As OleDbCommand)
                Sqlite.InsertCommand = value.Sqlite
            End Set
        End Property

        Public Function Fill(ByVal tabla As DataTable) As Integer
            Return Sqlite.Fill(tabla)
        End Function

        Public Function Update(ByVal tabla As DataTable) As Integer
            Return Sqlite.Update(tabla)
        End Function
    End Class

    Public Class OleDbCommandBuilder
        Private ReadOnly constructor As SqliteCommandBuilder

        Public Sub New(ByVal adaptador As OleDbDataAdapter)
            constructor = New SqliteCommandBuilder(adaptador.Sqlite)
        End Sub

        Public Function GetInsertCommand(ByVal useColumnsForParameterNames As Boolean) As OleDbCommand
            Return New OleDbCommand(constructor.GetInsertCommand(useColumnsForParameterNames))
        End Function
    End Class

    ''' <summary>year(fecha): the year of a date kept as ISO text.</summary>
    <SqliteFunction(Name:="year", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FuncionYear
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If IsDBNull(args(0)) Then Return args(0)
            Return Date.Parse(CStr(args(0)), CultureInfo.InvariantCulture).Year
        End Function
    End Class

    ''' <summary>Month(fecha): the month of a date kept as ISO text.</summary>
    <SqliteFunction(Name:="Month", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend Class FuncionMes
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If IsDBNull(args(0)) Then Return args(0)
            Return Date.Parse(CStr(args(0)), CultureInfo.InvariantCulture).Month
        End Function
    End Class

End Namespace
