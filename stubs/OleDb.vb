' Stand-in for the Jet OLE DB provider, which does not run here: just the OleDb members that the form calls,
' handing the work on to SQLite. The connection string's Data Source names the database file; its Provider is
' dropped. The SQL runs as it stands, with the parameters bound to its ? marks in order, as OLE DB binds them.
Imports Microsoft.Data.Sqlite
Imports SQLitePCL

Namespace Global.System.Data.OleDb

  Public Class OleDbConnection
    Friend Sqlite As SqliteConnection

    Public Sub New()
    End Sub

    Public Sub New(ByVal connectionString As String)
      Dim settings As New Common.DbConnectionStringBuilder With {.ConnectionString = connectionString}
      settings.Remove("Provider")
      settings("Data Source") = IO.Path.GetFullPath(settings("Data Source"))
      Sqlite = New SqliteConnection(settings.ConnectionString)
    End Sub

    Public Sub Open()
      Sqlite.Open()
    End Sub

    Public Sub Close()
      Sqlite.Close()
    End Sub
  End Class

  Public Class OleDbParameterCollection
    Inherits List(Of Object)

    Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
      Add(value)
    End Sub
  End Class

  Public Class OleDbCommand
    Private ReadOnly CommandText As String
    Private ReadOnly Connection As OleDbConnection
    Public ReadOnly Parameters As New OleDbParameterCollection

    Public Sub New()
    End Sub

    Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
      Me.CommandText = commandText
      Me.Connection = connection
    End Sub

    Public Function ExecuteReader() As OleDbDataReader
      Dim db = Connection.Sqlite.Handle
      Dim statement As sqlite3_stmt = Nothing
      SqliteException.ThrowExceptionForRC(raw.sqlite3_prepare_v2(db, CommandText, statement), db)
      For i = 0 To Parameters.Count - 1
        ' Every parameter is bound as text through ToString, whereas OleDbCommand passes each
        ' value with its own type.
        SqliteException.ThrowExceptionForRC(raw.sqlite3_bind_text(statement, i + 1, Parameters(i).ToString()), db)
      Next
      Return New OleDbDataReader(statement, db)
    End Function
  End Class

  Public Class OleDbDataReader
    Private ReadOnly Statement As sqlite3_stmt
    Private ReadOnly Db As sqlite3
    Private FirstRowUnread As Boolean
    Public ReadOnly HasRows As Boolean

    Friend Sub New(ByVal statement As sqlite3_stmt, ByVal db As sqlite3)
      Me.Statement = statement
      Me.Db = db
      HasRows = StepRow()
      FirstRowUnread = HasRows
    End Sub

    Private Function StepRow() As Boolean
      Dim rc = raw.sqlite3_step(Statement)
      SqliteException.ThrowExceptionForRC(rc, Db)
      Return rc = raw.SQLITE_ROW
    End Function

    Public Function Read() As Boolean
      If FirstRowUnread Then
        FirstRowUnread = False
        Return True
      End If
      Return HasRows AndAlso StepRow()
    End Function

    Default Public ReadOnly Property Item(ByVal ordinal As Integer) As Object
      Get
        Select Case raw.sqlite3_column_type(Statement, ordinal)
          Case raw.SQLITE_INTEGER : Return raw.sqlite3_column_int64(Statement, ordinal)
          Case raw.SQLITE_FLOAT : Return raw.sqlite3_column_double(Statement, ordinal)
          Case raw.SQLITE_NULL : Return DBNull.Value
        End Select
        Return raw.sqlite3_column_text(Statement, ordinal).utf8_to_string()
      End Get
    End Property

    Public Sub Close()
      Statement.Dispose()
    End Sub
  End Class

End Namespace
