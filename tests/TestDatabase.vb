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

    Public Sub Dispose() Implements IDisposable.Dispose
        Conn.Close()
        Using admin As New MySqlConnection(serverConnection)
            admin.Open()
            Call New MySqlCommand("DROP DATABASE " & Name, admin).ExecuteNonQuery()
        End Using
    End Sub
End Class
