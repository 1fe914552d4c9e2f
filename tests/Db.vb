<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens a connection through the INVENTORY_ODBC setting (else this machine's MariaDB) after
''' loading the tests' own data (data.sql) into the database that the README's command makes.
''' </summary>
Module Db
    Function Load() As OdbcConnection
        Dim Conn As New OdbcConnection(If(Environment.GetEnvironmentVariable("INVENTORY_ODBC"), "Driver={MariaDB Unicode};Server=localhost;Database=inventory;User=inventory;Password=inventory;"))
        Conn.Open()
        Dim Data As String = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.sql"))
        For Each Statement As String In Data.Split({";" & vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Run(Conn, Statement)
        Next
        Return Conn
    End Function

    Sub Run(ByVal Conn As OdbcConnection, ByVal Sql As String)
        Using Command As New OdbcCommand(Sql, Conn)
            Command.ExecuteNonQuery()
        End Using
    End Sub
End Module
