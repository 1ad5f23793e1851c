Imports System.Data.OleDb
Imports System.Web.Script.Serialization
Imports System.Web
Imports System.Web.Security
Imports System.IO
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports MySql
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports log4net
Imports System.Text.RegularExpressions
Imports LumenWorks


''' <summary>
''' Wraps one MySQL database behind methods that each open their own short-lived connection from the
''' string in a CX_MySQL_Info, run one statement or script, and report through a QueryAnswer
''' (JsonContent, ErrorCode, ErrorMessage) instead of throwing. InitCX builds that connection string
''' from a CX_DESCRIPTION, proves it by opening a connection and counts tables and views; the
''' returned CX_MySQL_Info is then handed to every other method. Schema methods read
''' INFORMATION_SCHEMA, DDL methods assemble CREATE, DROP and ALTER text with identifiers quoted by
''' Fct_Quote_Name, and data methods run caller-supplied SQL or CX_REQUEST texts. Every SQL text is
''' passed through JsonHelper.PS_Set_SHA256Hash and the returned text is what executes, while result
''' tables become JSON through JsonHelper. Several methods append ";charset=utf8" to the caller's
''' CX_MySQL_Info.ConnectionString, so that shared object changes with each such call and the suffix
''' piles up on reuse.
''' </summary>
Public Class PluginMySQL
	Implements IDisposable

	''' <summary>
	''' Set once by Dispose(Boolean) so that a second Dispose returns early; no connection is kept
	''' between calls, so this flag is the only state disposal touches.
	''' </summary>
	Private disposed As Boolean = False

	''' <summary>
	''' Runs the disposing path, then tells the GC to skip finalization for this instance.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

	''' <summary>
	''' Overridable so a subclass can release its own resources before calling the base; the guard
	''' makes repeated calls harmless.
	''' </summary>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If disposed Then Return

		' Indicate that the instance has been disposed.
		disposed = True
	End Sub


#Region "SECTION CX"

	''' <summary>
	''' Connection handle returned by InitCX and passed to every other method; empty ErrorCode and
	''' ErrorMessage mean the connection test and counts succeeded.
	''' </summary>
	<Serializable> _
	Public Class CX_MySQL_Info

		Public Designation As String
		''' <summary>
		''' Methods such as ExecSqlRequest, Select_Query and the record methods append
		''' ";charset=utf8" to this field in place, so after n such calls the string carries n
		''' copies of the suffix.
		''' </summary>
		Public ConnectionString As String
		Public Plugin As String
		''' <summary>
		''' Tables and Views are filled only by InitCX; other methods leave them as they are.
		''' </summary>
		Public Tables As Integer
		Public Views As Integer

		Public ErrorCode As String
		Public ErrorMessage As String

		''' <summary>
		''' Default state: empty strings, zero counts and Plugin set to "MySQL".
		''' </summary>
		Public Sub New()
			Designation = String.Empty
			ConnectionString = String.Empty
			Plugin = "MySQL"
			Tables = 0
			Views = 0

			ErrorCode = String.Empty
			ErrorMessage = String.Empty

		End Sub

		''' <summary>
		''' Copies each argument into its field as given, with no checks.
		''' </summary>
		Public Sub New(Me_Designation As String, Me_ConnectionString As String, Me_Plugin As String, Me_Tables As Integer, Me_Views As Integer, Me_ErrorCode As String, Me_ErrorMessage As String)

			Designation = Me_Designation
			ConnectionString = Me_ConnectionString
			Plugin = Me_Plugin
			Tables = Me_Tables
			Views = Me_Views
			ErrorCode = Me_ErrorCode
			ErrorMessage = Me_ErrorMessage

		End Sub

	End Class

	''' <summary>
	''' Raw connection parameters that InitCX joins into a MySQL connection string; each value is
	''' inserted verbatim between the separators, so none may contain ';'.
	''' </summary>
	<Serializable()> _
	Public Class CX_DESCRIPTION
		Public Server As String
		Public Catalog As String
		Public Cx_User As String
		Public Cx_Pwd As String

		Public Sub New()
			Server = String.Empty
			Catalog = String.Empty
			Cx_User = String.Empty
			Cx_Pwd = String.Empty
		End Sub

		Public Sub New(Me_Server As String, Me_Catalog As String, Me_Cx_User As String, Me_Cx_Pwd As String)
			Server = Me_Server
			Catalog = Me_Catalog
			Cx_User = Me_Cx_User
			Cx_Pwd = Me_Cx_Pwd
		End Sub
	End Class

	''' <summary>
	''' Works in two phases: a bare open to prove the credentials (failure returns at once with
	''' MSC-00005), then two parameterised counts on the catalog (failure returns with RD-10662). A
	''' CX_MySQL_Info is returned in every case, with ConnectionString already set, so callers must
	''' check ErrorCode rather than catch exceptions.
	''' </summary>
	Public Function InitCX(aCX As CX_DESCRIPTION) As CX_MySQL_Info
		Dim MyCX As New CX_MySQL_Info

		' For Server "h", Catalog "shop", user "u" and password "p" this yields
		' "Server=h;Database=shop;Uid=u;Pwd=p;". The trailing ';' matters because GetListTable
		' needs a ';' after the database name to cut it out.
		MyCX.ConnectionString = "Server=" & aCX.Server & ";Database=" & aCX.Catalog & ";Uid=" & aCX.Cx_User & ";Pwd=" & aCX.Cx_Pwd & ";"

		' The test connection is closed and disposed at End Using, before the counting phase opens
		' its own.
		Using TEST_CX As New MySqlConnection
			TEST_CX.ConnectionString = MyCX.ConnectionString

			Try
				TEST_CX.Open()
			Catch ex As Exception
				MyCX.ErrorCode = "MSC-00005"
				MyCX.ErrorMessage = "ERREUR " & MyCX.ErrorCode & " : " & ex.Message
				Return MyCX
			End Try

		End Using

		Dim V_SQL As String
		V_SQL = String.Empty

		Dim oArray As ArrayList
		oArray = New ArrayList
		' This connection is never opened explicitly; MySqlDataAdapter.Fill opens a closed
		' connection for the fill and closes it again.
		Using CX As New MySqlConnection

			Try
				Dim dt_Result As New DataTable
				Dim da_Query As New MySqlDataAdapter

				' The schema name is bound as @schema, so a catalog name with quotes is compared
				' as data, not as SQL.
				V_SQL = "SELECT COUNT(*) AS NB_TABLES FROM INFORMATION_SCHEMA.TABLES WHERE table_schema=@schema"

				V_SQL = JsonHelper.PS_Set_SHA256Hash(V_SQL)

				CX.ConnectionString = MyCX.ConnectionString

				da_Query = New MySqlDataAdapter(V_SQL, CX)
				da_Query.SelectCommand.Parameters.AddWithValue("@schema", aCX.Catalog)

				da_Query.Fill(dt_Result)

				' COUNT(*) always yields one row, so the guard only leaves Tables at 0 if the
				' adapter returned nothing.
				If (dt_Result.Rows.Count > 0) Then
					MyCX.Tables = CInt(dt_Result.Rows(0)("NB_TABLES"))
				End If

				V_SQL = "SELECT COUNT(*) AS NB_VUES FROM INFORMATION_SCHEMA.VIEWS WHERE table_schema=@schema"

				V_SQL = JsonHelper.PS_Set_SHA256Hash(V_SQL)

				' A fresh table is needed: filling the old one would append a second row and
				' column, and Rows(0)("NB_VUES") would then read the first row's DBNull.
				dt_Result = New DataTable
				da_Query = New MySqlDataAdapter(V_SQL, CX)
				da_Query.SelectCommand.Parameters.AddWithValue("@schema", aCX.Catalog)

				da_Query.Fill(dt_Result)

				If (dt_Result.Rows.Count > 0) Then
					MyCX.Views = CInt(dt_Result.Rows(0)("NB_VUES"))
				End If


			Catch ex As Exception
				' Failing here can leave Tables already set while Views stays 0.
				MyCX.ErrorCode = "RD-10662"
				MyCX.ErrorMessage = "ERREUR " & MyCX.ErrorCode & " : " & ex.Message
				Return MyCX
			End Try

		End Using

		Return MyCX

	End Function

	''' <summary>
	''' Lists every table and view of the schema named in the connection string as JSON rows
	''' (OBJECT_NAME, OBJECT_TYPE, OWNER), without ordering; GetListTable returns the same rows
	''' sorted.
	''' </summary>
	Public Function GetDBSchematic(CX As CX_MySQL_Info) As QueryAnswer

		Dim oMYSQLDATAADAPTER As MySqlDataAdapter
		oMYSQLDATAADAPTER = New MySqlDataAdapter
		Dim V_SQL As String
		V_SQL = String.Empty

		Dim oQueryAnswer As QueryAnswer
		oQueryAnswer = New QueryAnswer

		Dim com_Name As String
		com_Name = String.Empty

		Dim Database_Pos As Integer
		' 1-based InStr/Mid parsing. For "Server=h;Database=shop;Uid=u;Pwd=p;" the key starts at
		' 10, Mid from 19 gives "shop;Uid=…", the first ';' is at 5, so Mid(…,1,4) is "shop". With
		' no "database=" key InStr gives 0 and the name is read from the ninth character onward.
		Database_Pos = InStr(CX.ConnectionString.ToLower(), "database=")
		Dim SubConnectionString As String
		SubConnectionString = Mid(CX.ConnectionString, Database_Pos + 9)
		' With no ';' after the name the whole remainder is taken as the database name.
		If InStr(SubConnectionString, ";") = 0 Then
			com_Name = SubConnectionString
		Else
			com_Name = Mid(SubConnectionString, 1, InStr(SubConnectionString, ";") - 1)
		End If

		Try
			' For tables OWNER holds the storage engine, for views the schema name; @schema
			' appears twice and both occurrences take the one bound value.
			V_SQL = "SELECT TABLE_NAME AS OBJECT_NAME , 'TABLE' AS OBJECT_TYPE, ENGINE AS OWNER FROM INFORMATION_SCHEMA.TABLES WHERE table_schema=@schema
UNION	SELECT TABLE_NAME AS OBJECT_NAME , 'VIEW' AS OBJECT_TYPE, TABLE_SCHEMA AS OWNER FROM INFORMATION_SCHEMA.VIEWS WHERE table_schema=@schema"

			V_SQL = JsonHelper.PS_Set_SHA256Hash(V_SQL)

			Dim dt_Result As New DataTable
			' Left closed on purpose: Fill opens and closes it around the query.
			Dim cxCX As New MySqlConnection
			cxCX.ConnectionString = CX.ConnectionString
			oMYSQLDATAADAPTER = New MySqlDataAdapter(V_SQL, cxCX)
			oMYSQLDATAADAPTER.SelectCommand.Parameters.AddWithValue("@schema", com_Name)
			oMYSQLDATAADAPTER.Fill(dt_Result)
			oQueryAnswer.JsonContent = JsonHelper.PS_ConvertToJSON(dt_Result)
		Catch ex As Exception
			oQueryAnswer.ErrorCode = "MSC-00019"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
			oQueryAnswer.JsonContent = String.Empty
		Finally
			oMYSQLDATAADAPTER.Dispose()
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Same rows as GetDBSchematic but ordered, and with "[]" as JsonContent on failure so callers
	''' still receive a JSON array.
	''' </summary>
	Public Function GetListTable(CX As CX_MySQL_Info) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Try

			Using mySQLConnection As New MySqlConnection(CX.ConnectionString)

				Dim x As String = CX.ConnectionString
				Dim sDatabase As String
				Dim Database_Pos As Integer
				Dim IndexOfSemiColumn As Integer

				' 0-based parsing: for "Server=h;Database=shop;Uid=u;Pwd=p;" IndexOf gives 9, plus
				' 9 is 18, the next ';' is at 22, and Substring(18, 4) is "shop". With no ';'
				' after the name IndexOf returns -1, the negative length makes Substring throw,
				' and the method answers MSC-00004.
				Database_Pos = x.ToLower().IndexOf("database=") + 9
				IndexOfSemiColumn = x.IndexOf(";", Database_Pos)
				sDatabase = x.Substring(Database_Pos, IndexOfSemiColumn - Database_Pos)

				Dim myDataAdapter As New MySqlDataAdapter()

				' ORDER BY OBJECT_TYPE puts all 'TABLE' rows before 'VIEW' rows, each group sorted
				' by name.
				Dim myQuery As String = "SELECT TABLE_NAME AS OBJECT_NAME , 'TABLE' AS OBJECT_TYPE, ENGINE AS OWNER FROM INFORMATION_SCHEMA.TABLES WHERE table_schema=@schema
UNION	SELECT TABLE_NAME AS OBJECT_NAME , 'VIEW' AS OBJECT_TYPE, TABLE_SCHEMA AS OWNER FROM INFORMATION_SCHEMA.VIEWS WHERE table_schema=@schema ORDER BY OBJECT_TYPE, OBJECT_NAME"

				Dim myCommand As MySqlCommand = mySQLConnection.CreateCommand()

				Dim dt_Result As New DataTable
				myDataAdapter = New MySqlDataAdapter()

				myCommand.CommandText = JsonHelper.PS_Set_SHA256Hash(myQuery)
				myCommand.Parameters.AddWithValue("@schema", sDatabase)

				' Opened explicitly here; the Using block closes it on both success and exception.
				mySQLConnection.Open()

				myDataAdapter.SelectCommand = myCommand
				myDataAdapter.Fill(dt_Result)
				oQueryAnswer.JsonContent = JsonHelper.PS_ConvertToJSON(dt_Result)
				dt_Result.Dispose()
				myDataAdapter.Dispose()

			End Using
		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-00004"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Returns one JSON row per column of Table_Name with its name, data type, a display length and
	''' IS_NULLABLE.
	''' </summary>
	Public Function GetListColumns(CX As CX_MySQL_Info, Table_Name As String) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Try

			Using mySQLConnection As New MySqlConnection(CX.ConnectionString)
				Dim PartsTC() As String
				Dim i As Integer
				' Splits the connection string into key=value pairs; only pairs with exactly one
				' '=' are looked at and the first key equal to "database" (ignoring case and outer
				' spaces) wins. Without one, no schema filter is appended and columns of
				' same-named tables in every schema come back.
				PartsTC = CX.ConnectionString.Split(";")
				Dim sDatabase As String
				sDatabase = String.Empty
				Dim sSchema As String
				sSchema = String.Empty
				For i = 0 To PartsTC.Count - 1
					Dim Part() As String
					Part = PartsTC(i).Split("=")
					If Part.Count = 2 Then
						If LTrim(RTrim(Part(0))).ToLower() = "database" Then
							sDatabase = " AND TABLE_SCHEMA=@schema"
							sSchema = Part(1)
							Exit For
						End If
					End If
				Next

				Dim myDataAdapter As New MySqlDataAdapter()

				' LENGTH examples: an int column gives COLUMN_TYPE such as "int(11)", varchar(50)
				' gives "varchar(50)", decimal(10,2) gives "decimal(10,2)"; for types where
				' precision or scale is NULL (text, datetime) MySQL's CONCAT returns NULL.
				Dim myQuery As String = "SELECT COLUMN_NAME AS NAME, DATA_TYPE AS TYPE, 
	CASE WHEN DATA_TYPE IN ('tinyint','smallint','mediumint','int','bigint') THEN COLUMN_TYPE
		WHEN (DATA_TYPE='varchar') THEN CONCAT(DATA_TYPE,'(',CHARACTER_MAXIMUM_LENGTH,')')
		ELSE CONCAT(DATA_TYPE,'(',NUMERIC_PRECISION,',',NUMERIC_SCALE,')') END AS LENGTH, 
	IS_NULLABLE AS NULLABLE 
	FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME=@table" & sDatabase

				Dim myCommand As MySqlCommand = mySQLConnection.CreateCommand()

				Dim dt_Result As New DataTable
				myDataAdapter = New MySqlDataAdapter()

				myCommand.CommandText = JsonHelper.PS_Set_SHA256Hash(myQuery)
				myCommand.Parameters.AddWithValue("@table", Table_Name)
				' Bound even when the schema filter was not appended; the query then simply never
				' references it.
				myCommand.Parameters.AddWithValue("@schema", sSchema)

				mySQLConnection.Open()

				myDataAdapter.SelectCommand = myCommand
				myDataAdapter.Fill(dt_Result)
				oQueryAnswer.JsonContent = JsonHelper.PS_ConvertToJSON(dt_Result)
				dt_Result.Dispose()
				myDataAdapter.Dispose()

			End Using
		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-00009"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Returns the columns whose key is 'PRI'; a composite key yields several rows, in no
	''' guaranteed order. DATABASE() limits the lookup to the connection's default schema instead of
	''' parsing the string.
	''' </summary>
	Public Function GetListPrimaryColumns(CX As CX_MySQL_Info, Table_Name As String) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Try

			Using mySQLConnection As New MySqlConnection(CX.ConnectionString)
				Dim myDataAdapter As New MySqlDataAdapter()

				Dim myQuery As String = "SELECT COLUMN_NAME AS NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME=@table AND column_key='PRI' AND TABLE_SCHEMA=DATABASE()"

				Dim myCommand As MySqlCommand = mySQLConnection.CreateCommand()

				Dim dt_Result As New DataTable
				myDataAdapter = New MySqlDataAdapter()

				myCommand.CommandText = JsonHelper.PS_Set_SHA256Hash(myQuery)
				myCommand.Parameters.AddWithValue("@table", Table_Name)

				mySQLConnection.Open()

				myDataAdapter.SelectCommand = myCommand
				myDataAdapter.Fill(dt_Result)
				oQueryAnswer.JsonContent = JsonHelper.PS_ConvertToJSON(dt_Result)
				dt_Result.Dispose()
				myDataAdapter.Dispose()

			End Using
		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-00007"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Reads TABLE_ROWS, which for InnoDB tables is an estimate kept by MySQL rather than an exact
	''' count; an unknown table gives an empty array.
	''' </summary>
	Public Function GetNbRows(CX As CX_MySQL_Info, Table_Name As String) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Try

			Using mySQLConnection As New MySqlConnection(CX.ConnectionString)
				Dim myDataAdapter As New MySqlDataAdapter()

				Dim myQuery As String = "SELECT TABLE_ROWS AS NB FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME=@table AND TABLE_SCHEMA=DATABASE()"

				Dim myCommand As MySqlCommand = mySQLConnection.CreateCommand()

				Dim dt_Result As New DataTable
				myDataAdapter = New MySqlDataAdapter()

				myCommand.CommandText = JsonHelper.PS_Set_SHA256Hash(myQuery)
				myCommand.Parameters.AddWithValue("@table", Table_Name)

				mySQLConnection.Open()

				myDataAdapter.SelectCommand = myCommand
				myDataAdapter.Fill(dt_Result)
				oQueryAnswer.JsonContent = JsonHelper.PS_ConvertToJSON(dt_Result)
				dt_Result.Dispose()
				myDataAdapter.Dispose()

			End Using
		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-00010"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Creates a table holding only its key column, chosen by Table_Type; success leaves
	''' JsonContent empty, failure sets "[]" plus MSC-00012, so callers tell them apart by
	''' ErrorCode.
	''' </summary>
	Public Function AddTable(CX As CX_MySQL_Info, Table_Name As String, Table_Type As String) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Try

			Using mySQLConnection As New MySqlConnection(CX.ConnectionString)
				Dim myDataAdapter As New MySqlDataAdapter()

				Dim myQuery As String

				myQuery = String.Empty
				' "bu" gets an auto-increment integer ID, "sl" and "js" the same VARCHAR(20) ID,
				' "mt" a two-column key; any other value leaves myQuery empty and that empty text
				' is still executed.
				If Table_Type = "bu" Then
					myQuery = myQuery & "CREATE TABLE " & Fct_Quote_Name(Table_Name) & " (`ID` INT(11) NOT NULL AUTO_INCREMENT, PRIMARY KEY (`ID`))"
				ElseIf Table_Type = "sl" Then
					myQuery = myQuery & "CREATE TABLE " & Fct_Quote_Name(Table_Name) & " (`ID` VARCHAR(20) NOT NULL, PRIMARY KEY (`ID`))"
				ElseIf Table_Type = "js" Then
					myQuery = myQuery & "CREATE TABLE " & Fct_Quote_Name(Table_Name) & " (`ID` VARCHAR(20) NOT NULL, PRIMARY KEY (`ID`))"
				ElseIf Table_Type = "mt" Then
					myQuery = myQuery & "CREATE TABLE " & Fct_Quote_Name(Table_Name) & " (`GUID` VARCHAR(40) NOT NULL, `IDENTIFICATION_MATIERE` VARCHAR(20) NOT NULL, PRIMARY KEY (`GUID`, `IDENTIFICATION_MATIERE`))"
				End If

				Using da_Query As New MySqlDataAdapter(JsonHelper.PS_Set_SHA256Hash(myQuery), mySQLConnection)
					Using cmd As New MySqlCommand(JsonHelper.PS_Set_SHA256Hash(myQuery))
						cmd.Connection = mySQLConnection

						mySQLConnection.Open()
						cmd.ExecuteNonQuery()
						mySQLConnection.Close()
					End Using
				End Using

				oQueryAnswer.JsonContent = String.Empty
			End Using
		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-00012"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Builds one CREATE TABLE from a compact field list and executes it. Fields is '@'-separated;
	''' each field is ';'-separated with 0 = name, 1 = type, 2 = size or "null", 3 = "1" for
	''' nullable, 5 = "1" for primary key. Part 4 is not read, but fewer than six parts throws
	''' IndexOutOfRange and the answer is MSC-00021.
	''' </summary>
	Public Function CreateFullTable(CX As CX_MySQL_Info, NewTableName As String, Fields As String) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Try

			Dim myQuery As String
			myQuery = String.Empty
			myQuery = myQuery & "CREATE TABLE " & Fct_Quote_Name(NewTableName) & " ("

			Dim Array_Fields() As String
			Dim Array_Field() As String

			Array_Fields = Fields.Split("@")
			Dim Primary As String
			Dim Unique As String
			Primary = String.Empty
			Unique = String.Empty

			For i As Integer = 0 To Array_Fields.Count - 1
				' Empty segments, such as the one after a trailing '@', are skipped.
				If Array_Fields(i) = String.Empty Then
					Continue For
				End If

				Array_Field = Array_Fields(i).Split(";")
				Dim dbN As String
				dbN = JsonHelper.PS_Replace_ReservedWords(Array_Field(0))

				' Only one key column is kept: when several fields are flagged, the last one wins.
				If Array_Field(5) = "1" Then
					Primary = dbN
				End If
				myQuery = myQuery & Fct_Quote_Name(dbN) & " " & Array_Field(1)

				If Array_Field(2) <> "null" Then
					' Val reads the leading number only: "50" gives "(50)", "10,2" stops at the
					' comma and gives "(10)", and "abc" gives "(0)".
					myQuery = myQuery & "(" & Val(Array_Field(2)).ToString() & ")"
				End If
				' Example: "ID;int;null;0;x;1@NAME;varchar;50;1;x;0" builds "`ID` int NOT
				' NULL,`NAME` varchar(50) NULL," assuming PS_Replace_ReservedWords returns both
				' names unchanged.
				myQuery = myQuery & " "

				' Any value other than "1" makes the column NOT NULL.
				If Array_Field(3).ToLower() = "1" Then
					myQuery = myQuery & "NULL"
				Else
					myQuery = myQuery & "NOT NULL"
				End If
				' Each column ends with a comma; the PRIMARY KEY clause or the trim below absorbs
				' the last one.
				myQuery = myQuery & ","
			Next

			If Primary <> String.Empty Then
				myQuery = myQuery & "PRIMARY KEY (" & Fct_Quote_Name(Primary) & "))"
			Else
				' Without a key, the final character (the trailing comma) is cut and the column
				' list closed.
				myQuery = myQuery.Substring(0, myQuery.Length - 1) & ")"
			End If
			myQuery = myQuery & Unique

			myQuery = JsonHelper.PS_Set_SHA256Hash(myQuery)

			Dim dt_Result As New DataTable
			Using cxCX As New MySqlConnection
			cxCX.ConnectionString = CX.ConnectionString

			Using da_Query As New MySqlDataAdapter(myQuery, cxCX)
				Using cmd As New MySqlCommand(myQuery)
					cmd.Connection = cxCX
					cxCX.Open()
					cmd.ExecuteNonQuery()
					cxCX.Close()
				End Using
			End Using
			End Using

			oQueryAnswer.JsonContent = String.Empty

		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-00021"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Drops the named table; a missing table makes MySQL raise an error, reported as MSC-00014.
	''' </summary>
	Public Function DelTable(CX As CX_MySQL_Info, Table_Name As String) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Try
			Dim myQuery As String
			myQuery = "DROP TABLE " & Fct_Quote_Name(Table_Name)
			myQuery = JsonHelper.PS_Set_SHA256Hash(myQuery)

			Using CX_USED As New MySqlConnection
			CX_USED.ConnectionString = CX.ConnectionString

			Using Da_Query As New MySqlDataAdapter(myQuery, CX_USED)
				Using cmd As New MySqlCommand(myQuery)
					cmd.Connection = CX_USED
					CX_USED.Open()
					cmd.ExecuteNonQuery()
					CX_USED.Close()
				End Using
			End Using
			End Using

			oQueryAnswer.JsonContent = String.Empty
		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-00014"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Applies a batch of column changes described as a JSON array of eCOLUMN. Every entry adds one
	''' ALTER TABLE statement ending in ';' and the whole batch goes out in one ExecuteNonQuery, so
	''' statements before a failing one are already applied. Building errors give MSC-00017,
	''' execution errors MSC-00018.
	''' </summary>
	Public Function UpdateColumns(CX As CX_MySQL_Info, Table_Name As String, Columns As String) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Dim aCol() As eCOLUMN
		' Deserialised before the Try, so malformed JSON throws to the caller; a JSON null leaves
		' aCol Nothing and fails inside the Try on aCol.Length.
		aCol = JsonConvert.DeserializeObject(Of eCOLUMN())(Columns)
		Dim myQuery As String
		myQuery = String.Empty

		Try
			Dim DT As New DataColumn

			Dim i As Integer
			Dim curCol As eCOLUMN
			For i = 0 To aCol.Length - 1
				curCol = aCol(i)
				' Actions other than "new", "drop" and "alter" add nothing to the batch.
				If curCol.ColumnAction = "new" Then
					myQuery = myQuery & "ALTER TABLE " & Fct_Quote_Name(Table_Name) & " ADD COLUMN " & Fct_Quote_Name(curCol.ColumnName) & " "
					myQuery = myQuery & Fct_Write_Type(curCol.ColumnType, curCol.ColumnSize)
					' Only "NO", in any case, gives NOT NULL; "YES", an empty string or anything
					' else gives NULL.
					If curCol.ColumnNullable.ToUpper() = "NO" Then
						myQuery = myQuery & " NOT NULL"
					Else
						myQuery = myQuery & " NULL"
					End If

					If curCol.ColumnDefault <> String.Empty Then
						' The default is always written as a quoted string literal, escaped by
						' MySqlHelper.EscapeString, so a numeric default such as 5 becomes '5'.
						myQuery = myQuery & " DEFAULT '" & MySqlHelper.EscapeString(curCol.ColumnDefault) & "'"
					End If

					myQuery = myQuery & ";"
				ElseIf curCol.ColumnAction = "drop" Then
					myQuery = myQuery & "ALTER TABLE " & Fct_Quote_Name(Table_Name) & " DROP COLUMN " & Fct_Quote_Name(curCol.ColumnName) & ";"
				ElseIf curCol.ColumnAction = "alter" Then
					' The column name is given as both old and new name, so CHANGE COLUMN here
					' keeps the name and only redefines type, nullability and default.
					myQuery = myQuery & "ALTER TABLE " & Fct_Quote_Name(Table_Name) & " CHANGE COLUMN " & Fct_Quote_Name(curCol.ColumnName) & " " & Fct_Quote_Name(curCol.ColumnName)
					myQuery = myQuery & Fct_Write_Type(curCol.ColumnType, curCol.ColumnSize)
					If curCol.ColumnNullable.ToUpper() = "NO" Then
						myQuery = myQuery & " NOT NULL"
					Else
						myQuery = myQuery & " NULL"
					End If

					If curCol.ColumnDefault <> String.Empty Then
						myQuery = myQuery & " DEFAULT '" & MySqlHelper.EscapeString(curCol.ColumnDefault) & "'"
					End If

					myQuery = myQuery & ";"
				End If
			Next

			myQuery = JsonHelper.PS_Set_SHA256Hash(myQuery)

			Using tSQL As New MySqlConnection
			tSQL.ConnectionString = CX.ConnectionString
			Dim cmd As New MySqlCommand
			cmd.Connection = tSQL
			cmd.CommandType = CommandType.Text

			' The Return inside this Catch still leaves through End Using, so the connection is
			' disposed.
			Try
				'Open Connection.
				cmd.Connection.Open()

				'Execute Command.
				cmd.CommandText = myQuery
				cmd.ExecuteNonQuery()

				'Close Connection

				cmd.Connection.Close()
			Catch ex As Exception
				oQueryAnswer.JsonContent = "[]"
				oQueryAnswer.ErrorCode = "MSC-00018"
				oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
				Return oQueryAnswer
			End Try
			End Using

			oQueryAnswer.JsonContent = String.Empty
		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-00017"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Wraps a name in backticks and doubles any backtick inside it, as MySQL requires: a`b becomes
	''' `a``b`.
	''' </summary>
	Private Function Fct_Quote_Name(Name As String) As String
		Return "`" & Replace(Name, "`", "``") & "`"
	End Function

	''' <summary>
	''' Translates a column type name into MySQL DDL. ColumnSize is inserted verbatim, so "numeric"
	''' with "10,2" gives DECIMAL(10,2); an unlisted type such as "date" is returned unchanged with
	''' no size.
	''' </summary>
	Private Function Fct_Write_Type(ColumnType As String, ColumnSize As String)

		Select Case ColumnType
			Case "ntext"
				Return "TEXT" ' MySQL texte de 65 000 octets --> LONGTEXT : 4 Go
			Case "char"
				Return "CHAR(" & ColumnSize & ")"
			Case "float"
				Return "FLOAT(" & ColumnSize & ")"
			Case "real"
				Return "DOUBLE"
			Case "numeric"
				Return "DECIMAL(" & ColumnSize & ")" ' MySQL = NUMERIC(M,D) ou DECIMAL(M,D) M : 1...65 (nb digits sans le signe et/ou point décimal), D : le nombre de décimales 0...30
			Case "decimal"
				Return "DECIMAL(" & ColumnSize & ")" ' MySQL = NUMERIC(M,D) ou DECIMAL(M,D) M : 1...65 (nb digits sans le signe et/ou point décimal), D : le nombre de décimales 0...30
			Case "bigint"
				Return "BIGINT"
			Case "int"
				Return "INT"
			Case "tinyint"
				Return "TINYINT"
			Case "datetime"
				Return "DATETIME"
			Case "varchar"
				Return "VARCHAR(" & ColumnSize & ")"
		End Select

		Return ColumnType

	End Function

	Public Function CheckExecSqlScript(CX As CX_MySQL_Info, Script As String, Exec As Boolean) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Try

			Dim Lignes() As String
			' Splitting on LF only leaves a CR on each line of a CRLF script; Trim removes spaces
			' only, so "GO" followed by CR is not recognised and a line holding only CR is kept.
			Lignes = Script.Split(vbLf)
			Dim SQL_Comment As String
			SQL_Comment = "/*"
			Dim StatementWithoutComment As String
			StatementWithoutComment = String.Empty
			Dim l As Integer
			For l = 0 To Lignes.Length - 1
				Dim Ligne As String
				Ligne = CStr(Lignes.GetValue(l))
				If Ligne.IndexOf(SQL_Comment) = 0 Then
					Continue For
				End If

				If Trim(Ligne) = String.Empty Then
					Continue For
				End If

				If Trim(Ligne).ToUpper() = "GO" Then
					StatementWithoutComment &= ";"
				Else
					StatementWithoutComment &= Ligne & vbLf
				End If
			Next
			StatementWithoutComment = JsonHelper.PS_Set_SHA256Hash(StatementWithoutComment)

			Dim mySQL As New MySqlConnection
			mySQL.ConnectionString = CX.ConnectionString
			Dim cmd As New MySqlCommand
			cmd.Connection = mySQL
			cmd.CommandType = CommandType.Text

			Dim SQL_Order As String
			SQL_Order = StatementWithoutComment

			Dim Statements() As String
			' A ';' inside a string literal also splits here, so scripts must keep ';' out of
			' literals.
			Statements = SQL_Order.Split(";")

			Try

				'Open Connection.
				cmd.Connection.Open()

				For k As Integer = 0 To Statements.Length - 1
					' With Exec False every piece is sent with "_" in front of it.
					If Exec = False Then
						cmd.CommandText = "_" & Statements.GetValue(k)
					Else
						cmd.CommandText = Statements.GetValue(k)
					End If
					' Only pieces that are exactly empty (or "_" when Exec is False) are skipped;
					' a piece holding only a line feed, such as the one after a final ';', is
					' still sent.
					If ((cmd.CommandText <> String.Empty) And (cmd.CommandText <> "_")) Then
						cmd.ExecuteNonQuery()
					End If
				Next

				'Close Connection
				cmd.Connection.Close()

				oQueryAnswer.JsonContent = String.Empty
				Return oQueryAnswer
			Catch ex As Exception
				oQueryAnswer.JsonContent = "[]"
				' Failures while running the statements give MSC-00019, failures while preparing
				' give MSC-00020; the Finally disposes command and connection on both paths,
				' including the successful Return.
				oQueryAnswer.ErrorCode = "MSC-00019"
				oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
			Finally
				cmd.Dispose()
				mySQL.Dispose()
			End Try
		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-00020"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Runs a raw request and picks the path by RequestType: "select" and "count" return rows as
	''' JSON, "update", "insert" and "drop" return the affected-row count. Any other RequestType
	''' runs nothing and returns an empty QueryAnswer.
	''' </summary>
	Public Function ExecSqlRequest(CX As CX_MySQL_Info, Request As String, RequestType As String, nolimit As Boolean) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Try
			Dim da_Query As New MySqlDataAdapter

			Dim SQL_REQUEST As String
			SQL_REQUEST = JsonHelper.PS_Set_SHA256Hash(Request)

			CX.ConnectionString = CX.ConnectionString & ";charset=utf8"

			If RequestType = "select" Or RequestType = "count" Then
				' The caller's string was already extended above, so this connection carries the
				' charset suffix twice.
				Using cx_SELECT As New MySqlConnection(CX.ConnectionString & ";charset=utf8")

					Dim com_select As MySqlCommand
					com_select = cx_SELECT.CreateCommand()

					Dim dt_Result As New DataTable
					da_Query = New MySqlDataAdapter()

					com_select.CommandText = SQL_REQUEST

					cx_SELECT.Open()

					da_Query.SelectCommand = com_select
					da_Query.Fill(dt_Result)

					' nolimit chooses between the two JsonHelper converters.
					If (nolimit) Then
						oQueryAnswer.JsonContent = JsonHelper.PS_ConvertToJSON_NO_LIMIT(dt_Result)
					Else
						oQueryAnswer.JsonContent = JsonHelper.PS_ConvertToJSON(dt_Result)
					End If

					dt_Result.Dispose()
					da_Query.Dispose()
				End Using
			ElseIf RequestType = "update" Or RequestType = "insert" Or RequestType = "drop" Then

				Using cx_EXECUTE As New MySqlConnection(CX.ConnectionString)
					Using cmd As New MySqlCommand(SQL_REQUEST)
						cmd.Connection = cx_EXECUTE
						cx_EXECUTE.Open()
						Dim i As Integer = cmd.ExecuteNonQuery()
						cx_EXECUTE.Close()
						' Three affected rows give [{"RETURNED_VALUE":3}].
						oQueryAnswer.JsonContent = "[{""RETURNED_VALUE"":" & i.ToString() & "}]"
					End Using
				End Using
			End If


		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-00016"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function


	''' <summary>
	''' Serves table data in pages. With from and size both empty it first reads the whole table
	''' and, if any row exists, returns that row's SQLSCRIPT column as JsonContent with InfoMessage
	''' "DRIVE_HELPER"; a table without that column throws and answers MSC-00015.
	''' </summary>
	Function getFullCSV(CX As CX_MySQL_Info, Table As String, RequestType As String, from As String, size As String) As QueryAnswer

		Dim V_SQL As String
		V_SQL = String.Empty

		Dim aDataAdapter As New MySqlDataAdapter

		Dim oQueryAnswer As QueryAnswer
		oQueryAnswer = New QueryAnswer

		Try

			Using myCX As New MySqlConnection(CX.ConnectionString & ";charset=utf8")
				Dim dt_result As New DataTable
				aDataAdapter = New MySqlDataAdapter
				Dim cmd As MySqlCommand = myCX.CreateCommand()

				If from = String.Empty And size = String.Empty Then
					V_SQL = "SELECT * FROM " & Fct_Quote_Name(Table)

					V_SQL = JsonHelper.PS_Set_SHA256Hash(V_SQL)

					cmd.CommandText = V_SQL
					myCX.Open()
					aDataAdapter.SelectCommand = cmd
					aDataAdapter.Fill(dt_result)
					If dt_result.Rows.Count > 0 Then
						oQueryAnswer.InfoMessage = "DRIVE_HELPER"
						oQueryAnswer.JsonContent = dt_result.Rows(0).Item("SQLSCRIPT").ToString()
						dt_result.Dispose()
						aDataAdapter.Dispose()
						Return oQueryAnswer
					End If
					' With no rows the code falls through to the paged query; Val("") is 0, so the
					' result is LIMIT 0 OFFSET 0, an empty set.
					myCX.Close()
				End If

				' from "20" and size "10" give LIMIT 10 OFFSET 20; non-numeric text gives 0.
				V_SQL = "SELECT * FROM " & Fct_Quote_Name(Table) & " LIMIT " & CLng(Val(size)).ToString() & " OFFSET " & CLng(Val(from)).ToString()

				V_SQL = JsonHelper.PS_Set_SHA256Hash(V_SQL)

				cmd.CommandText = V_SQL
				myCX.Open()
				aDataAdapter.SelectCommand = cmd
				aDataAdapter.Fill(dt_result)
				oQueryAnswer.InfoMessage = String.Empty
				oQueryAnswer.JsonContent = JsonHelper.PS_ConvertToJSON_NO_LIMIT(dt_result)
				dt_result.Dispose()
				aDataAdapter.Dispose()
				Return oQueryAnswer
			End Using
		Catch ex As Exception
			oQueryAnswer.ErrorCode = "MSC-00015"
			' Unlike the other methods, the message carries both ex.Message and the full exception
			' text, joined by "###" and passed through PS_Replace; JsonContent is left untouched.
			oQueryAnswer.ErrorMessage = JsonHelper.PS_Replace(ex.Message & "###" & ex.ToString())
			Return oQueryAnswer
		Finally
			aDataAdapter.Dispose()
		End Try
	End Function

	''' <summary>
	''' Bulk-loads the file at Path into TableName with MySqlBulkLoader, using Separator between
	''' fields and LF between lines, and skips one header line when Header is set. Match lists
	''' "tableColumn;fileColumn;position" triples separated by '@'; entries without exactly three
	''' parts are ignored.
	''' </summary>
	Function InsertData(CX As CX_MySQL_Info, TableName As String, Match As String, Separator As String, Header As Boolean, Guid_Company As String, Path As String) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Try
			Dim PartsTC() As String
			Dim tstCount As Integer

			Using MySQLCX As New MySqlConnection(CX.ConnectionString)
				Dim bulk As MySqlBulkLoader
				bulk = New MySqlBulkLoader(MySQLCX)
				bulk.TableName = TableName
				bulk.FieldTerminator = Separator
				bulk.LineTerminator = vbLf
				bulk.FileName = Path
				If Header Then
					bulk.NumberOfLinesToSkip = 1
				End If
				bulk.Columns.Clear()

				PartsTC = Match.Split("@")

				Dim Cols() As String
				' Slots 0 to 500 are indexed by file position, so columns are listed in file
				' order. A duplicate position overwrites the earlier one, and a position above 500
				' or non-numeric throws (MSC-00020).
				Cols = New String(500) {}
				For Each i As String In PartsTC
					Dim aCol As MATCHING
					aCol = New MATCHING
					Dim Parts() As String
					Parts = i.Split(";")
					If Parts.Length = 3 Then
						aCol.COLDATA = Parts(0)
						aCol.COLFILE = Parts(1)
						aCol.COLFILEPOS = Parts(2)

						Cols.SetValue(aCol.COLDATA, CInt(aCol.COLFILEPOS))
					End If
				Next

				For tstCount = 0 To 500
					' Unset slots hold Nothing, which VB string comparison treats as equal to
					' String.Empty, so they are skipped.
					If Cols(tstCount) <> String.Empty Then
						' The loader assigns file fields to the listed columns in order, so with
						' "ID;Code;0@NAME;Nom;2" the list is ID, NAME and the file's second field
						' fills NAME.
						bulk.Columns.Add(JsonHelper.PS_Replace_ReservedWords(Cols(tstCount)))
					End If
				Next

				bulk.Load()

			End Using

			' Success returns a QueryAnswer with nothing set.
			Return oQueryAnswer
		Catch ex As Exception
			oQueryAnswer.ErrorCode = "MSC-00020"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
			Return oQueryAnswer
		End Try
	End Function

	''' <summary>
	''' Runs Request as given and returns the rows as JSON, or "[]" with MSC-00002.
	''' </summary>
	Public Function Select_Query(CX As CX_MySQL_Info, Request As String) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Try

			Dim da_Query As New MySqlDataAdapter

			CX.ConnectionString = CX.ConnectionString & ";charset=utf8"

			Using cx_SELECT As New MySqlConnection(CX.ConnectionString)

				Dim com_select As MySqlCommand
				com_select = cx_SELECT.CreateCommand()

				Dim dt_Result As New DataTable
				da_Query = New MySqlDataAdapter()

				com_select.CommandText = JsonHelper.PS_Set_SHA256Hash(Request)

				cx_SELECT.Open()

				da_Query.SelectCommand = com_select
				da_Query.Fill(dt_Result)
				oQueryAnswer.JsonContent = JsonHelper.PS_ConvertToJSON(dt_Result)
				dt_Result.Dispose()
				da_Query.Dispose()

			End Using
		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-00002"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Executes Request with ExecuteNonQuery; JsonContent is "[]" whether or not rows changed, so
	''' only ErrorCode shows failure.
	''' </summary>
	Public Function Update_Query(CX As CX_MySQL_Info, Request As String) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Try

			CX.ConnectionString = CX.ConnectionString & ";charset=utf8"

			Using SQLITE_CX As New MySqlConnection(CX.ConnectionString)
				Dim da_Query As New MySqlDataAdapter

				Dim cmd As MySqlCommand
				cmd = SQLITE_CX.CreateCommand()
				cmd.CommandText = JsonHelper.PS_Set_SHA256Hash(Request)
				SQLITE_CX.Open()
				cmd.ExecuteNonQuery()
				SQLITE_CX.Close()
				oQueryAnswer.JsonContent = "[]"
				da_Query.Dispose()

			End Using
		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-00003"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Same as Update_Query, reporting MSC-00015 on failure.
	''' </summary>
	Public Function Insert_Query(CX As CX_MySQL_Info, Request As String) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Try

			CX.ConnectionString = CX.ConnectionString & ";charset=utf8"

			Using SQLITE_CX As New MySqlConnection(CX.ConnectionString)
				Dim da_Query As New MySqlDataAdapter

				Dim cmd As MySqlCommand
				cmd = SQLITE_CX.CreateCommand()
				cmd.CommandText = JsonHelper.PS_Set_SHA256Hash(Request)
				SQLITE_CX.Open()
				cmd.ExecuteNonQuery()
				SQLITE_CX.Close()
				oQueryAnswer.JsonContent = "[]"
				da_Query.Dispose()

			End Using
		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-00015"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Searches a table with a JSON array of {"Column","Key"} objects. Each entry adds its quoted
	''' column to a DISTINCT select list and a CAST(column AS CHAR) LIKE test on the key; parse and
	''' query failures both report MSC-02102.
	''' </summary>
	Public Function Search_Query(CX As CX_MySQL_Info, Table As String, Search As String) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Dim Condition As String
		Dim FullSearch As String
		Condition = String.Empty
		FullSearch = String.Empty

		Try
			Dim joSearch As JToken = JArray.Parse(Search)

			Dim jaSearch As List(Of JToken) = joSearch.Children().ToList

			If jaSearch.Count > 0 Then

				For Each oToken In jaSearch
					Dim Column As String
					Dim Key As String
					Column = String.Empty
					Key = String.Empty

					For Each prop As JProperty In oToken
						prop.CreateReader()
						If prop.Name.ToString() = "Column" Then
							Column = CType(prop.Value, String)
						ElseIf prop.Name.ToString() = "Key" Then
							Key = CType(prop.Value, String)
						End If
					Next

					FullSearch &= Fct_Quote_Name(Column) & ","

					If Key = String.Empty Then
						' An empty Key leaves the LIKE without a pattern, so this clause only
						' parses when text follows it, such as the closing 'test' literal when it
						' is the last entry.
						Condition &= "CAST(" & Fct_Quote_Name(Column) & " AS CHAR) LIKE "
					Else
						' With Key "ab" the clause is CAST(`col` AS CHAR) LIKE '%ab%' OR, with the
						' key escaped by MySqlHelper.EscapeString.
						Condition &= "CAST(" & Fct_Quote_Name(Column) & " AS CHAR) LIKE '%" & MySqlHelper.EscapeString(Key) & "%' OR "
					End If

				Next
			End If
		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-02102"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
			Return oQueryAnswer
		End Try

		Try
			' The lists are passed to PS_Replace along with their trailing separator before use.
			Condition = JsonHelper.PS_Replace(Condition, "OR")
			FullSearch = JsonHelper.PS_Replace(FullSearch, ",")

			Dim V_SQL As String

			CX.ConnectionString = CX.ConnectionString & ";charset=utf8"

			Using cx_Temp As New MySqlConnection(CX.ConnectionString)

				Dim DataAdapt As MySqlDataAdapter
				DataAdapt = New MySqlDataAdapter
				V_SQL = String.Empty

				Dim cmd As MySqlCommand
				cmd = cx_Temp.CreateCommand()

				Dim dt_Result As New DataTable
				DataAdapt = New MySqlDataAdapter

				' The WHERE text ends with the literal 'test', appended after whatever Condition
				' holds.
				V_SQL = "SELECT DISTINCT " & FullSearch & " FROM " & Fct_Quote_Name(Table) & " WHERE " & Condition & " 'test'"
				V_SQL = JsonHelper.PS_Set_SHA256Hash(V_SQL)

				cmd.CommandText = V_SQL

				cx_Temp.Open()

				DataAdapt.SelectCommand = cmd
				DataAdapt.Fill(dt_Result)
				oQueryAnswer.JsonContent = JsonHelper.PS_ConvertToJSON(dt_Result)
				dt_Result.Dispose()
				DataAdapt.Dispose()

			End Using
		Catch ex As Exception
			oQueryAnswer.JsonContent = "[]"
			oQueryAnswer.ErrorCode = "MSC-02102"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Fetches one record by running QUERY_DESCRI.Request after backticks are stripped by
	''' PS_Replace_Reserved_Words. An empty PK_value returns MSC-00011 before any connection opens,
	''' with a message naming the key column.
	''' </summary>
	Public Function Select_A_Record(CX As CX_MySQL_Info, QUERY_DESCRI As CX_REQUEST) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Dim optimChars As CX_REQUEST

		' Called outside the Try, so an exception here reaches the caller.
		optimChars = PS_Replace_Reserved_Words(QUERY_DESCRI)

		Try

			If optimChars.PK_value = String.Empty Then
				oQueryAnswer.ErrorMessage = "VEUILLEZ RENSEIGNER UNE VALEUR POUR : " & optimChars.PK
				oQueryAnswer.ErrorCode = "MSC-00011"
				Return oQueryAnswer
			End If

			CX.ConnectionString &= ";charset=utf8"

			Using SQLITE_CX As New MySqlConnection(CX.ConnectionString)
				Dim da_Query As New MySqlDataAdapter

				Dim cmd As MySqlCommand
				cmd = SQLITE_CX.CreateCommand()

				Dim dt_Result As New DataTable

				cmd.CommandText = JsonHelper.PS_Set_SHA256Hash(optimChars.Request)

				SQLITE_CX.Open()

				da_Query.SelectCommand = cmd
				da_Query.Fill(dt_Result)

				oQueryAnswer.JsonContent = JsonHelper.PS_ConvertToJSON(dt_Result)

				dt_Result.Dispose()
				da_Query.Dispose()

			End Using
		Catch ex As Exception
			oQueryAnswer.JsonContent = String.Empty
			oQueryAnswer.ErrorCode = "MSC-00013"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Saves one record. An empty PK_value means insert; otherwise the update runs first and, when
	''' it touches no row, the insert is tried instead. Messages build up across the steps, so
	''' ErrorMessage can read as a trail of what happened.
	''' </summary>
	Public Function Update_A_Record(CX As CX_MySQL_Info, QUERY_DESCRI As CX_REQUEST) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Dim SQLITE_CX As New MySqlConnection
		SQLITE_CX.ConnectionString = CX.ConnectionString

		Dim myRes As Integer
		myRes = 0

		Dim optimChars As CX_REQUEST
		optimChars = PS_Replace_Reserved_Words(QUERY_DESCRI)

		If optimChars.PK_value = String.Empty Then
			oQueryAnswer.ErrorMessage = "LA VALEUR DE CLE PRIMAIRE EST VIDE : DEMANDE D'UNE INSERTION"

			Try

				' The same command and the same open connection serve both the insert and
				' LAST_INSERT_ID(), which MySQL tracks per connection; on another connection it
				' would not see this insert.
				Using cmd As New MySqlCommand(JsonHelper.PS_Set_SHA256Hash(optimChars.InsertRequest))
					cmd.Connection = SQLITE_CX
					SQLITE_CX.Open()
					myRes = cmd.ExecuteNonQuery()
					If myRes > 0 Then
						cmd.CommandText = "select LAST_INSERT_ID();"
						' LAST_INSERT_ID() gives 0 when the table has no auto-increment column, so
						' JsonContent is then "0".
						Dim insertedid As String = CType(cmd.ExecuteScalar(), String)
						oQueryAnswer.JsonContent = insertedid
						' MSC-00000 is set only when the insert reports rows; otherwise ErrorCode
						' stays empty.
						oQueryAnswer.ErrorCode = "MSC-00000"
						oQueryAnswer.ErrorMessage = oQueryAnswer.ErrorMessage & "INSERTION REUSSIE"
					End If
					SQLITE_CX.Close()
				End Using
			Catch ex As Exception
				oQueryAnswer.JsonContent = String.Empty
				oQueryAnswer.ErrorCode = "MSC-00014"
				oQueryAnswer.ErrorMessage = oQueryAnswer.ErrorMessage & "ERREUR LORS DE L'INSERTION : " & ex.Message
			Finally
				SQLITE_CX.Dispose()
			End Try

		Else
			Try

				' After PS_Set_SHA256Hash returns the text, every "entier" in it is replaced by
				' "int" before it runs.
				Using cmd As New MySqlCommand(Replace(JsonHelper.PS_Set_SHA256Hash(optimChars.Request), "entier", "int"))
					cmd.Connection = SQLITE_CX
					SQLITE_CX.Open()
					myRes = cmd.ExecuteNonQuery()
					SQLITE_CX.Close()
				End Using

				' Zero or -1 affected rows switch to the insert; ErrorCode MSC-00011 and the
				' insert text are set before trying it.
				If (myRes = 0) Or (myRes = -1) Then
					Try
						oQueryAnswer.ErrorCode = "MSC-00011"
						oQueryAnswer.ErrorMessage = "MISE A JOUR OK MAIS 0 RECORD CONCERNE, TENTATIVE D'INSERTION" & vbCrLf & JsonHelper.PS_Set_SHA256Hash(optimChars.InsertRequest)
						Using cmdINS As New MySqlCommand(JsonHelper.PS_Set_SHA256Hash(optimChars.InsertRequest))
							cmdINS.Connection = SQLITE_CX
							' A closed MySqlConnection can be opened again, so the same connection
							' serves the fallback insert.
							SQLITE_CX.Open()
							myRes = cmdINS.ExecuteNonQuery()
							SQLITE_CX.Close()
						End Using
						If myRes > 0 Then
							oQueryAnswer.ErrorMessage = oQueryAnswer.ErrorMessage & "INSERTION REUSSIE"
						End If
					Catch ex As Exception
						' An insert failure is only appended to the message; ErrorCode stays
						' MSC-00011.
						oQueryAnswer.ErrorMessage = oQueryAnswer.ErrorMessage & "ERREUR LORS DE L'INSERTION : " & ex.Message
					End Try

				End If

			Catch ex As Exception
				oQueryAnswer.JsonContent = String.Empty
				oQueryAnswer.ErrorCode = "MSC-00013"
				oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
			Finally
				SQLITE_CX.Dispose()
			End Try
		End If

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Runs the list request from QUERY_DESCRI and returns all rows as JSON; on failure JsonContent
	''' is an empty string with MSC-00006.
	''' </summary>
	Public Function Select_List_Records(CX As CX_MySQL_Info, QUERY_DESCRI As CX_REQUEST) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Dim optimChars As CX_REQUEST

		optimChars = PS_Replace_Reserved_Words(QUERY_DESCRI)


		Try

			CX.ConnectionString = CX.ConnectionString & ";charset=utf8"

			Using SQLITE_CX As New MySqlConnection(CX.ConnectionString)

				Dim SELECT_LIST As MySqlCommand
				SELECT_LIST = SQLITE_CX.CreateCommand()

				Dim dt_Result As New DataTable
				Dim DataAdapt As New MySqlDataAdapter()

				SELECT_LIST.CommandText = JsonHelper.PS_Set_SHA256Hash(optimChars.Request)

				SQLITE_CX.Open()

				DataAdapt.SelectCommand = SELECT_LIST
				DataAdapt.Fill(dt_Result)
				oQueryAnswer.JsonContent = JsonHelper.PS_ConvertToJSON(dt_Result)
				dt_Result.Dispose()
				DataAdapt.Dispose()

			End Using
		Catch ex As Exception
			oQueryAnswer.JsonContent = String.Empty
			oQueryAnswer.ErrorCode = "MSC-00006"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Same steps as Select_List_Records, reporting MSC-00008 on failure.
	''' </summary>
	Public Function Select_Datagrid_Records(CX As CX_MySQL_Info, QUERY_DESCRI As CX_REQUEST) As QueryAnswer

		Dim oQueryAnswer As New QueryAnswer

		Dim optimChars As CX_REQUEST

		optimChars = PS_Replace_Reserved_Words(QUERY_DESCRI)


		Try

			CX.ConnectionString = CX.ConnectionString & ";charset=utf8"

			Using SQLITE_CX As New MySqlConnection(CX.ConnectionString)

				Dim SELECT_LIST As MySqlCommand
				SELECT_LIST = SQLITE_CX.CreateCommand()

				Dim dt_Result As New DataTable
				Dim DataAdapt As New MySqlDataAdapter()

				SELECT_LIST.CommandText = JsonHelper.PS_Set_SHA256Hash(optimChars.Request)

				SQLITE_CX.Open()

				DataAdapt.SelectCommand = SELECT_LIST
				DataAdapt.Fill(dt_Result)
				oQueryAnswer.JsonContent = JsonHelper.PS_ConvertToJSON(dt_Result)
				dt_Result.Dispose()
				DataAdapt.Dispose()

			End Using
		Catch ex As Exception
			oQueryAnswer.JsonContent = String.Empty
			oQueryAnswer.ErrorCode = "MSC-00008"
			oQueryAnswer.ErrorMessage = "ERREUR " & oQueryAnswer.ErrorCode & " : " & ex.Message
		End Try

		Return oQueryAnswer

	End Function

	''' <summary>
	''' Removes the backticks around each listed column name, the table name and the primary key in
	''' both Request and InsertRequest, so "`NAME`" becomes NAME. Replace matches exactly and
	''' case-sensitively, so only occurrences written with the same case are changed.
	''' </summary>
	Private Function PS_Replace_Reserved_Words(rq As CX_REQUEST) As CX_REQUEST


		Dim j As Integer
		' A DB_Columns that is Nothing throws here.
		For j = 0 To rq.DB_Columns.Count - 1
			Dim CurCol As COLUMN_DESCRI
			Dim dbC As String
			CurCol = rq.DB_Columns(j)
			dbC = CurCol.ColumnName
			rq.Request = Replace(rq.Request, "`" & dbC & "`", dbC)
			rq.InsertRequest = Replace(rq.InsertRequest, "`" & dbC & "`", dbC)
		Next

		rq.Request = Replace(rq.Request, "`" & rq.Table & "`", rq.Table)
		rq.InsertRequest = Replace(rq.InsertRequest, "`" & rq.Table & "`", rq.Table)
		rq.Request = Replace(rq.Request, "`" & rq.PK & "`", rq.PK)
		rq.InsertRequest = Replace(rq.InsertRequest, "`" & rq.PK & "`", rq.PK)

		Return rq

	End Function
#End Region

End Class
