Imports System.Data.SqlClient

''' <summary>
''' PluginSQL needs SQL Server, which can't be had here: what runs without it is the connection
''' string that InitCX builds and hands to SqlConnection.
''' </summary>
Public Class PluginSQLTests

    <Fact>
    Public Sub InitCXBuildsAConnectionStringThatSqlConnectionAccepts()
        Dim Plugin As New PluginSQL
        Dim Description As New PluginSQL.CX_DESCRIPTION With {.Server = "127.0.0.1,1", .Catalog = "Runtime", .Cx_User = "sa", .Cx_Pwd = "p;w"}
        Dim Info = Plugin.InitCX(Description)

        Dim Builder As New SqlConnectionStringBuilder(Info.ConnectionString & "Connect Timeout=3")
        Assert.Equal("127.0.0.1,1", Builder.DataSource)
        Assert.Equal("Runtime", Builder.InitialCatalog)
        Assert.Equal("p;w", Builder.Password)
        Assert.Equal(3, Builder.ConnectTimeout)
        ' no server listens there: the open fails and InitCX says so
        Assert.Equal("PSQL#005", Info.ErrorCode)
    End Sub

End Class
