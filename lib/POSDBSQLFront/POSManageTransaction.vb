Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace POSDBSQLFront

    ''' <summary>
    ''' Table names of a transaction. Each name lookup gives "" when nothing is found.
    ''' </summary>
    Public Class POSManageTransaction

        ''' <summary>
        ''' Every table the transaction sits at, in TableID order, with TableID and TableName.
        ''' </summary>
        Public Shared Function GetAllTableNameOfTransaction(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, _
                                                            ByVal transactionID As Integer, ByVal computerID As Integer) As DataTable
            ' An empty DataTable, not Nothing, comes back when the transaction is at no table,
            ' because CDBUtil.List always returns a new table.
            Dim sql As String

            ' The join keeps only TransactionTables rows whose TableID exists in TableNo, and both
            ' TransactionID and ComputerID must match.
            sql = "Select tn.TableID, tn.TableName From TransactionTables tt, TableNo tn Where tt.TransactionID = @TransactionID AND " & _
                  "tt.ComputerID = @ComputerID AND tt.TableID = tn.TableID Order By tn.TableID "
            Return dbUtil.List(sql, conn, New MySqlParameter("@TransactionID", transactionID), New MySqlParameter("@ComputerID", computerID))
        End Function

        ''' <summary>
        ''' The name of the table kept on the transaction row, from OrderTransactionFront or, when
        ''' isFrontTable is False, from OrderTransaction.
        ''' </summary>
        Public Shared Function GetTtransactionTableName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, _
                                                        ByVal transactionID As Integer, ByVal computerID As Integer, _
                                                        ByVal isFrontTable As Boolean) As String
            Dim sql As String
            Dim orderTransactionTable As String

            ' Only the table name is put into the SQL text. It is one of two fixed strings, and
            ' the IDs still go as parameters.
            If isFrontTable Then
                ' The trailing space is needed because the alias "ot" is appended directly after
                ' it. Without it the SQL would read OrderTransactionFrontot.
                orderTransactionTable = "OrderTransactionFront "
            Else
                orderTransactionTable = "OrderTransaction "
            End If
            ' No row comes back when the transaction row is missing or its TableID matches no
            ' TableNo row. Both cases end as "".
            sql = "Select tn.TableName From " & orderTransactionTable & "ot, TableNo tn Where ot.TransactionID = @TransactionID AND " & _
                  "ot.ComputerID = @ComputerID AND ot.TableID = tn.TableID "
            ' Only the first row is used when the join yields several.
            Return FirstTableName(dbUtil.List(sql, conn, New MySqlParameter("@TransactionID", transactionID), New MySqlParameter("@ComputerID", computerID)))
        End Function

        ''' <summary>
        ''' Gives the name of one TableNo row. A missing row and a NULL name both give "".
        ''' </summary>
        Public Shared Function GetTableName(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal tableID As Integer) As String
            Dim sql As String

            sql = "Select TableName From TableNo Where TableID = @TableID "
            Return FirstTableName(dbUtil.List(sql, conn, New MySqlParameter("@TableID", tableID)))
        End Function

        ''' <summary>
        ''' Needs a TableName column in dt. Only row 0 is read, so any further rows are ignored.
        ''' </summary>
        Private Shared Function FirstTableName(ByVal dt As DataTable) As String
            If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)("TableName")) Then
                Return ""
            End If
            ' The column value is converted to String on return.
            Return dt.Rows(0)("TableName")
        End Function

    End Class

End Namespace
