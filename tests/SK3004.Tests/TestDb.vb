Imports Npgsql

''' <summary>
''' The test database (sk3004_test, made by test.sh): its connection string, a fresh schema from
''' db/schema.sql, and plain SQL with positional parameters @p0, @p1 ...
''' </summary>
Public Module TestDb

    Public ReadOnly Property ConnectionString As String
        Get
            Dim strEnv As String = Environment.GetEnvironmentVariable("SK3004_TEST_DB")
            If Not String.IsNullOrEmpty(strEnv) Then Return strEnv
            Return "Host=localhost;Port=5432;Database=sk3004_test;Username=sk3004;Password=sk3004"
        End Get
    End Property

    ''' <summary>The repository's top folder, found upwards from the test assembly.</summary>
    Public Function RepoPath() As String
        Dim dir As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until IO.File.Exists(IO.Path.Combine(dir.FullName, "db", "schema.sql"))
            dir = dir.Parent
        Loop
        Return dir.FullName
    End Function

    Public Sub Reset()
        Exec(IO.File.ReadAllText(IO.Path.Combine(RepoPath(), "db", "schema.sql")))
    End Sub

    Public Sub Exec(ByVal sql As String, ParamArray values() As Object)
        Using cnn As New NpgsqlConnection(ConnectionString)
            cnn.Open()
            Using cmd As New NpgsqlCommand(sql, cnn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, values(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

End Module
