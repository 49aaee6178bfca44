Namespace POSMySQL.POSControl
    ''' <summary>
    ''' Thin helper over MySQL: one call opens a connection, and the other two run SQL on a
    ''' connection the caller passes in.
    ''' </summary>
    Public Class CDBUtil
        ''' <summary>
        ''' Reads the "POS" entry from the application's connection strings and returns the
        ''' connection already open, so the caller must close or dispose it.
        ''' </summary>
        Public Function EstablishConnection() As MySql.Data.MySqlClient.MySqlConnection
            Dim objCnn As New MySql.Data.MySqlClient.MySqlConnection(Configuration.ConfigurationManager.ConnectionStrings("POS").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function

        ''' <summary>
        ''' The query text is sent exactly as given, so any values must already be in the SQL
        ''' string; the adapter fills a new table on each call.
        ''' </summary>
        Public Function List(ByVal sql As String, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As DataTable
            Dim dt As New DataTable
            Dim da As New MySql.Data.MySqlClient.MySqlDataAdapter(sql, objCnn)
            da.Fill(dt)
            Return dt
        End Function

        ''' <summary>
        ''' Runs a statement only for its effect: the affected-row count is dropped, and any server
        ''' error reaches the caller as an exception.
        ''' </summary>
        Public Sub sqlExecute(ByVal sql As String, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection)
            Dim cmd As New MySql.Data.MySqlClient.MySqlCommand(sql, objCnn)
            cmd.ExecuteNonQuery()
        End Sub
    End Class
End Namespace
