' Stand-in for System.Data.OleDb and the Jet engine, which do not run under Mono. It holds only the
' members that clsOleDb calls and hands the work to SQLite through Mono.Data.Sqlite. The data file is
' an SQLite database; the Jet database password is kept inside it, in the table MSysDbPasswd.
Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Private _sql As SqliteConnection
        Private _exclusive As Boolean

        Public Property ConnectionString As String = ""

        Public ReadOnly Property State As ConnectionState
            Get
                If _sql Is Nothing Then Return ConnectionState.Closed
                Return _sql.State
            End Get
        End Property

        Friend ReadOnly Property Sqlite As SqliteConnection
            Get
                Return _sql
            End Get
        End Property

        ''' <summary>
        ''' Opens "Data Source" (backslashes as path separators), which must exist, and refuses a
        ''' "Jet OLEDB:Database Password" other than the one the file keeps.
        ''' </summary>
        Public Sub Open()
            Dim csb As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim file As String = CStr(csb("Data Source")).Replace("\"c, Path.DirectorySeparatorChar)
            If Not IO.File.Exists(file) Then Throw New FileNotFoundException("Could not find file '" & file & "'.", file)
            Dim passwd As Object = ""
            csb.TryGetValue("Jet OLEDB:Database Password", passwd)
            Dim mode As Object = ""
            csb.TryGetValue("Mode", mode)
            _exclusive = String.Equals(CStr(mode), "Share Exclusive", StringComparison.OrdinalIgnoreCase)
            _sql = New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = file}.ConnectionString)
            _sql.Open()
            If Not CStr(passwd).Equals(KeptPasswd()) Then
                Close()
                Throw New Exception("Not a valid password.")
            End If
        End Sub

        Public Sub Close()
            If _sql IsNot Nothing Then _sql.Close()
        End Sub

        Public Sub Dispose()
            If _sql IsNot Nothing Then _sql.Dispose()
            _sql = Nothing
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(_sql.BeginTransaction())
        End Function

        Private Function KeptPasswd() As String
            Using cmd As New SqliteCommand("SELECT Passwd FROM MSysDbPasswd", _sql)
                Return CStr(cmd.ExecuteScalar())
            End Using
        End Function

        ''' <summary>
        ''' ALTER DATABASE PASSWORD [newPasswd] [oldPasswd]: fails unless the connection was opened with
        ''' "Mode=Share Exclusive" and oldPasswd is the current one.
        ''' </summary>
        Friend Sub AlterPasswd(ByVal newPasswd As String, ByVal oldPasswd As String)
            If Not _exclusive Then Throw New Exception("The database password cannot be changed on a database opened shared.")
            If Not oldPasswd.Equals(KeptPasswd()) Then Throw New Exception("Not a valid password.")
            Using cmd As New SqliteCommand("UPDATE MSysDbPasswd SET Passwd = @passwd", _sql)
                cmd.Parameters.AddWithValue("@passwd", newPasswd)
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class

    Public Class OleDbTransaction
        Friend ReadOnly Sqlite As SqliteTransaction

        Friend Sub New(ByVal trn As SqliteTransaction)
            Sqlite = trn
        End Sub

        Public Sub Commit()
            Sqlite.Commit()
        End Sub

        Public Sub Rollback()
            Sqlite.Rollback()
        End Sub
    End Class

    Public Class OleDbCommand
        Friend ReadOnly Sql As String
        Friend ReadOnly Connection As OleDbConnection
        Friend ReadOnly Transaction As OleDbTransaction

        Public Property CommandTimeout As Integer = 30

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection, ByVal transaction As OleDbTransaction)
            Me.Sql = sql
            Me.Connection = connection
            Me.Transaction = transaction
        End Sub

        Public Sub Dispose()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly _cmd As OleDbCommand

        Public Sub New(ByVal selectCommand As OleDbCommand)
            _cmd = selectCommand
        End Sub

        ''' <summary>
        ''' Runs any statement, and fills dataTable with the rows where there are any.
        ''' </summary>
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim alter As Match = Regex.Match(_cmd.Sql, "^\s*ALTER\s+DATABASE\s+PASSWORD\s+\[(.*)\]\s+\[(.*)\]\s*$", RegexOptions.IgnoreCase)
            If alter.Success Then
                _cmd.Connection.AlterPasswd(alter.Groups(1).Value, alter.Groups(2).Value)
                Return 0
            End If
            Using cmd As New SqliteCommand(_cmd.Sql, _cmd.Connection.Sqlite)
                cmd.CommandTimeout = _cmd.CommandTimeout
                If _cmd.Transaction IsNot Nothing Then cmd.Transaction = _cmd.Transaction.Sqlite
                Using adapter As New SqliteDataAdapter(cmd)
                    Return adapter.Fill(dataTable)
                End Using
            End Using
        End Function

        Public Sub Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Jet's NOW(): the current date and time. Mono.Data.Sqlite registers it by its attribute.
    ''' </summary>
    <SqliteFunction(Name:="NOW", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Friend Class NowFunction
        Inherits SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Return DateTime.Now
        End Function
    End Class

End Namespace
