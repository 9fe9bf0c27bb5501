' Stand-in for System.Data.OleDb and the Jet provider, which Mono doesn't implement: the SQL is handed
' as given to the SQLite file that the connection string's Data Source names, through Mono.Data.Sqlite.
Imports System.IO
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb
    Public Class OleDbConnection
        Public Property ConnectionString As String = ""
        Friend Sqlite As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ''' <summary>Opens the Data Source file; like Jet, fails when it is missing.</summary>
        Public Sub Open()
            Dim source As String = ConnectionString.Split(";"c).Select(Function(part) part.Split({"="c}, 2)).
                First(Function(pair) pair(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase))(1).Trim()
            Sqlite = New SqliteConnection("Data Source=" & Path.GetFullPath(source) & ";FailIfMissing=True")
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly sql As String
        Private ReadOnly connection As OleDbConnection

        Public Sub New(sql As String, connection As OleDbConnection)
            Me.sql = sql
            Me.connection = connection
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(New SqliteCommand(sql, connection.Sqlite).ExecuteReader())
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly reader As SqliteDataReader

        Friend Sub New(reader As SqliteDataReader)
            Me.reader = reader
        End Sub

        Public Function Read() As Boolean
            Return reader.Read()
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return reader(name)
            End Get
        End Property

        Public Sub Close()
            reader.Close()
        End Sub
    End Class
End Namespace
