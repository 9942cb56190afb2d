Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A fresh database made from db/FrontUtil.sql on the server that run.sh starts (connection in
''' FRONTUTIL_DB), one for each test class that takes it as its fixture.
''' </summary>
Public Class TestDatabase
    Implements IDisposable

    Private Shared databaseCount As Integer
    Private ReadOnly serverConnection As String
    Public ReadOnly Name As String
    Public ReadOnly Conn As MySqlConnection
    Public ReadOnly DBUtil As New CDBUtil

    Public Sub New()
        databaseCount += 1
        Name = "frontutil_test_" & Process.GetCurrentProcess().Id & "_" & databaseCount
        serverConnection = Environment.GetEnvironmentVariable("FRONTUTIL_DB")
        Using admin As New MySqlConnection(serverConnection)
            admin.Open()
            Call New MySqlCommand("CREATE DATABASE " & Name, admin).ExecuteNonQuery()
        End Using
        Conn = New MySqlConnection(serverConnection & ";Database=" & Name)
        Conn.Open()
        Call New MySqlScript(Conn, File.ReadAllText(RepoPath("db", "FrontUtil.sql"))).Execute()
    End Sub

    ''' <summary>
    ''' A path below the repository folder, found by walking up from the test binaries.
    ''' </summary>
    Public Shared Function RepoPath(ByVal ParamArray parts() As String) As String
        Dim folder As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(folder.FullName, "db", "FrontUtil.sql"))
            folder = folder.Parent
        Loop
        Return Path.Combine(folder.FullName, Path.Combine(parts))
    End Function

    ''' <summary>
    ''' Runs the SQL that puts in or clears the rows a case needs.
    ''' </summary>
    Public Sub Exec(ByVal sql As String)
        Call New MySqlScript(Conn, sql).Execute()
    End Sub

    Public Function Scalar(ByVal sql As String) As Object
        Return New MySqlCommand(sql, Conn).ExecuteScalar()
    End Function

    ''' <summary>
    ''' Shop 11 with computer 3, staff 8, a sale-mode-2 row and a few program properties, loaded the
    ''' way the front program loads them: main property, computer, then shop. extraRows adds the
    ''' rows a case needs before the load.
    ''' </summary>
    Public Sub LoadShop(Optional ByVal extraRows As String = "")
        Exec("DELETE FROM MainProperty; DELETE FROM ComputerProperty; DELETE FROM ProductLevel; DELETE FROM ComputerAccess;
            DELETE FROM ShopSaleMode; DELETE FROM ProgramPropertyValue; DELETE FROM SessionEndDayDetail; DELETE FROM Staffs; DELETE FROM StaffRole;
            INSERT INTO MainProperty (YearSetting, AutoCloseTransactionAfterPaid) VALUES (0, 0);
            INSERT INTO ComputerProperty (ComputerID, POSFunction, PayTypeAvailable, PayTypeDefault, DiscountTypeAvailable, PrintToKitchen, RegistrationNumber)
              VALUES (3, 1, ',1,', 1, ',2,', 1, 'REG-3');
            INSERT INTO ProductLevel (ProductLevelID, ProductLevelName, ServiceCharge, PrintBillDetailBeforeCheckBill, HasBuffetFeature, HasCheckerSystem, VAT, OpenTime, CloseTime)
              VALUES (11, 'Main Street', 10, 1, 1, 1, 7, '2000-01-01 08:00:00', '2000-01-01 22:00:00');
            INSERT INTO ComputerAccess (ProductLevelID, ComputerID, StockToInvID) VALUES (11, 3, 21);
            INSERT INTO ShopSaleMode (ShopID, SaleMode, PrintToKitchen, PayTypeAvailable, ServiceCharge, PrintBillDetailBeforeCheckBill, ProcessAfterSubmitOrder,
              ProcessAfterSaveOrder, PrintCheckSummaryWhenPrintJobOrder, PrinterNameForCheckSummaryWhenPrintJobOrder, AutoSubmitOrderAfterHoldTransaction, AutoCloseTransactionAfterPaid)
              VALUES (11, 2, 0, ',1,2,', 0, 0, 3, 4, 1, 'Kitchen', 1, 1);
            INSERT INTO ProgramPropertyValue (ProgramTypeID, PropertyID, KeyID, PropertyValue, PropertyTextValue)
              VALUES (1, 57, 1, 1, ''), (1, 57, 2, 9, ''), (1, 60, 1, 2, ''), (1, 6, 1, 1, ''), (1, 46, 1, 1, ''), (2, 62, 1, 5, '');
            INSERT INTO SessionEndDayDetail (ProductLevelID, IsEndDay, SessionDate) VALUES (11, 0, '2026-01-05');
            INSERT INTO StaffRole (StaffRoleID, StaffRoleName) VALUES (2, 'Cashier');
            INSERT INTO Staffs (StaffID, StaffRoleID, StaffFirstName, StaffLastName, Activated) VALUES (8, 2, 'Ann', 'Lee', 1);" & extraRows)
        clsUtilData.POSFrontProgramFor = clsUtilData.ProgramFor.FrontProgram
        clsUtilData.POSMainSystemCompany = 0
        Assert.True(clsUtilData.SetPOSMainProperty(DBUtil, Conn))
        Assert.True(clsUtilData.SetPOSComputerPropertyAndPaymentAvailable(DBUtil, Conn, 3, 8))
        Assert.True(clsUtilData.SetShopPropertyAndOperateTimeVAT(DBUtil, Conn, 11, 3))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Conn.Close()
        Using admin As New MySqlConnection(serverConnection)
            admin.Open()
            Call New MySqlCommand("DROP DATABASE " & Name, admin).ExecuteNonQuery()
        End Using
    End Sub
End Class
