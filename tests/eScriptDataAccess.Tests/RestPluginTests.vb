Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Newtonsoft.Json.Linq

''' <summary>
''' The REST plug-ins against the stand-in (stubs/RestStandIn) on 127.0.0.1.
''' </summary>
Public Class RestPluginTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own server, which Dispose
    ''' shuts down.
    ''' </summary>
    Private ReadOnly Server As RestStandIn.Server

    ''' <summary>
    ''' Binding port 0 on loopback makes the system pick a free port; the listener is stopped so the
    ''' server can take that port, and it serves the replies in standin.json from the output folder.
    ''' </summary>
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

    ''' <summary>
    ''' Only the password varies between calls. ServiceID 12 matches the table name
    ''' CONTACT_LIST_TABLE_12_members used below.
    ''' </summary>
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
        Dim Schema = Plugin.GetDBSchematic(Info).JsonContent
        ' The schema maps a column name with spaces, "Customer email", to the display name EMAIL.
        Assert.Contains("""ColumnName"":""Customer email"",""displayColumnName"":""EMAIL""", Schema)
        ' FieldReadOnly must come back as a JSON boolean, not as the text "true" or "false".
        Assert.All(JArray.Parse(Schema), Sub(c) Assert.Equal(JTokenType.Boolean, c("FieldReadOnly").Type))

        Dim Record As New CX_REQUEST With {.Table = "CONTACT_LIST_TABLE_12_members", .PK = "memberID", .PK_value = "101"}
        Record.DB_Columns.Add(New COLUMN_DESCRI("EMAIL", "ann@example.org"))
        ' CITY is passed with its JSON quotes while EMAIL is passed bare; reading it back must
        ' give Lyon without quotes.
        Record.DB_Columns.Add(New COLUMN_DESCRI("CITY", """Lyon"""))
        Dim Updated = Plugin.Update_A_Record(Info, Record, String.Empty)
        Assert.True(Updated.ErrorCode = String.Empty, Updated.ErrorMessage)

        Dim Read = JObject.Parse(Plugin.Select_A_Record(Info, Record, String.Empty).JsonContent)
        ' A read answers with a "table" array of ColumnName and ColumnValue pairs.
        Assert.Equal("Lyon", CStr(Read("table").Single(Function(c) CStr(c("ColumnName")) = "CITY")("ColumnValue")))

        Dim Found = JArray.Parse(Plugin.Search_Query(Info, Record.Table, "[{""FieldName"":""CITY"",""value"":""Lyon""}]").JsonContent)
        Assert.Equal("101", CStr(Found.Single()("memberID")))
        ' A search with no match gives an empty array, not an error.
        Assert.Empty(JArray.Parse(Plugin.Search_Query(Info, Record.Table, "[{""FieldName"":""CITY"",""value"":""Paris""}]").JsonContent))
    End Sub

    <Fact>
    Public Sub RefusedLoginsAndEmptyKeysGiveErrorCodes()
        Dim Plugin As New PluginDortarix
        ' These plug-ins report errors as words, not MSC numbers: a refused login gives "Connect
        ' Token".
        Assert.Equal("Connect Token", Plugin.InitCX(Description("wrong")).ErrorCode)
        Dim Info = Plugin.InitCX(Description("agent-pwd"))
        Dim Record As New CX_REQUEST With {.Table = "CONTACT_LIST_TABLE_12_members", .PK = "memberID"}
        Assert.Equal("Update_A_Record PK_Value", Plugin.Update_A_Record(Info, Record, String.Empty).ErrorCode)
        ' Later calls send the token stored on Info, so replacing it makes the server refuse the
        ' read, and its message becomes the ErrorCode.
        Info.Token = "expired"
        Record.PK_value = "101"
        Assert.Equal("The access token expired", Plugin.Select_A_Record(Info, Record, String.Empty).ErrorCode)
    End Sub

    <Fact>
    Public Sub IcrReadsSearchesUpdatesAndAddsRecords()
        Dim Plugin As New PluginICR
        ' The base URI is given with a trailing "/".
        Dim Info = Plugin.InitCX(New PluginICR.CX_DESCRIPTION("icr-user", "icr-pwd", Server.BaseUri & "/", String.Empty))
        Assert.True(Info.ErrorCode = String.Empty, Info.ErrorMessage)
        Dim Schema = Plugin.GetDBSchematic(Info)
        ' This assertion matches the exact text of the schema, including the space after each
        ' comma.
        Assert.Contains("""name"":""Rating"", ""spec.States"":""TINYINT"", ""spec.State"":""0,1,2""", Schema.JsonContent)

        Dim Account As New CX_REQUEST With {.Table = "account", .PK_value = "001A"}
        Account.DB_Columns.Add(New COLUMN_DESCRI("Rating", """2"""))
        Dim Updated = Plugin.Update_A_Record(Info, Account)
        Assert.True(Updated.ErrorCode = String.Empty, Updated.ErrorMessage)
        Assert.Contains("""Rating"":""2""", Updated.JsonContent)
        Dim Read = JObject.Parse(Plugin.Select_A_Record(Info, Account).JsonContent)
        Assert.Equal("2", CStr(Read("Rating")))
        ' First_Name keeps Jane from the server's data after only Rating is changed.
        Assert.Equal("Jane", CStr(Read("First_Name")))

        Dim Contact As New CX_REQUEST With {.Table = "contact"}
        Contact.DB_Columns.Add(New COLUMN_DESCRI("First_Name", "Max"))
        ' With no PK_value the record is created. The answer is S37 and JsonContent holds the new
        ' Id, which the search by First_Name Max and an empty Last_Name must return.
        Dim Created = Plugin.Update_A_Record(Info, Contact)
        Assert.Equal("S37", Created.ErrorCode)
        Dim Found = JObject.Parse(Plugin.Search_Query(Info, "contact", "[{""name"":""First_Name"",""value"":""Max""},{""name"":""Last_Name"",""value"":""""}]").JsonContent)
        Assert.Equal(Created.JsonContent, CStr(Found("records").Single()("Id")))

        Dim Customer = Plugin.AddCustomer(Info, "Smith", "Ann", "CAMP-1")
        Assert.True(Customer.ErrorCode = String.Empty, Customer.ErrorMessage)
        ' An account request with neither a key nor columns gives S34, and a wrong password given
        ' to InitCX gives S02.
        Assert.Equal("S34", Plugin.Update_A_Record(Info, New CX_REQUEST With {.Table = "account"}).ErrorCode)
        Assert.Equal("S02", Plugin.InitCX(New PluginICR.CX_DESCRIPTION("icr-user", "wrong", Server.BaseUri & "/", String.Empty)).ErrorCode)
    End Sub

    <Fact>
    Public Sub NixxisDescribesAndReadsRecords()
        Dim Plugin As New PluginNIXXIS
        Dim Info = Plugin.InitCX(New PluginNIXXIS.CX_DESCRIPTION("nx-user", "nx-pwd", Server.BaseUri & "/"))
        Assert.True(Info.ErrorCode = String.Empty, Info.ErrorMessage)
        Assert.Equal(1, Info.Tables)
        Dim Schema = JObject.Parse(Plugin.GetDBSchematic(Info).JsonContent)
        Assert.Equal({"LoginName", "FullName"}, Schema("Tables").Select(Function(c) CStr(c("COLUMN_NAME"))).ToArray())

        Dim Record As New CX_REQUEST With {.Table = "Nx_Users", .PK_value = "jdoe"}
        Assert.Equal("John Doe", CStr(JObject.Parse(Plugin.Select_A_Record(Info, Record).JsonContent)("FullName")))
        ' Reading without a PK_value gives 0404.
        Assert.Equal("0404", Plugin.Select_A_Record(Info, New CX_REQUEST With {.Table = "Nx_Users"}).ErrorCode)
        ' the search is built from hidden strings, which are not in this repository
        Assert.Equal("3600", Plugin.Search_Query(Info, "Nx_Users", "[{""Field"":""FullName"",""Value"":""John""}]").ErrorCode)
    End Sub

End Class
