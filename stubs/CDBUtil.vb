' Stand-in for the outside data-access library that ClsSql and Cls_Report_Transfer_Receipt import:
' only the two members they call, doing the real work through System.Data.Odbc.
Namespace POSMySQL.POSControl
    Public Class CDBUtil

        ''' <summary>
        ''' Runs the query on Conn, opening it when it is closed, and returns its rows.
        ''' </summary>
        Public Function List(ByVal Sql As String, ByVal Conn As OdbcConnection) As DataTable
            Dim Dt As New DataTable
            If Conn.State = ConnectionState.Closed Then Conn.Open()
            Using Adapter As New OdbcDataAdapter(Sql, Conn)
                Adapter.Fill(Dt)
            End Using
            Return Dt
        End Function

        ''' <summary>
        ''' Runs the statement on Conn, opening it when it is closed.
        ''' </summary>
        Public Sub sqlExecute(ByVal Sql As String, ByVal Conn As OdbcConnection)
            If Conn.State = ConnectionState.Closed Then Conn.Open()
            Using Command As New OdbcCommand(Sql, Conn)
                Command.ExecuteNonQuery()
            End Using
        End Sub

    End Class
End Namespace
