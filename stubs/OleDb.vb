' Stand-in for the Access engine (System.Data.OleDb with the ACE provider), which Mono lacks. The
' file that "Data Source=" names is a SQLite database, and Mono.Data.Sqlite does the work. Only the
' members that the program calls are here.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Reads only Data Source from the connection string; the provider, password and other keys
    ''' are passed over. Open fails when the file is missing, as Access does.
    ''' </summary>
    Public Class OleDbConnection
        Friend ReadOnly Sqlite As SqliteConnection
        Public ReadOnly Property ConnectionString As String
        ' The file's path, with the backslashes that the callers build it with turned into "/".
        Public ReadOnly Property DataSource As String

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
            Dim claves As New DbConnectionStringBuilder() With {.ConnectionString = connectionString}
            DataSource = claves("Data Source").ToString().Replace("\", "/")
            Sqlite = New SqliteConnection(New SqliteConnectionStringBuilder() With {.DataSource = DataSource, .FailIfMissing = True}.ToString())
        End Sub

        Public ReadOnly Property Database As String
            Get
                Return Sqlite.Database
            End Get
        End Property

        Public Sub Open()
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Valores As New List(Of Object)

        ''' <summary>
        ''' The name is passed over: each ? takes the next value, by position.
        ''' </summary>
        Public Sub AddWithValue(ByVal nombre As String, ByVal valor As Object)
            Valores.Add(valor)
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable
        Private ReadOnly sql As String
        Private ReadOnly conexion As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal sql As String, ByVal conexion As OleDbConnection)
            Me.sql = sql
            Me.conexion = conexion
        End Sub

        ''' <summary>
        ''' Access's literal Yes becomes SQLite's 1; quoted text is left as it is.
        ''' </summary>
        Friend Function Preparar() As SqliteCommand
            Dim texto As String = Regex.Replace(sql, "'[^']*'|""[^""]*""|\bYes\b", Function(m) If(m.Value.ToLower() = "yes", "1", m.Value), RegexOptions.IgnoreCase)
            Dim comando As New SqliteCommand(texto, conexion.Sqlite)
            For Each valor As Object In Parameters.Valores
                comando.Parameters.AddWithValue(Nothing, valor)
            Next
            Return comando
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using comando As SqliteCommand = Preparar()
                Return comando.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' Reads every row and closes the statement before it returns: under SQLite an unfinished
        ''' statement would keep other connections from writing, which Access allows.
        ''' </summary>
        Public Function ExecuteReader() As OleDbDataReader
            Using comando As SqliteCommand = Preparar(), lector As SqliteDataReader = comando.ExecuteReader()
                Return New OleDbDataReader(lector)
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' Walks the rows that the command read. Columns are found by name in any letter case.
    ''' </summary>
    Public Class OleDbDataReader
        Implements IDisposable
        Private ReadOnly nombres As New List(Of String)
        Private ReadOnly filas As New List(Of Object())
        Private fila As Integer = -1

        Friend Sub New(ByVal lector As SqliteDataReader)
            For i As Integer = 0 To lector.FieldCount - 1
                nombres.Add(lector.GetName(i))
            Next
            While lector.Read()
                Dim valores(lector.FieldCount - 1) As Object
                lector.GetValues(valores)
                filas.Add(valores)
            End While
        End Sub

        Public Function Read() As Boolean
            fila += 1
            Return fila < filas.Count
        End Function

        Default Public ReadOnly Property Item(ByVal nombre As String) As Object
            Get
                Return GetValue(nombres.FindIndex(Function(n) String.Equals(n, nombre, StringComparison.OrdinalIgnoreCase)))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal indice As Integer) As Object
            Get
                Return GetValue(indice)
            End Get
        End Property

        Public Function GetValue(ByVal indice As Integer) As Object
            Return filas(fila)(indice)
        End Function

        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly comando As OleDbCommand

        Public Sub New(ByVal sql As String, ByVal conexion As OleDbConnection)
            comando = New OleDbCommand(sql, conexion)
        End Sub

        Public Function Fill(ByVal dataSet As DataSet, ByVal tabla As String) As Integer
            ' The command is disposed too: an unfinished statement would keep Close from closing.
            Using sqlite As SqliteCommand = comando.Preparar(), adaptador As New SqliteDataAdapter(sqlite)
                Return adaptador.Fill(dataSet, tabla)
            End Using
        End Function
    End Class
End Namespace
