' Stand-in for the Oracle client (ODP.NET, Oracle.DataAccess.Client): no Oracle server or client can
' be had here, so these classes hand the work to SQLite through Mono.Data.Sqlite. Only the members the
' program calls are here. The connection string keeps the Oracle shape
' (User Id=..;Password=..;Data Source=..), and Data Source is the SQLite database file.
' The Oracle SQL is turned into SQLite at run time by OracleDialect (OracleDialect.vb).

Imports System.Globalization
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Oracle.DataAccess.Client

    Public Enum OracleDbType
        Varchar2
        Int32
        [Decimal]
    End Enum

    Public Class OracleConnection
        Implements IDisposable

        Friend Db As SqliteConnection

        Public Property ConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(connStr As String)
            ConnectionString = connStr
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If Db Is Nothing Then Return ConnectionState.Closed
                Return Db.State
            End Get
        End Property

        ''' <summary>Opens the SQLite file named by Data Source; a missing file throws (no empty database is made).</summary>
        Public Sub Open()
            Dim path As String = ""
            For Each part As String In ConnectionString.Split(";"c)
                Dim kv() As String = part.Split(New Char() {"="c}, 2)
                If kv.Length = 2 AndAlso kv(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then path = kv(1).Trim()
            Next
            If Not File.Exists(path) Then Throw New FileNotFoundException("データベースファイルがありません: " & path, path)
            ' Journal Mode=WAL: a reader never blocks a writer on another connection (Mono.Data.Sqlite runs
            ' PRAGMA journal_mode on every open, DELETE unless told). Default Timeout: a statement that
            ' finds the database busy (another writer) is retried for up to 10 s.
            Db = New SqliteConnection("Data Source=" & path & ";Journal Mode=WAL;Default Timeout=10")
            Db.Open()
        End Sub

        Public Sub Close()
            If Db IsNot Nothing Then Db.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Db IsNot Nothing Then Db.Dispose()
            Db = Nothing
        End Sub
    End Class

    Public Class OracleParameter
        Public Property ParameterName As String
        Public Property Value As Object

        Public Overrides Function ToString() As String
            Return ParameterName
        End Function
    End Class

    Public Class OracleParameterCollection
        Friend ReadOnly List As New List(Of OracleParameter)

        Public Function Add(name As String, type As OracleDbType, value As Object, direction As ParameterDirection) As OracleParameter
            Dim p As New OracleParameter With {.ParameterName = name, .Value = value}
            List.Add(p)
            Return p
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(i As Integer) As OracleParameter
            Get
                Return List(i)
            End Get
        End Property
    End Class

    Public Class OracleCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property Connection As OracleConnection
        ''' <summary>SQLite binds :NAME placeholders by name in any case.</summary>
        Public Property BindByName As Boolean
        ''' <summary>Kept for the callers; SQLite has no fetch buffer.</summary>
        Public Property FetchSize As Long
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(sql As String)
            CommandText = sql
        End Sub

        Private Function NewSqliteCommand() As SqliteCommand
            Dim cmd As New SqliteCommand(OracleDialect.ToSqlite(CommandText), Connection.Db)
            For Each p As OracleParameter In Parameters.List
                cmd.Parameters.Add(New SqliteParameter(":" & p.ParameterName.TrimStart(":"c), p.Value))
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = NewSqliteCommand()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>Reads the whole result at once, so the SQLite statement is gone before this returns.</summary>
        Public Function ExecuteReader() As OracleDataReader
            Dim table As New DataTable
            Fill(table)
            Return New OracleDataReader(table)
        End Function

        ''' <summary>
        ''' Adds the result rows to table, into its columns of the same name (adding those it lacks).
        ''' As with Oracle NUMBER, every number comes back as Decimal: a result column is Decimal when
        ''' all its non-null values are numbers, else String.
        ''' </summary>
        Friend Function Fill(table As DataTable) As Integer
            Dim rows As New List(Of Object())
            Dim columns As New List(Of DataColumn)
            Using cmd As SqliteCommand = NewSqliteCommand(), r As SqliteDataReader = cmd.ExecuteReader()
                While r.Read()
                    Dim v(r.FieldCount - 1) As Object
                    r.GetValues(v)
                    rows.Add(v)
                End While
                For i As Integer = 0 To r.FieldCount - 1
                    Dim hasNumber As Boolean = False
                    Dim hasText As Boolean = False
                    For Each v As Object() In rows
                        If IsNumber(v(i)) Then
                            hasNumber = True
                        ElseIf v(i) IsNot DBNull.Value Then
                            hasText = True
                        End If
                    Next
                    ' A column with no values at all takes its declared type (SQLite's text affinity rule).
                    If Not hasNumber AndAlso Not hasText Then
                        Dim declared As String = UCase(r.GetDataTypeName(i))
                        hasText = declared.Contains("CHAR") OrElse declared.Contains("CLOB") OrElse declared.Contains("TEXT")
                    End If
                    For Each v As Object() In rows
                        If v(i) Is DBNull.Value Then
                        ElseIf hasText Then
                            v(i) = Convert.ToString(v(i), CultureInfo.InvariantCulture)
                        Else
                            v(i) = CDec(v(i))
                        End If
                    Next
                    Dim column As DataColumn = table.Columns(r.GetName(i))
                    If column Is Nothing Then column = table.Columns.Add(r.GetName(i), If(hasText, GetType(String), GetType(Decimal)))
                    columns.Add(column)
                Next
            End Using
            For Each v As Object() In rows
                Dim row As DataRow = table.NewRow()
                For i As Integer = 0 To v.Length - 1
                    row(columns(i)) = v(i)
                Next
                table.Rows.Add(row)
            Next
            Return rows.Count
        End Function

        Private Shared Function IsNumber(v As Object) As Boolean
            Dim code As TypeCode = Type.GetTypeCode(v.GetType())
            Return code >= TypeCode.SByte AndAlso code <= TypeCode.Decimal
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A reader over a result already read into memory: it holds no statement and no lock.</summary>
    Public Class OracleDataReader
        Private ReadOnly mTable As DataTable
        Private mRow As Integer = -1

        Friend Sub New(table As DataTable)
            mTable = table
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return mTable.Rows.Count > 0
            End Get
        End Property

        Public Function Read() As Boolean
            mRow += 1
            Return mRow < mTable.Rows.Count
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return mTable.Rows(mRow)(name)
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Object
            Get
                Return mTable.Rows(mRow)(index)
            End Get
        End Property

        Public Sub Close()
        End Sub
    End Class

    Public Class OracleDataAdapter
        Implements IDisposable

        Private ReadOnly mCmd As OracleCommand

        Public Sub New(cmd As OracleCommand)
            mCmd = cmd
        End Sub

        Public Function Fill(table As DataTable) As Integer
            Return mCmd.Fill(table)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Oracle.DataAccess.Types
End Namespace
