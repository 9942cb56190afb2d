Imports MySql.Data.MySqlClient

Namespace POSMySQL.POSControl

    ''' <summary>
    ''' Runs SQL on the open connection that the caller passes in. Values of new SQL are passed as
    ''' MySqlParameter.
    ''' </summary>
    Public Class CDBUtil

        Public Function List(ByVal sql As String, ByVal conn As MySqlConnection, ByVal ParamArray parameters() As MySqlParameter) As DataTable
            Dim dt As New DataTable
            Using cmd As New MySqlCommand(sql, conn)
                cmd.Parameters.AddRange(parameters)
                Using adapter As New MySqlDataAdapter(cmd)
                    adapter.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' Returns the number of rows the statement changed.
        ''' </summary>
        Public Function sqlExecute(ByVal sql As String, ByVal conn As MySqlConnection, ByVal ParamArray parameters() As MySqlParameter) As Integer
            Using cmd As New MySqlCommand(sql, conn)
                cmd.Parameters.AddRange(parameters)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

    End Class

End Namespace
