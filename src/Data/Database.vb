Namespace Passwordstate

    ''' <summary>
    ''' Runs SQL on the SQLite database of the connection string "Database" in Web.config. The
    ''' parameters are given as name, value pairs.
    ''' </summary>
    Friend Class Database

        ''' <summary>
        ''' Each call opens its own connection. Table.Load copies every row into the DataTable
        ''' before Using disposes the command and connection, so the returned table stays readable
        ''' after the connection closes.
        ''' </summary>
        Public Shared Function Query(ByVal SQL As String, ByVal ParamArray Parameters() As Object) As DataTable
            Using Connection As New SqliteConnection(ConfigurationManager.ConnectionStrings("Database").ConnectionString), Command As SqliteCommand = Prepare(Connection, SQL, Parameters)
                Dim Table As New DataTable
                Table.Load(Command.ExecuteReader())
                Return Table
            End Using
        End Function

        ''' <summary>
        ''' The number of affected rows that ExecuteNonQuery gives is dropped, so a caller can't
        ''' tell whether the WHERE clause matched any row.
        ''' </summary>
        Public Shared Sub Execute(ByVal SQL As String, ByVal ParamArray Parameters() As Object)
            Using Connection As New SqliteConnection(ConfigurationManager.ConnectionStrings("Database").ConnectionString), Command As SqliteCommand = Prepare(Connection, SQL, Parameters)
                Command.ExecuteNonQuery()
            End Using
        End Sub

        Private Shared Function Prepare(ByVal Connection As SqliteConnection, ByVal SQL As String, ByVal Parameters() As Object) As SqliteCommand
            ' The connection is opened here, before the command is built. The caller's Using still
            ' owns the connection and the command and disposes both.
            Connection.Open()
            Dim Command As New SqliteCommand(SQL, Connection)
            ' Parameters come in pairs: even index is the name, odd index the value. For example,
            ' ("@UserID", "x", "@Role", "r") adds two parameters, and an empty array adds none. An
            ' odd count makes Parameters(i + 1) run past the end and throw.
            For i As Integer = 0 To Parameters.Length - 1 Step 2
                Command.Parameters.AddWithValue(Parameters(i), Parameters(i + 1))
            Next
            Return Command
        End Function

    End Class

End Namespace
