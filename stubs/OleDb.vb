' Stand-in for the Jet OLE DB provider, which Mono does not implement and this machine does not
' have. It holds only what the tester's pages call, and hands the work on to SQLite: Open loads
' the SQL script that the connection string's Data Source names (relative to the application's
' folder) into an in-memory database, and the page's own SQL then runs on it.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String
        Friend Database As SqliteConnection

        Public Sub Open()
            Dim settings As New Common.DbConnectionStringBuilder
            settings.ConnectionString = ConnectionString
            Dim script As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, CStr(settings("Data Source")))
            Database = New SqliteConnection("Data Source=:memory:")
            Database.Open()
            Using load As New SqliteCommand(IO.File.ReadAllText(script), Database)
                load.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            Database.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Friend ReadOnly Sql As String
        Friend ReadOnly Connection As OleDbConnection

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            Me.Sql = sql
            Me.Connection = connection
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly command As OleDbCommand

        Public Sub New(ByVal command As OleDbCommand)
            Me.command = command
        End Sub

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Using adapter As New SqliteDataAdapter(command.Sql, command.Connection.Database)
                Return adapter.Fill(dataSet)
            End Using
        End Function
    End Class

End Namespace
