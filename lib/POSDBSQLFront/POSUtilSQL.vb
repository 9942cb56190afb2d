Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace POSDBSQLFront

    ''' <summary>
    ''' Queries for the shop, computer, main property, staff permission, currency and error log.
    ''' </summary>
    Public Class POSUtilSQL

        Public Shared Function GetComputerProperty(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal computerID As Integer) As DataTable
            Dim sql As String

            sql = "Select * From ComputerProperty Where ComputerID = @ComputerID "
            Return dbUtil.List(sql, conn, New MySqlParameter("@ComputerID", computerID))
        End Function

        ''' <summary>
        ''' There is no filter, so every MainProperty row is returned.
        ''' </summary>
        Public Shared Function GetMainProperty(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As DataTable
            Dim sql As String

            sql = "Select * From MainProperty "
            Return dbUtil.List(sql, conn)
        End Function

        Public Shared Function GetShopProperty(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer) As DataTable
            Dim sql As String

            ' The shop ID is matched against ProductLevelID. This is why the shop property row
            ' carries ProductLevelName.
            sql = "Select * From ProductLevel Where ProductLevelID = @ShopID "
            Return dbUtil.List(sql, conn, New MySqlParameter("@ShopID", shopID))
        End Function

        Public Shared Function GetShopSaleModeProperty(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer) As DataTable
            Dim sql As String

            ' Rows are sorted by SaleMode, so row order follows the sale mode numbers.
            sql = "Select * From ShopSaleMode Where ShopID = @ShopID Order By SaleMode "
            Return dbUtil.List(sql, conn, New MySqlParameter("@ShopID", shopID))
        End Function

        Public Shared Function GetKDSSaleModeProperty(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal shopID As Integer) As DataTable
            Dim sql As String

            ' Sorted by SaleMode like the shop sale mode query above.
            sql = "Select * From KDSSaleModeProperty Where ShopID = @ShopID Order By SaleMode "
            Return dbUtil.List(sql, conn, New MySqlParameter("@ShopID", shopID))
        End Function

        ''' <summary>
        ''' True when the staff member's role holds the permission of that name.
        ''' </summary>
        Public Shared Function IsStaffHasThisPermission(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, _
                                                        ByVal staffID As Integer, ByVal permissionName As String) As Boolean
            Dim sql As String
            Dim dt As DataTable

            ' The permission is found through the staff member's StaffRoleID, not the staff ID
            ' itself. A staff ID missing from Staffs therefore gives no row.
            sql = "Select sp.PermissionName From Staffs s, StaffPermission sp Where s.StaffID = @StaffID AND " & _
                  "s.StaffRoleID = sp.StaffRoleID AND sp.PermissionName = @PermissionName "
            dt = dbUtil.List(sql, conn, New MySqlParameter("@StaffID", staffID), New MySqlParameter("@PermissionName", permissionName))

            ' Any row at all means True. Several matching rows still count as one yes.
            If dt.Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Function

        Public Shared Sub InsertErrorDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal errorMessage As String)
            Dim sql As String

            ' The time stamp comes from the server's Now(), not the client's clock.
            sql = "Insert INTO ErrorLog(ErrorDateTime, ErrorMessage) VALUES(Now(), @ErrorMessage) "
            ' The affected-row count from sqlExecute is not used.
            dbUtil.sqlExecute(sql, conn, New MySqlParameter("@ErrorMessage", errorMessage))
        End Sub

        Public Shared Function IsTableExist(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal tableName As String) As Boolean
            Dim sql As String
            Dim dt As DataTable

            ' DATABASE() limits the search to the connection's current schema. When no schema is
            ' selected, DATABASE() is NULL, no row matches, and the result is False.
            sql = "Select TABLE_NAME From information_schema.TABLES Where TABLE_SCHEMA = DATABASE() AND TABLE_NAME = @TableName "
            dt = dbUtil.List(sql, conn, New MySqlParameter("@TableName", tableName))

            If dt.Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Function

        Public Shared Function IsFieldNameExist(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal tableName As String, ByVal fieldName As String) As Boolean
            Dim sql As String
            Dim dt As DataTable

            ' Both the table and the column must exist in the current schema for a row to come
            ' back.
            sql = "Select COLUMN_NAME From information_schema.COLUMNS Where TABLE_SCHEMA = DATABASE() AND " & _
                  "TABLE_NAME = @TableName AND COLUMN_NAME = @FieldName "
            dt = dbUtil.List(sql, conn, New MySqlParameter("@TableName", tableName), New MySqlParameter("@FieldName", fieldName))

            If dt.Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If
        End Function

        Public Shared Function GetAllCurrency(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection) As DataTable
            Dim sql As String

            ' Every currency is returned, sorted by CurrencyID.
            sql = "Select * From Currency Order By CurrencyID "
            Return dbUtil.List(sql, conn)
        End Function

        ''' <summary>
        ''' The shop's exchange rates of one day with each currency's short name. saleDate is a
        ''' quoted MySQL date literal, as FormatDateForMySQL gives it.
        ''' </summary>
        Public Shared Function GetExchangeCurrencyDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, _
                                                         ByVal shopID As Integer, ByVal saleDate As String) As DataTable
            Dim sql As String

            ' The inner join with Currency drops any rate whose CurrencyID has no Currency row.
            ' Only rates of exactly that shop and day come back.
            sql = "Select er.MainCurrencyID, er.CurrencyID, er.ExchangeRate, er.MainCurrencyRatio, c.CurrencyShortName " & _
                  "From ExchangeRate er, Currency c Where er.ShopID = @ShopID AND er.ExchangeDate = @ExchangeDate AND " & _
                  "er.CurrencyID = c.CurrencyID Order By er.CurrencyID "
            ' Trim removes only the surrounding quotes that FormatDateForMySQL adds, so
            ' 'yyyy-MM-dd' becomes yyyy-MM-dd before it is bound. An unquoted value passes through
            ' unchanged.
            Return dbUtil.List(sql, conn, New MySqlParameter("@ShopID", shopID), New MySqlParameter("@ExchangeDate", saleDate.Trim("'"c)))
        End Function

    End Class

End Namespace
