Namespace POSMySQL.POSControl

    Public Class CDBUtil

        ''' <summary>
        ''' Opens a connection with the connection string "BackOffice" of web.config.
        ''' </summary>
        Public Function EstablishConnection() As MySqlConnection
            ' Each call opens a new connection, so the caller owns it and must close it. An
            ' unknown name "BackOffice" fails here, before Open runs.
            Dim objCnn As New MySqlConnection(ConfigurationManager.ConnectionStrings("BackOffice").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function

        Public Function List(ByVal SqlCmd As String, ByVal ObjCnn As MySqlConnection) As DataTable
            Dim dt As New DataTable
            ' SqlCmd runs as plain text with no parameters. Fill opens a closed connection and
            ' closes it again afterwards.
            Using adapter As New MySqlDataAdapter(SqlCmd, ObjCnn)
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

        Public Sub sqlExecute(ByVal SqlCmd As String, ByVal ObjCnn As MySqlConnection)
            Using cmd As New MySqlCommand(SqlCmd, ObjCnn)
                ' ExecuteNonQuery needs ObjCnn to be open already, for example from
                ' EstablishConnection.
                cmd.ExecuteNonQuery()
            End Using
        End Sub

    End Class

End Namespace
