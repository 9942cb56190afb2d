Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl

Namespace POSDBSQLFront

    ''' <summary>
    ''' Each method returns every column of the rows matching one ID. An empty DataTable comes back
    ''' when nothing matches.
    ''' </summary>
    Public Class POSProductSQL

        ''' <summary>
        ''' Matches on ProductGroupID only.
        ''' </summary>
        Public Shared Function GetProductGroupDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal productGroupID As Integer) As DataTable
            Dim sql As String

            sql = "Select * From ProductGroup Where ProductGroupID = @ProductGroupID "
            Return dbUtil.List(sql, conn, New MySqlParameter("@ProductGroupID", productGroupID))
        End Function

        Public Shared Function GetProductDeptDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal productDeptID As Integer) As DataTable
            Dim sql As String

            ' Matches on ProductDeptID only.
            sql = "Select * From ProductDept Where ProductDeptID = @ProductDeptID "
            Return dbUtil.List(sql, conn, New MySqlParameter("@ProductDeptID", productDeptID))
        End Function

        Public Shared Function GetProductDetail(ByVal dbUtil As CDBUtil, ByVal conn As MySqlConnection, ByVal productID As Integer) As DataTable
            Dim sql As String

            ' Matches on ProductID only.
            sql = "Select * From Products Where ProductID = @ProductID "
            Return dbUtil.List(sql, conn, New MySqlParameter("@ProductID", productID))
        End Function

    End Class

End Namespace
