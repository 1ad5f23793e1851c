Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Newtonsoft.Json.Linq

''' <summary>
''' PluginDortarix against the REST stand-in (stubs/RestStandIn) on 127.0.0.1.
''' </summary>
Public Class PluginDortarixTests
    Implements IDisposable

    Private ReadOnly Server As RestStandIn.Server

    Public Sub New()
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Dim Port = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
        Server = New RestStandIn.Server(Port, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "standin.json"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Dispose()
    End Sub

    Private Function Description(ByVal Password As String) As PluginDortarix.CX_DESCRIPTION
        Return New PluginDortarix.CX_DESCRIPTION With {.URI = Server.BaseUri, .Dortarix_client_id = "escript", .Dortarix_client_secret = "secret",
            .Dortarix_scope = "contacts", .Dortarix_tenant = "acme", .Dortarix_username = "agent", .Dortarix_password = Password,
            .Dortarix_Url_To_Contact = Server.BaseUri, .Dortarix_ServiceID = 12}
    End Function

    <Fact>
    Public Sub ConnectsUpdatesReadsAndSearchesMembers()
        Dim Plugin As New PluginDortarix
        Dim Info = Plugin.InitCX(Description("agent-pwd"))
        Assert.True(Info.ErrorCode = String.Empty, Info.ErrorMessage)
        Assert.Equal(2, Info.Tables)
        Assert.Contains("""ColumnName"":""Customer email"",""displayColumnName"":""EMAIL""", Plugin.GetDBSchematic(Info).JsonContent)

        Dim Record As New CX_REQUEST With {.Table = "CONTACT_LIST_TABLE_12_members", .PK = "memberID", .PK_value = "101"}
        Record.DB_Columns.Add(New COLUMN_DESCRI("EMAIL", "ann@example.org"))
        Record.DB_Columns.Add(New COLUMN_DESCRI("CITY", """Lyon"""))
        Dim Updated = Plugin.Update_A_Record(Info, Record, String.Empty)
        Assert.True(Updated.ErrorCode = String.Empty, Updated.ErrorMessage)

        Dim Read = JObject.Parse(Plugin.Select_A_Record(Info, Record, String.Empty).JsonContent)
        Assert.Equal("Lyon", CStr(Read("table").Single(Function(c) CStr(c("ColumnName")) = "CITY")("ColumnValue")))

        Dim Found = JArray.Parse(Plugin.Search_Query(Info, Record.Table, "[{""FieldName"":""CITY"",""value"":""Lyon""}]").JsonContent)
        Assert.Equal("101", CStr(Found.Single()("memberID")))
        Assert.Empty(JArray.Parse(Plugin.Search_Query(Info, Record.Table, "[{""FieldName"":""CITY"",""value"":""Paris""}]").JsonContent))
    End Sub

    <Fact>
    Public Sub RefusedLoginsAndEmptyKeysGiveErrorCodes()
        Dim Plugin As New PluginDortarix
        Assert.Equal("Connect Token", Plugin.InitCX(Description("wrong")).ErrorCode)
        Dim Info = Plugin.InitCX(Description("agent-pwd"))
        Dim Record As New CX_REQUEST With {.Table = "CONTACT_LIST_TABLE_12_members", .PK = "memberID"}
        Assert.Equal("Update_A_Record PK_Value", Plugin.Update_A_Record(Info, Record, String.Empty).ErrorCode)
        Info.Token = "expired"
        Record.PK_value = "101"
        Assert.Equal("The access token expired", Plugin.Select_A_Record(Info, Record, String.Empty).ErrorCode)
    End Sub

End Class
