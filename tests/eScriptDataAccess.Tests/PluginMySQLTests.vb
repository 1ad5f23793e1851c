Imports System.IO
Imports System.Web.Script.Serialization

''' <summary>
''' PluginMySQL against the MariaDB server that .ci/run starts (database escript_test).
''' </summary>
Public Class PluginMySQLTests

    ''' <summary>
    ''' One serializer is shared by all the helpers and is used only to read answers back.
    ''' </summary>
    Private Shared ReadOnly Json As New JavaScriptSerializer()

    ''' <summary>
    ''' Every test connects to the same fixed local database and stops at once unless InitCX reports
    ''' no error, so the later asserts only ever run against a live connection.
    ''' </summary>
    Private Shared Function Connect(ByVal Plugin As PluginMySQL) As PluginMySQL.CX_MySQL_Info
        Dim Info = Plugin.InitCX(New PluginMySQL.CX_DESCRIPTION("127.0.0.1", "escript_test", "escript", "escript"))
        Assert.Equal(String.Empty, Info.ErrorCode)
        Return Info
    End Function

    ''' <summary>
    ''' Passing ErrorMessage as the assertion message means a failing call shows the server's own
    ''' text.
    ''' </summary>
    Private Shared Sub Ok(ByVal Answer As QueryAnswer)
        Assert.True(Answer.ErrorCode = String.Empty, Answer.ErrorMessage)
    End Sub

    ''' <summary>
    ''' JsonContent is a JSON array of row objects, and DeserializeObject turns it into Object() of
    ''' Dictionary(Of String, Object), which is why the lambdas below can index a row as r("NAME").
    ''' </summary>
    Private Shared Function Rows(ByVal Answer As QueryAnswer) As Object()
        Ok(Answer)
        Return CType(Json.DeserializeObject(Answer.JsonContent), Object())
    End Function

    ''' <summary>
    ''' The name is "t_" plus 10 hex digits of a new GUID, 12 characters in all, so each test works
    ''' on its own table and leftovers from earlier runs don't collide.
    ''' </summary>
    Private Shared Function NewTable() As String
        Return "t_" & Guid.NewGuid().ToString("N").Substring(0, 10)
    End Function

    <Fact>
    Public Sub CreatesFillsQueriesAndDropsATable()
        Dim Plugin As New PluginMySQL
        Dim Info = Connect(Plugin)
        Dim Table = NewTable()

        Ok(Plugin.CreateFullTable(Info, Table, "ID;INT;null;0;0;1@NAME;VARCHAR;40;1;0;0@PRICE;DECIMAL;null;1;0;0@"))
        Assert.Empty(Rows(Plugin.getFullCSV(Info, Table, "select", "", "")))
        Assert.Equal(1, Rows(Plugin.GetListTable(Info)).Count(Function(r) CStr(r("OBJECT_NAME")) = Table))
        Assert.Contains(Rows(Plugin.GetDBSchematic(Info)), Function(r) CStr(r("OBJECT_NAME")) = Table)
        Dim Listed = Rows(Plugin.GetListColumns(Info, Table))
        Dim Columns = Listed.Select(Function(r) CStr(r("NAME")) & ":" & CStr(r("NULLABLE")))
        ' Only the ID group comes back NOT NULL; the names are sorted because the listing order is
        ' not part of what is checked.
        Assert.Equal({"ID:NO", "NAME:YES", "PRICE:YES"}, Columns.OrderBy(Function(c) c).ToArray())
        Dim Lengths = Listed.ToDictionary(Function(r) CStr(r("NAME")), Function(r) CStr(r("LENGTH")))
        Assert.StartsWith("int", Lengths("ID"))
        Assert.DoesNotContain(",", Lengths("ID"))
        ' PRICE was given size "null", so the server applies its default precision and scale for
        ' DECIMAL, and the listing shows decimal(10,0).
        Assert.Equal("decimal(10,0)", Lengths("PRICE"))
        ' Exactly one primary column is expected: ID is the only group whose last field is 1.
        Assert.Single(Rows(Plugin.GetListPrimaryColumns(Info, Table)))

        Ok(Plugin.Insert_Query(Info, "INSERT INTO " & Table & " (ID, NAME) VALUES (1, 'Ann'), (2, 'Bob')"))
        Ok(Plugin.Update_Query(Info, "UPDATE " & Table & " SET NAME = 'Bea' WHERE ID = 2"))
        ' The "--" comment is ended by CRLF, so FROM stays on the next line and still runs; this
        ' relies on the line break surviving whitespace handling, as PS_Set_SHA256Hash keeps it.
        Dim Selected = Rows(Plugin.Select_Query(Info, "SELECT NAME -- the names" & vbCrLf & "FROM " & Table & " ORDER BY ID"))
        Assert.Equal({"Ann", "Bea"}, Selected.Select(Function(r) CStr(r("NAME"))).ToArray())
        Assert.NotNull(Rows(Plugin.GetNbRows(Info, Table)).Single()("NB"))
        ' A name that is not one of this test's tables gives an empty array, not an error, because
        ' Rows also asserts success.
        Assert.Empty(Rows(Plugin.GetNbRows(Info, "TABLES")))

        ' The key "ea" matches inside "Bea" but not at its start, and not in "Ann", so the search
        ' matches substrings and yields exactly one row.
        Dim Found = Rows(Plugin.Search_Query(Info, Table, "[{""Column"":""NAME"",""Key"":""ea""}]"))
        Assert.Equal("Bea", CStr(Found.Single()("NAME")))

        Dim Counted = Rows(Plugin.ExecSqlRequest(Info, "SELECT COUNT(*) AS N FROM " & Table, "count", False))
        Assert.Equal(2, CInt(Counted(0)("N")))
        ' In "update" mode the answer carries RETURNED_VALUE, here 1 for the one row deleted.
        Assert.Contains("""RETURNED_VALUE"":1", Plugin.ExecSqlRequest(Info, "DELETE FROM " & Table & " WHERE ID = 1", "update", False).JsonContent)
        ' After the delete only Bea is left, so bounds "0" and "10" return that single row.
        Assert.Single(Rows(Plugin.getFullCSV(Info, Table, "select", "0", "10")))

        Ok(Plugin.DelTable(Info, Table))
        Assert.DoesNotContain(Rows(Plugin.GetListTable(Info)), Function(r) CStr(r("OBJECT_NAME")) = Table)
    End Sub

    <Fact>
    Public Sub AddsAndAltersColumnsAndRunsAScript()
        Dim Plugin As New PluginMySQL
        Dim Info = Connect(Plugin)
        Dim Table = NewTable()
        ' AddTable leaves ID as the table's only column: after CITY is added and then dropped, the
        ' listing has exactly one row.
        Ok(Plugin.AddTable(Info, Table, "bu"))
        Dim Columns = "[{""ColumnAction"":""new"",""ColumnName"":""CITY"",""ColumnType"":""varchar"",""ColumnSize"":""30"",""ColumnNullable"":""YES"",""ColumnDefault"":""Paris""}]"
        Ok(Plugin.UpdateColumns(Info, Table, Columns))
        ' The script holds a block comment, an INSERT split over three lines and a "GO" line
        ' between two statements. The second insert gives only ID 7, so its CITY takes the default
        ' Paris, and ordering by ID puts the Lyon row first.
        Dim Script = "/* fills the table */" & vbLf & "INSERT INTO" & vbLf & Table & " (CITY) VALUES ('Lyon')" & vbLf & "GO" & vbLf & "INSERT INTO " & Table & " (ID) VALUES (7)"
        Ok(Plugin.CheckExecSqlScript(Info, Script, True))
        Dim Cities = Rows(Plugin.Select_Query(Info, "SELECT CITY FROM " & Table & " ORDER BY ID"))
        Assert.Equal({"Lyon", "Paris"}, Cities.Select(Function(r) CStr(r("CITY"))).ToArray())

        Dim Dropped = "[{""ColumnAction"":""drop"",""ColumnName"":""CITY""}]"
        Ok(Plugin.UpdateColumns(Info, Table, Dropped))
        Assert.Single(Rows(Plugin.GetListColumns(Info, Table)))
        Plugin.DelTable(Info, Table)
    End Sub

    <Fact>
    Public Sub ImportsCsvRowsIntoMatchedColumns()
        Dim Plugin As New PluginMySQL
        Dim Info = Connect(Plugin)
        Dim Table = NewTable()
        Plugin.CreateFullTable(Info, Table, "CODE;VARCHAR;10;0;0;1@LABEL;VARCHAR;40;0;0;0@")
        Dim Csv = Path.Combine(Path.GetTempPath(), Table & ".csv")
        ' The file has a header line and two data lines, separated by ';' and ended with LF.
        File.WriteAllText(Csv, "code;label" & vbLf & "A1;First" & vbLf & "B2;Second" & vbLf)
        ' Each '@' group pairs a table column with a CSV header name, here CODE with code and
        ' LABEL with label.
        Dim Answer = Plugin.InsertData(Info, Table, "CODE;code;0@LABEL;label;1", ";", True, "", Csv)
        Ok(Answer)
        Dim Imported = Rows(Plugin.Select_Query(Info, "SELECT CODE, LABEL FROM " & Table & " ORDER BY CODE"))
        Assert.Equal({"First", "Second"}, Imported.Select(Function(r) CStr(r("LABEL"))).ToArray())
        Plugin.DelTable(Info, Table)
    End Sub

    <Fact>
    Public Sub ReadsUpdatesAndInsertsOneRecord()
        Dim Plugin As New PluginMySQL
        Dim Info = Connect(Plugin)
        Dim Table = NewTable()
        Plugin.AddTable(Info, Table, "bu")
        Plugin.UpdateColumns(Info, Table, "[{""ColumnAction"":""new"",""ColumnName"":""NAME"",""ColumnType"":""varchar"",""ColumnSize"":""30"",""ColumnNullable"":""YES"",""ColumnDefault"":""""}]")

        Dim Insert As New CX_REQUEST With {.Table = Table, .PK = "ID", .PK_value = "",
            .InsertRequest = "INSERT INTO `" & Table & "` (`NAME`) VALUES ('Ann')"}
        Insert.DB_Columns.Add(New COLUMN_DESCRI("NAME", "Ann"))
        Dim Inserted = Plugin.Update_A_Record(Info, Insert)
        ' A successful insert answers with code MSC-00000 rather than an empty code, so Ok would
        ' reject it. JsonContent holds the new key, 1 for the first row of the fresh table.
        Assert.Equal("MSC-00000", Inserted.ErrorCode)
        Assert.Equal("1", Inserted.JsonContent)

        Dim Update As New CX_REQUEST With {.Table = Table, .PK = "ID", .PK_value = "1",
            .Request = "UPDATE `" & Table & "` SET `NAME` = 'Anna' WHERE `ID` = 1"}
        Ok(Plugin.Update_A_Record(Info, Update))

        Dim Read As New CX_REQUEST With {.Table = Table, .PK = "ID", .PK_value = "1",
            .Request = "SELECT * FROM `" & Table & "` WHERE `ID` = 1"}
        Assert.Equal("Anna", CStr(Rows(Plugin.Select_A_Record(Info, Read)).Single()("NAME")))
        Assert.Single(Rows(Plugin.Select_List_Records(Info, Read)))
        Assert.Single(Rows(Plugin.Select_Datagrid_Records(Info, Read)))
        Read.Request = "SELECT * FROM `" & Table & "` where `ID` = 1"
        ' The same query with a lowercase "where" must still return the one row.
        Assert.Single(Rows(Plugin.Select_List_Records(Info, Read)))

        Read.PK_value = String.Empty
        ' An empty PK_value gives MSC-00011 instead of running the request.
        Assert.Equal("MSC-00011", Plugin.Select_A_Record(Info, Read).ErrorCode)
        Plugin.DelTable(Info, Table)
    End Sub

    <Fact>
    Public Sub BadNamesAndConnectionsGiveErrorCodes()
        Dim Plugin As New PluginMySQL
        Dim Info = Connect(Plugin)
        Assert.Equal("MSC-00002", Plugin.Select_Query(Info, "SELECT * FROM no_such_table").ErrorCode)
        ' The same bad query gives a different code through each entry point: MSC-00002 from
        ' Select_Query and MSC-00016 here.
        Assert.Equal("MSC-00016", Plugin.ExecSqlRequest(Info, "SELECT * FROM no_such_table", "select", True).ErrorCode)
        ' With one connection in the pool, a failed statement that kept its connection would leave none.
        Info.ConnectionString &= ";Max Pool Size=1;Connection Timeout=5"
        Assert.Equal("MSC-00019", Plugin.CheckExecSqlScript(Info, "SELECT * FROM no_such_table", True).ErrorCode)
        Assert.Equal("MSC-00021", Plugin.CreateFullTable(Info, "no_such_table", "ID;NO_SUCH_TYPE;null;0;0;1@").ErrorCode)
        Assert.Equal("MSC-00014", Plugin.DelTable(Info, "no_such_table").ErrorCode)
        Assert.Equal("MSC-00018", Plugin.UpdateColumns(Info, "no_such_table", "[{""ColumnAction"":""drop"",""ColumnName"":""CITY""}]").ErrorCode)
        ' The four failures above all ran on the one-connection pool; if any of them had kept it,
        ' this call would wait out the 5-second timeout and fail.
        Ok(Plugin.Select_Query(Info, "SELECT 1"))
        Dim Refused = Plugin.InitCX(New PluginMySQL.CX_DESCRIPTION("127.0.0.1", "escript_test", "escript", "wrong"))
        ' A wrong password makes InitCX itself answer MSC-00005.
        Assert.Equal("MSC-00005", Refused.ErrorCode)
    End Sub

End Class
