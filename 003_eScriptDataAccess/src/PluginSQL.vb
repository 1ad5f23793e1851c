Imports System.Data.SqlClient
Imports RestSharp
Imports System.IO
Imports System.Web
Imports System.Text.RegularExpressions
Imports System.Data.SqlTypes
Imports LumenWorks.Framework
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Web.Script.Serialization
Imports System.Web.Script
Imports System.Security.Cryptography
''' <summary>
''' Description of PluginSQL.
''' </summary>
Public Class PluginSQL
    Implements IDisposable

#Region "Standard Functions and Procedures"

#Region "Dispose"

	' To detect redundant calls
	Private disposedValue As Boolean = False

	' IDisposable
	''' <summary>
	''' Standard Dispose
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) below.
		Dispose(True)
		' Dispose(True) has already set the flag, so skipping finalization only spares the runtime
		' extra work for an object that needs no further cleanup.
		GC.SuppressFinalize(Me)
	End Sub

	''' <summary>
	''' Another Standard Dispose
	''' </summary>
	''' <param name="disposing">Boolean</param>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' Only records that disposal happened; the class keeps no connection or other resource in
		' fields, because each method below opens and releases its own SqlConnection.
		If Me.disposedValue Then
            'do nothing
        Else
			Me.disposedValue = True
		End If
	End Sub

#End Region

#End Region


	#Region "Good Connection ?"

	''' <summary>
	''' Holds the four raw values that InitCX splices into a connection string; the parameterless
	''' constructor sets each to an empty string, so a partly filled instance still concatenates.
	''' </summary>
	<Serializable()>
        Public Class CX_DESCRIPTION
			Public Server, Catalog, Cx_User, Cx_Pwd As String

			Public Sub New()
				Me.Server = String.Empty
				Me.Catalog = String.Empty
				Me.Cx_User = String.Empty
				Me.Cx_Pwd = String.Empty
			End Sub

			Public Sub New(Me_Server As String, Me_Catalog As String, Me_Cx_User As String, Me_Cx_Pwd As String)
				Me.Server = Me_Server
				Me.Catalog = Me_Catalog
				Me.Cx_User = Me_Cx_User
				Me.Cx_Pwd = Me_Cx_Pwd
			End Sub

        End Class

        ''' <summary>
        ''' Description of CX_SQL_Info.
        ''' </summary>
		<Serializable()>
        Public Class CX_SQL_Info
			''' <summary>
			''' ConnectionString is built by InitCX and is the only field the other data methods
			''' read; Tables and Views hold InitCX's counts, and an empty ErrorCode means InitCX
			''' succeeded.
			''' </summary>
			Public Designation, ConnectionString, Plugin As String
			Public Tables, Views As Integer
			Public ErrorCode, ErrorMessage As String

			Public Sub New()
				Me.Designation = String.Empty
				Me.ConnectionString = String.Empty
				' Plugin defaults to "SQL", the other strings start empty and the counts start at
				' 0, which is what InitCX returns when it stops early.
				Me.Plugin = "SQL"
				Me.Tables = 0
				Me.Views = 0
				Me.ErrorCode = String.Empty
				Me.ErrorMessage = String.Empty
			End Sub

			Public Sub New(Me_Designation As String, _
									Me_ConnectionString As String, _
									Me_Plugin As String, _
									Me_Tables As Integer, _
									Me_Views As Integer, _
									Me_ErrorCode As String, _
									Me_ErrorMessage As String)
				Me.Designation = Me_Designation
				Me.ConnectionString = Me_ConnectionString
				Me.Plugin = Me_Plugin
				Me.Tables = Me_Tables
				Me.Views = Me_Views
				Me.ErrorCode = Me_ErrorCode
				Me.ErrorMessage = Me_ErrorMessage
			End Sub
        End Class

	''' <summary>
        ''' Description of InitCX.
        ''' </summary>
        Public Function InitCX(aCX As CX_DESCRIPTION) As CX_SQL_Info

            ' Builds the connection string, proves it with a short-lived connection, then counts
            ' base tables and views; each failure returns at once with its own code, so a caller
            ' must check ErrorCode before trusting ConnectionString or the counts. For Server
            ' "srv" and Catalog "db" the string starts "Data Source='srv';Initial catalog='db';"
            ' and it always ends with ";", which later code relies on when appending another key.
            Dim Me_CX As New CX_SQL_Info
			Me_CX.ConnectionString = "Data Source='" & _
								aCX.Server & "';Initial catalog='" & _
								aCX.Catalog & "';User Id='" & _
								aCX.Cx_User & "';Password='" & _
								aCX.Cx_Pwd & "';"
			Dim sql As String
				Using conn = New SqlConnection
				    ' The 3-second timeout goes only on this probe connection; the stored
				    ' ConnectionString keeps the driver default, and getFullCSV appends its own
				    ' timeout directly after the trailing semicolon.
				    conn.ConnectionString = Me_CX.ConnectionString & "Connect Timeout=3"
				    Try
				        ' A failed open returns PSQL#005 with Tables and Views still 0; leaving
				        ' the Using block closes the probe connection whether or not it opened.
				        conn.Open()

				    Catch ex As Exception
				        Me_CX.ErrorCode = "PSQL#005"
				        Me_CX.ErrorMessage = "ERR_" & Me_CX.ErrorCode & ": " & ex.Message
				        Return Me_CX
				    End Try
				 End Using
				sql = String.Empty
				    Dim list As New ArrayList
				    Using db As New SqlConnection

					Try
						Dim DT As New DataTable
						Dim DA As New SqlDataAdapter

					    sql = "SELECT COUNT(*) as Tables FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE'"
					    ' The adapter runs the string returned by JsonHelper.PS_Set_SHA256Hash,
					    ' not the literal above, and every query passed through that call in this
					    ' class works the same way.
					    sql = JsonHelper.PS_Set_SHA256Hash(sql)

						db.ConnectionString = Me_CX.ConnectionString

							' db is never opened explicitly: SqlDataAdapter.Fill opens a closed
							' connection for the query and closes it again, and both counts reuse
							' it that way.
							DA = New SqlDataAdapter(sql, db)
						    DA.Fill(DT)
							If DT.Rows.Count > 0 Then
						           ' COUNT(*) without GROUP BY yields one row, so the row check
						           ' only guards against an empty result; the alias Tables is the
						           ' column name read here.
						           Me_CX.Tables = CInt(DT.Rows(0)("Tables"))
						    End If

					    sql = "SELECT count(*) as Views FROM sys.views WHERE object_id > 0"
					    sql = JsonHelper.PS_Set_SHA256Hash(sql)

							DT = New DataTable : DA = New SqlDataAdapter(sql, db) : DA.Fill(DT)
							If DT.Rows.Count > 0 Then
							    Me_CX.Views = CInt(DT.Rows(0)("Views"))
							End If

					Catch ex As Exception
						 ' PSQL#006 can arrive with Tables already filled if only the views count
						 ' failed, so the counts are not meaningful whenever ErrorCode is set.
						 Me_CX.ErrorCode = "PSQL#006"
						 Me_CX.ErrorMessage = "ERR_" & Me_CX.ErrorCode & ": " & ex.Message
					     Return Me_CX
					End Try
				    End Using

			 Return Me_CX
		End Function


#End Region

		#Region "Get list of Tables"


		''' <summary>
        ''' Description of GetDBSchematic.
        ''' </summary>
            Public Function GetDBSchematic(CX As CX_SQL_Info) As QueryAnswer
            ' Returns one JSON row per table with Table_Name, the schema-qualified name under
            ' [table], and ClassName built from the object id, for example ".cls-245575913" for
            ' object_id 245575913; a table has at most one primary-key index, so the LEFT JOIN
            ' adds no rows.
            Dim sql As String
            Dim da As New SqlDataAdapter
            sql = String.Empty
            Dim Me_ANSWER As New QueryAnswer
            Try
                sql = "SELECT REPLACE(tab.name,'dbo.','') AS Table_Name,schema_name(tab.schema_id) + '.' + tab.name as [table], '.cls-'+CAST(tab.object_id as VarChar(Max)) as [ClassName] FROM sys.tables tab LEFT OUTER JOIN sys.indexes pk ON tab.object_id = pk.object_id AND pk.is_primary_key = 1 order by Table_Name"
                sql = JsonHelper.PS_Set_SHA256Hash(sql)
                Dim DT As New DataTable
                ' The adapter opens and closes CXX itself during Fill; the Finally below disposes
                ' only the adapter.
                Dim CXX As New SqlConnection
				CXX.ConnectionString = CX.ConnectionString
                da = New SqlDataAdapter(sql, CXX)
                da.Fill(DT)
                Me_ANSWER.JsonContent = JsonHelper.PS_ConvertToJSON(DT)
            Catch ex As Exception
                ' Unlike its siblings, which return "[]", a failure here leaves JsonContent as an
                ' empty string with code GDBS#003.
                Me_ANSWER.ErrorCode = "GDBS#003"
                Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
                Me_ANSWER.JsonContent = String.Empty
            Finally
                da.Dispose()
            End Try
		Return Me_ANSWER
  	End Function

	''' <summary>
        ''' Description of GetListTable.
        ''' </summary>
		Public Function GetListTable(CX As CX_SQL_Info) As QueryAnswer
		   ' Lists only TABLE_Name for both base tables and views, so objects with the same name
		   ' in different schemas appear as repeated names.
		   Dim Me_ANSWER As New QueryAnswer
            Try
                Using db = New SqlConnection(CX.ConnectionString)
                    Dim da As New SqlDataAdapter
                    Dim sql As String = "SELECT TABLE_Name from INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE IN ('BASE TABLE', 'VIEW')"
                    Dim cmd As SqlCommand = db.CreateCommand()
                    Dim DT As New DataTable
                    da = New SqlDataAdapter
                    cmd.CommandText = JsonHelper.PS_Set_SHA256Hash(sql)
                    db.Open()
                    da.SelectCommand = cmd
                    da.Fill(DT)
                    Me_ANSWER.JsonContent = JsonHelper.PS_ConvertToJSON(DT)
                    DT.Dispose() : da.Dispose()
                End Using
            Catch ex As Exception
                ' Errors yield "[]" so the caller still gets a parseable empty array, alongside
                ' code GLT#003.
                Me_ANSWER.JsonContent = "[]"
                Me_ANSWER.ErrorCode = "GLT#003"
                Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
            End Try
		Return Me_ANSWER
  	End Function

	''' <summary>
        ''' Description of GetListColumns.
        ''' </summary>
		Public Function GetListColumns(CX As CX_SQL_Info, Table_Name As String) As QueryAnswer
		   Dim Me_ANSWER As New QueryAnswer
            Try
                Using db = New SqlConnection(CX.ConnectionString)
                    Dim da As New SqlDataAdapter
                    ' For each column of the named table, in column order, Field_Name is its name
                    ' and Primary_Key counts primary-key constraints whose index holds that
                    ' column, so it reads 1 for a key column and 0 otherwise. An unknown name
                    ' makes object_id return NULL, giving an empty array.
                    Dim sql As String = _
                        "SELECT Field_Name = CO.name,Primary_Key = (SELECT count( * ) FROM sysobjects " & _
                        "WHERE (xtype='PK'AND parent_obj=object_id(@TableName) AND name in(SELECT name FROM sysindexes " & _
                        "WHERE indid in( SELECT indid FROM sysindexkeys WHERE id = CO.id AND colid=CO.colid)))) " & _
                        "FROM syscolumns CO WHERE id=object_id(@TableName) ORDER BY CO.colid"
                    Dim cmd As SqlCommand = db.CreateCommand()
                    Dim DT As New DataTable
                    da = New SqlDataAdapter
                    cmd.CommandText = JsonHelper.PS_Set_SHA256Hash(sql)
                    ' @TableName is bound once but read twice by the query; If() turns a Nothing
                    ' name into an empty string so the parameter still carries a value.
                    cmd.Parameters.AddWithValue("@TableName", If(Table_Name, String.Empty))
                    db.Open()
                    da.SelectCommand = cmd
                    da.Fill(DT)
                    Me_ANSWER.JsonContent = JsonHelper.PS_ConvertToJSON(DT)
                    DT.Dispose() : da.Dispose()
                End Using
            Catch ex As Exception
                Me_ANSWER.JsonContent = "[]"
                Me_ANSWER.ErrorCode = "PSQL#003"
                Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
            End Try
		Return Me_ANSWER
  	End Function

        ''' <summary>
        ''' Description of GetListPrimaryColumns.
        ''' </summary>
		Public Function GetListPrimaryColumns(CX As CX_SQL_Info, Table_Name As String) As QueryAnswer
		   Dim Me_ANSWER As New QueryAnswer
            Try
                Using db = New SqlConnection(CX.ConnectionString)
                    Dim da As New SqlDataAdapter
                    ' Returns every key_column_usage column of PRIMARY KEY constraints on the
                    ' table, matched on table name, constraint name and catalog; a composite key
                    ' yields one row per key column.
                    Dim sql As String = "SELECT c.* FROM information_schema.table_constraints pk inner join information_schema.key_column_usage c on c.table_name = pk.table_name and c.constraint_name = pk.constraint_name and c.table_catalog = pk.table_catalog and pk.constraint_type = 'PRIMARY KEY' and c.table_name = @TableName"

                    Dim cmd As SqlCommand = db.CreateCommand()
                    Dim DT As New DataTable
                    da = New SqlDataAdapter
                    cmd.CommandText = JsonHelper.PS_Set_SHA256Hash(sql)
                    cmd.Parameters.AddWithValue("@TableName", If(Table_Name, String.Empty))
                    db.Open()
                    da.SelectCommand = cmd
                    da.Fill(DT)
                    Me_ANSWER.JsonContent = JsonHelper.PS_ConvertToJSON(DT)
                    DT.Dispose() : da.Dispose()
                End Using
            Catch ex As Exception
                Me_ANSWER.JsonContent = "[]"
                Me_ANSWER.ErrorCode = "PSQL#003"
                Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
            End Try
		Return Me_ANSWER
  	End Function

	''' <summary>
        ''' Description of GetNbRows.
        ''' </summary>
		Public Function GetNbRows(CX As CX_SQL_Info, Table_Name As String) As QueryAnswer
		   Dim Me_ANSWER As New QueryAnswer
            Try
                Using db = New SqlConnection(CX.ConnectionString)
                    Dim da As New SqlDataAdapter
                    ' The table name goes in as a bracketed identifier rather than a parameter,
                    ' since SQL Server cannot bind object names; the JSON holds one row with a
                    ' Records count.
                    Dim sql As String = "SELECT count( * ) as Records FROM " & QuoteIdentifier(Table_Name) & ";"
                    Dim cmd As SqlCommand = db.CreateCommand()
                    Dim DT As New DataTable
                    da = New SqlDataAdapter
                    cmd.CommandText = JsonHelper.PS_Set_SHA256Hash(sql)
                    db.Open()
                    da.SelectCommand = cmd
                    da.Fill(DT)
                    Me_ANSWER.JsonContent = JsonHelper.PS_ConvertToJSON(DT)
                    DT.Dispose() : da.Dispose()
                End Using
            Catch ex As Exception
                Me_ANSWER.JsonContent = "[]"
                Me_ANSWER.ErrorCode = "PSQL#004"
                Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
            End Try
  		Return Me_ANSWER
  	End Function


        ''' <summary>
        ''' Description of AddTable.
        ''' </summary>
		Public Function AddTable(CX As CX_SQL_Info, Table_Name As String, Table_Type As String) As QueryAnswer
            ' Every variant starts with idx VARCHAR(40) NOT NULL and Table_Type picks the tail:
            ' for "Stamped" and table "T" the text is "CREATE TABLE dbo.[T](", a CRLF, the idx
            ' line, the PK_T constraint on idx, a CreationDateTime DATETIME NOT NULL column and
            ' ");". A Table_Type outside the four names adds nothing after idx.
            Dim Me_ANSWER As New QueryAnswer
			Try
				Using sqlConn = New SqlConnection(CX.ConnectionString)
					Dim da As New SqlDataAdapter
					Dim sql As String = "CREATE TABLE dbo." & QuoteIdentifier(Table_Name) & _
										   "(" & vbCrLf
					sql &= "idx                     VARCHAR(40)     NOT NULL,"
					If Table_Type = "Stamped" Then
						sql &= "CONSTRAINT " & QuoteIdentifier("PK_" & Table_Name) & " PRIMARY KEY (idx),CreationDateTime        DATETIME        NOT NULL,"
					ElseIf Table_Type = "Protected" Then
						' Protected and Individual build the same text: both add a nullable
						' LastModifDateTime whose named default DF_<table>_LastModifDateTime is
						' GETDATE().
						sql &= "CONSTRAINT " & QuoteIdentifier("PK_" & Table_Name) & " PRIMARY KEY (idx),CreationDateTime        DATETIME        NOT NULL,LastModifDateTime        DATETIME        NULL CONSTRAINT " & _
							QuoteIdentifier("DF_" & Table_Name & "_LastModifDateTime") & " DEFAULT GETDATE(),"
					ElseIf Table_Type = "Individual" Then
						sql &= "CONSTRAINT " & QuoteIdentifier("PK_" & Table_Name) & " PRIMARY KEY (idx),CreationDateTime        DATETIME        NOT NULL,LastModifDateTime        DATETIME        NULL CONSTRAINT " & _
							QuoteIdentifier("DF_" & Table_Name & "_LastModifDateTime") & " DEFAULT GETDATE(),"
					ElseIf Table_Type = "Sumhash" Then
						' Sumhash uses a nullable creation_date column in place of the
						' CreationDateTime pair.
						sql &= "CONSTRAINT " & QuoteIdentifier("PK_" & Table_Name) & " PRIMARY KEY (idx),creation_date				DATETIME 	NULL"
					End If

					sql &= ");"

					Using adapter As New SqlDataAdapter(JsonHelper.PS_Set_SHA256Hash(sql), sqlConn)
						Using cmd As New SqlCommand(JsonHelper.PS_Set_SHA256Hash(sql))
						    cmd.Connection = sqlConn
						    sqlConn.Open()
						    ' The statement runs once through ExecuteNonQuery; success returns an
						    ' empty JsonContent, and any error falls to PSQL#007 with "[]".
						    cmd.ExecuteNonQuery()
						    sqlConn.Close()
						End Using
					End Using

						Me_ANSWER.JsonContent = String.Empty
						Return Me_ANSWER
				End Using
			Catch ex As Exception
				Me_ANSWER.JsonContent = "[]"
                Me_ANSWER.ErrorCode = "PSQL#007"
                Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
			End Try
            Return Me_ANSWER

		End Function

        ''' <summary>
        ''' Description of CreateFullTable.
        ''' </summary>
		Public Function CreateFullTable(CX As CX_SQL_Info, NewTableName As String, Fields As String) As QueryAnswer
			  ' Fields holds records separated by "@", each with six ";"-separated parts: name,
			  ' SQL type, size, nullable flag, default expression and primary flag. A record with
			  ' fewer than six parts throws and returns PSQL#008, and empty records such as one
			  ' after a trailing "@" are skipped.
			  Dim sql As String
			  Dim MyFields() As String
			Dim Me_ANSWER As New QueryAnswer
			Try

					sql = "CREATE TABLE dbo." & QuoteIdentifier(NewTableName) & _
										   "(" & vbCrLf
					sql &= "idx                     VARCHAR(40)     NOT NULL,"
					sql &= vbCrLf & vbTab & "CONSTRAINT " & QuoteIdentifier("PK_" & NewTableName) & _
								 			" PRIMARY KEY (idx)" & vbCrLf

					MyFields = Fields.Split("@"c)
					Dim myPrimary As String = String.Empty
					Dim myDefaults As String = String.Empty

					For idx As Integer = 0 To MyFields.Count - 1
						If MyFields(idx) = String.Empty Then
							Continue For
						End If
						Dim myF() As String = MyFields(idx).Split(";"c)

						' myF(5) is compared to "true" as written, while the nullable flag is
						' lowercased first; a later flagged record replaces an earlier one, so the
						' key lands on the last flagged field.
						If myF(5) = "true" Then myPrimary = myF(0)

						' Trace of "Name;nvarchar;50;true;;false": this appends a comma, a CRLF
						' and "[Name] nvarchar ", then "(50)", a space, "NULL" and a trailing
						' space.
						sql &= "," & vbCrLf & QuoteIdentifier(myF(0)) & " " & _
									  myF(1) & " "
						' Only "Max" drops the size; any other value goes through Val, so "20"
						' gives "(20)" and a non-numeric value gives "(0)".
						If Not myF(2) = "Max" Then
						    sql &= "(" & Val(myF(2)).ToString & ")"
						End If

						sql &= " "

						If myF(3).ToLower() = "true" Then
						    sql &= "NULL"
						Else
						    sql &= "NOT NULL"
						End If

						sql &= " "

						If myF(4) <> String.Empty Then
								' Defaults are kept as separate ALTER TABLE statements placed
								' after the CREATE TABLE text, so the table exists when they run;
								' for table T, field Qty and default 0 this adds "ALTER TABLE [T]
								' ADD CONSTRAINT [DF_T_Qty] DEFAULT 0 FOR [Qty];". The default
								' text is inserted as written.
								myDefaults &= vbCrLf & "ALTER TABLE " & QuoteIdentifier(NewTableName) & _
				         						 " ADD CONSTRAINT " & QuoteIdentifier("DF_" & NewTableName & "_" & myF(0)) & _
				         						 " DEFAULT " & myF(4) & " FOR " & QuoteIdentifier(myF(0)) & ";"
						End If

				    Next


				If Not myPrimary = String.Empty Then
					' A table has one primary key: the flagged field takes the one that idx holds otherwise.
					sql = sql.Replace(" PRIMARY KEY (idx)" & vbCrLf, _
					                        " PRIMARY KEY (" & QuoteIdentifier(myPrimary) & ")" & vbCrLf)
					sql &= ")"
				Else
				    ' Without a flagged field, the last character is cut before ")" is added;
				    ' after a field record that is the trailing space, so "NULL " becomes "NULL)".
				    sql = sql.Substring(0, sql.Length - 1) & ")"
				End If

			    sql &= myDefaults

				sql &= ";"

				sql = JsonHelper.PS_Set_SHA256Hash(sql)

                Dim DT As New DataTable
				Using DB As New SqlConnection
				DB.ConnectionString = CX.ConnectionString

				Using DA As New SqlDataAdapter(sql, DB)
					Using cmd As New SqlCommand(sql)
					    cmd.Connection = DB
					    DB.Open()
					    cmd.ExecuteNonQuery()
					    DB.Close()
					End Using
				End Using
				End Using
				Me_ANSWER.JsonContent = String.Empty
				Return Me_ANSWER

			Catch ex As Exception
				Me_ANSWER.JsonContent = "[]"
                Me_ANSWER.ErrorCode = "PSQL#008"
                Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
			End Try
			Return Me_ANSWER

		End Function

        ''' <summary>
        ''' Description of DelTable.
        ''' </summary>
 		Public Function DelTable(CX As CX_SQL_Info, Table_Name As String) As QueryAnswer
			Dim sql As String
			Dim Me_ANSWER As New QueryAnswer
			Try
					' The name appears twice: as a bracketed identifier for DROP TABLE, and as the
					' raw value of @TableName for removing matching eINDEX rows, both in one batch
					' run by a single ExecuteNonQuery.
					sql = "DROP TABLE " & QuoteIdentifier(Table_Name) & ";"
					sql &= vbCrLf
					sql &= "DELETE FROM eINDEX WHERE tablename=@TableName"
					sql &= ";"

					sql = JsonHelper.PS_Set_SHA256Hash(sql)

					Using DB As New SqlConnection
					DB.ConnectionString = CX.ConnectionString
					Using DA As New SqlDataAdapter(sql, DB)
						Using cmd As New SqlCommand(sql)
						    cmd.Connection = DB
						    cmd.Parameters.AddWithValue("@TableName", If(Table_Name, String.Empty))
						    DB.Open()
						    cmd.ExecuteNonQuery()
						    DB.Close()
						End Using
					End Using
					End Using
					Me_ANSWER.JsonContent = String.Empty
					Return Me_ANSWER
			Catch ex As Exception
				Me_ANSWER.JsonContent = "[]"
                Me_ANSWER.ErrorCode = "PSQL#009"
                Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
			End Try
			Return Me_ANSWER
		End Function

	   	''' <summary>
	        ''' Description of UpdateColumns.
	        ''' </summary>
	     	Public Function UpdateColumns(CX As CX_SQL_Info, Table_Name As String, Columns As String) As QueryAnswer
				Dim sql As String
				Dim myCol As eCOLUMN
				Dim Me_ANSWER As New QueryAnswer
                ' Deserialization sits outside the Try, so malformed Columns JSON throws to the
                ' caller instead of returning a code; JSON null passes here and then fails at
                ' Columns_list.Length inside the Try with PSQL#012.
                Dim Columns_list As eCOLUMN() = JsonConvert.DeserializeObject(Of eCOLUMN())(Columns)
				sql = String.Empty
				Try
					Dim ROW As New DataColumn
					For i As Integer = 0 To Columns_list.Length - 1
						myCol = Columns_list(i)
						' Each entry appends statements to one batch: "C" adds a column, "R" drops
						' it, "M" alters it, and any other action is ignored. For "C" with Qty,
						' nvarchar, size 20 and nullable "true" on table T the text is "ALTER
						' TABLE [T] ADD [Qty] nvarchar(20) NULL ;".
						If myCol.ColumnAction = "C" Then
							sql &= "ALTER TABLE " & QuoteIdentifier(Table_Name) & " ADD " & _
							QuoteIdentifier(myCol.ColumnName) & " "
							sql += ConvertType(myCol.ColumnType, myCol.ColumnSize)
							If myCol.ColumnNullable.ToUpper = "TRUE" Then
									sql &= " NULL "
							Else
									    sql &= " NOT NULL "
							End If
							sql &= ";"
							' A non-empty ColumnDefault becomes an unnamed default constraint,
							' with its text inserted as written.
							If myCol.ColumnDefault <> String.Empty Then
								sql &= "ALTER TABLE " & QuoteIdentifier(Table_Name) & " ADD DEFAULT " & _
									myCol.ColumnDefault & " FOR " & QuoteIdentifier(myCol.ColumnName) & ";"
							End If
						ElseIf myCol.ColumnAction = "R" Then
							sql &= "ALTER TABLE " & QuoteIdentifier(Table_Name) & " DROP COLUMN " & QuoteIdentifier(myCol.ColumnName) & ";"
						ElseIf myCol.ColumnAction = "M" Then
							sql &= "ALTER TABLE " & QuoteIdentifier(Table_Name) & " ALTER COLUMN " & QuoteIdentifier(myCol.ColumnName) & " "
							sql += ConvertType(myCol.ColumnType, myCol.ColumnSize)
							If myCol.ColumnNullable.ToUpper = "TRUE" Then
									sql &= " NULL "
							Else
									    sql &= " NOT NULL "
							End If
							sql &= ";"
							' For "M" a non-empty ColumnDefault likewise adds a further default
							' constraint after the ALTER COLUMN.
							If myCol.ColumnDefault <> String.Empty Then
								sql &= "ALTER TABLE " & QuoteIdentifier(Table_Name) & " ADD DEFAULT " & _
									myCol.ColumnDefault & " FOR " & QuoteIdentifier(myCol.ColumnName) & ";"
							End If
						End If
					Next

					sql = JsonHelper.PS_Set_SHA256Hash(sql)

					Using DB As New SqlConnection
					DB.ConnectionString = CX.ConnectionString
					Dim SQLCmd As New SqlCommand
					SQLCmd.Connection = DB
					SQLCmd.CommandType = CommandType.Text
					Try
						    SQLCmd.Connection.Open()
						    ' The first pass runs the whole batch between BEGIN TRAN and ROLLBACK
						    ' TRAN on one connection, so every statement is tried and then undone;
						    ' if any fails, PSQL#011 is returned and the second pass never runs.
						    SQLCmd.CommandText = "BEGIN TRAN"
						    SQLCmd.ExecuteNonQuery()
						    SQLCmd.CommandText = sql
						    SQLCmd.ExecuteNonQuery()
						    SQLCmd.CommandText = "ROLLBACK TRAN"
						    SQLCmd.ExecuteNonQuery()
						    SQLCmd.Connection.Close()

					Catch ex As Exception
						Me_ANSWER.JsonContent = "[]"
                        Me_ANSWER.ErrorCode = "PSQL#011"
                        Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
						Return Me_ANSWER
					End Try

					Try
						    ' Only after the trial succeeded is the batch run again for real,
						    ' reopening the same connection object; a failure now returns
						    ' PSQL#013.
						    SQLCmd.Connection.Open()
							SQLCmd.CommandText = sql
						    SQLCmd.ExecuteNonQuery()
						    SQLCmd.Connection.Close()

					Catch ex As Exception
						Me_ANSWER.JsonContent = "[]"
                        Me_ANSWER.ErrorCode = "PSQL#013"
                        Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
						Return Me_ANSWER
					End Try
					End Using

					Me_ANSWER.JsonContent = String.Empty
					Return Me_ANSWER
				Catch ex As Exception
					Me_ANSWER.JsonContent = "[]"
                    Me_ANSWER.ErrorCode = "PSQL#012"
                    Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
				End Try
				Return Me_ANSWER

	      	End Function

    	#End Region


		''' <summary>
	        ''' sub function to convert type
	        ''' </summary>
	     	Private Function ConvertType(Coltype, ColSize) As Object
				' Maps a column type name to SQL type text: "id_obj" becomes VARCHAR(40),
				' "nvarchar" takes the size, so ("nvarchar", 50) gives "nvarchar(50)",
				' "FileStorage" becomes "XML ", and every other name, including the listed ones,
				' is returned unchanged.
				Select Case Coltype
					Case "DOMAIN"
						Return Coltype
					Case "id_obj"
						Return "VARCHAR(40)"
					Case "nvarchar"
						Return Coltype + "(" + ColSize.ToString + ")"
					Case "datetime"
						Return Coltype
					Case "Int"
						Return Coltype
					Case "Decimal(10,5)"
						Return Coltype
					Case "Decimal(10,0)"
						Return Coltype
					Case "Decimal(10,0)"
						Return Coltype
					Case "Integer"
						Return Coltype
					Case "FileStorage"
						Return "XML "
					Case Else
						Return Coltype
				End Select
  			End Function

        ''' <summary>
        ''' Description of CheckExecSqlScript.
        ''' </summary>
     	Public Function CheckExecSqlScript(CX As CX_SQL_Info, Script As String, Exec As Boolean) As QueryAnswer
			Dim Me_ANSWER As New QueryAnswer
			Try
				Dim sql As String
				Dim Lines() As String
				Dim idx As Integer
				Dim Line As String

				' The script is cleaned line by line: lines with "#" as the first character and
				' lines that trim to nothing are dropped, a GO line becomes an empty line, and
				' other lines keep their text plus CRLF. For "CREATE TABLE A(x int);", "GO" and "#
				' note" the cleaned text is "CREATE TABLE A(x int);" followed by two CRLFs.
				Lines = Script.Split(ControlChars.Lf)
				sql = String.Empty
				For idx = 0 To Lines.Length - 1
					Line = Lines.GetValue(idx)
					If Line.IndexOf("#") = 0 Then
						Continue For
					End If

					If Trim(Line) = String.Empty Then
						Continue For
					End If

					If Trim(Line).ToUpper = "GO" Then
						sql &= vbCrLf
					Else
						sql &= Line & vbCrLf
					End If
				Next

				sql = JsonHelper.PS_Set_SHA256Hash(sql)

				Dim DB As New SqlConnection
				DB.ConnectionString = CX.ConnectionString
				Dim SQLCmd As New SqlCommand
				SQLCmd.Connection = DB
				SQLCmd.CommandType = CommandType.Text
				Dim listCommand() As String
				listCommand = sql.Split(";"c)
				Try
					SQLCmd.Connection.Open()
					' With Exec False the pieces run after BEGIN TRAN and are undone by ROLLBACK
					' TRAN, which checks the script without keeping changes; with Exec True each
					' piece takes effect as it runs.
					If Exec = False Then
						SQLCmd.CommandText = "BEGIN TRAN"
						SQLCmd.ExecuteNonQuery()
					End If
					For idx = 0 To listCommand.Length - 1
						SQLCmd.CommandText = listCommand.GetValue(idx)
						' Only pieces that are exactly empty are skipped; one holding only
						' whitespace is still sent.
						If SQLCmd.CommandText <> String.Empty Then SQLCmd.ExecuteNonQuery()
					Next
					If Exec = False Then
						SQLCmd.CommandText = "ROLLBACK TRAN"
						SQLCmd.ExecuteNonQuery()
					End If
					SQLCmd.Connection.Close()
					Me_ANSWER.JsonContent = String.Empty
					Return Me_ANSWER
				Catch ex As Exception
					Me_ANSWER.JsonContent = "[]"
                    Me_ANSWER.ErrorCode = "PSQL#017"
                    Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
				Finally
					' The Finally disposes command and connection on both paths; the outer Catch,
					' with the same code PSQL#017, covers failures before the connection is used,
					' such as a Nothing Script.
					SQLCmd.Dispose()
					DB.Dispose()
				End Try
			Catch ex As Exception
				Me_ANSWER.JsonContent = "[]"
                Me_ANSWER.ErrorCode = "PSQL#017"
                Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
			End Try
	  			Return Me_ANSWER
		End Function

		''' <summary>
        ''' Description of ExecSqlRequest.
        ''' </summary>
	Public Function ExecSqlRequest(CX As CX_SQL_Info, Request As String, RequestType As String, nolimit As Boolean) As QueryAnswer

			' RequestType picks the mode: "view" or "select" fill a table and return it as JSON,
			' using the NO_LIMIT converter when nolimit is True; "insert", "update" or "delete"
			' return the affected-row count as text, so 3 rows give {"updated":"3"}. Any other
			' value runs nothing and leaves JsonContent as QueryAnswer's constructor set it.
			Dim Me_ANSWER As New QueryAnswer
			Try
				Dim da As New SqlDataAdapter
				Dim sql As String = JsonHelper.PS_Set_SHA256Hash(Request)
				If (RequestType = "view" Or RequestType = "select") Then
					Using db = New SqlConnection(CX.ConnectionString)
						Dim cmd As SqlCommand = db.CreateCommand
						Dim DT As New DataTable
						da = New SqlDataAdapter
						cmd.CommandText = sql
						db.Open()
						da.SelectCommand = cmd
						da.Fill(DT)
						If nolimit Then
							Me_ANSWER.JsonContent = JsonHelper.PS_ConvertToJSON_NO_LIMIT(DT)
					    Else
						    Me_ANSWER.JsonContent = JsonHelper.PS_ConvertToJSON(DT)
					    End If

						DT.Dispose() : da.Dispose()
					End Using
				ElseIf (RequestType = "insert" Or RequestType = "update" Or RequestType = "delete") Then
					Using db = New SqlConnection(CX.ConnectionString)
						Using cmd As New SqlCommand(sql)
							cmd.Connection = db
							db.Open()
					    		Dim j As Integer = cmd.ExecuteNonQuery
					    		db.Close()
								Me_ANSWER.JsonContent = "{""updated"":""" & j.ToString & """}"
						End Using
					End Using
				End If
			Catch ex As Exception
				Me_ANSWER.JsonContent = "[]"
                Me_ANSWER.ErrorCode = "PSQL#018"
                Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
			End Try
			Return Me_ANSWER
	End Function

	''' <summary>
        ''' Description of getFullCSV.
        ''' </summary>
	Public Function getFullCSV(CX As CX_SQL_Info, Table As String, RequestType As String, [from] As String, size As String) As QueryAnswer
		' Two modes share one command: with from and size both empty it returns the CSV-FILE
		' column of the table's first row; otherwise, or when the table has no rows, it pages rows
		' ordered by idx, so the table needs an idx column.
		Dim sql As String = String.Empty
		Dim DA As New SqlDataAdapter
		Dim Me_ANSWER As New QueryAnswer
		Try
				' The 240-second timeout is appended directly, relying on ConnectionString ending
				' with ";" as InitCX builds it.
				Using DB As New SqlConnection(CX.ConnectionString & "Connect Timeout=240")
				Dim DT As New DataTable
				DA = New SqlDataAdapter
				Dim cmd As SqlCommand = DB.CreateCommand
				If [from] = String.Empty And size = String.Empty Then
					sql = "SELECT * FROM " & QuoteIdentifier(Table)
					sql = JsonHelper.PS_Set_SHA256Hash(sql)
					cmd.CommandText = sql
					DB.Open()
					DA.SelectCommand = cmd
       		        DA.Fill(DT)
		            If DT.Rows.Count > 0 Then
			            Me_ANSWER.InfoMessage = "CSV- File"
			            ' InfoMessage is set to "CSV- File" only on this path and cleared on the
			            ' paged path, so it tells raw column text apart from JSON.
			            Me_ANSWER.JsonContent = DT.Rows(0)("CSV-FILE").ToString
			            DT.Dispose() : DA.Dispose()
			            Return Me_ANSWER
		            End If
		            DB.Close()
		        End If
		        sql = "SELECT * FROM " & QuoteIdentifier(Table) & " ORDER BY idx OFFSET @From ROWS FETCH NEXT @Size ROWS ONLY"
		        sql = JsonHelper.PS_Set_SHA256Hash(sql)
		        cmd.CommandText = sql
		        ' Val reads the leading number, so from "100" and size "50" return rows 101 to 150
		        ' in idx order, and empty strings give 0.
		        cmd.Parameters.AddWithValue("@From", CLng(Val([from])))
		        cmd.Parameters.AddWithValue("@Size", CLng(Val(size)))
		        DB.Open()
		        DA.SelectCommand = cmd
       		    DA.Fill(DT)
		        Me_ANSWER.InfoMessage = String.Empty
				Me_ANSWER.JsonContent = JsonHelper.PS_ConvertToJSON(DT)
				DT.Dispose() : DA.Dispose()
                Return Me_ANSWER
				End Using
		Catch ex As Exception
            Me_ANSWER.ErrorCode = "GSCSV#001"
            ' Errors leave JsonContent unchanged and put the message plus stack trace, passed
            ' through JsonHelper.PS_Replace, in ErrorMessage with code GSCSV#001.
            Me_ANSWER.ErrorMessage = JsonHelper.PS_Replace(ex.Message & " " & ex.ToString)

		    Return Me_ANSWER
        Finally
            DA.Dispose()
        End Try

	End Function

    ''' <summary>
    ''' Description of InsertData.
    ''' </summary>
	Public Function InsertData(CX As CX_SQL_Info, TableName As String, Match As String, Separator As String, Header As Boolean, Guid_Company As String, Path As String) As QueryAnswer
        Dim Me_ANSWER As New QueryAnswer
	    Try
			' Loads a delimited file into TableName in one transaction: opens the connection
			' (PSQL#015 on failure), parses Match, then streams the file through SqlBulkCopy and
			' commits, rolling back on any error with PSQL#019.
			Dim myConnection As New SqlConnection(CX.ConnectionString)
			Try
	       		myConnection.Open()
			Catch ex As Exception
				Me_ANSWER.ErrorCode = "PSQL#015"
				Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
				Return Me_ANSWER
			End Try
				Dim myList As New ArrayList

			Try
				Dim MyMatch As String()
				Dim Pair As String()
				Dim x As MATCHING
				' Match holds "@"-separated entries of three ";"-separated parts, read as COLDATA,
				' COLFILE and COLFILEPOS; an entry without exactly three parts is skipped, so
				' "Qty;Name;2@bad" yields one mapping.
				MyMatch = Match.Split("@"c)
				For Each myPair As String In MyMatch
				    x = New MATCHING()
				    Pair = myPair.Split(";"c)
					If Pair.Length = 3 Then
				    	x.COLDATA = Pair(0)
				    	x.COLFILE = Pair(1)
				    	x.COLFILEPOS = Pair(2)
						myList.Add(x)
					End If
				Next
			Catch ex As Exception
				Me_ANSWER.ErrorCode = "PSQL#020"
				Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
				Return Me_ANSWER
			End Try

				Dim transaction As SqlTransaction = myConnection.BeginTransaction()
        		' CChar keeps only the first character of Separator.
        		Dim separatorChar As Char = CChar(Separator)
				Try
					Using reader As New StreamReader(Path)
	    				Dim csv As New LumenWorks.Framework.IO.Csv.CsvReader(reader, Header, separatorChar)
	    				' Rows short of fields give nulls for the missing values instead of
	    				' failing the read.
	    				csv.MissingFieldAction = LumenWorks.Framework.IO.Csv.MissingFieldAction.ReplaceByNull
					    ' KeepIdentity writes identity values from the file instead of letting the
					    ' table generate them, and the bulk copy joins the transaction so Commit
					    ' or Rollback covers every row.
					    Dim bulkCopy As SqlBulkCopy = New SqlBulkCopy(myConnection, System.Data.SqlClient.SqlBulkCopyOptions.KeepIdentity, transaction)
					    bulkCopy.EnableStreaming = True
						bulkCopy.DestinationTableName = TableName
					    For Each value As Object In myList
							' Mappings from the file column given by COLFILEPOS to the table
							' column COLDATA are added only when the file has a header; without
							' one no mapping is set and SqlBulkCopy matches columns by position.
							If Header Then
								bulkCopy.ColumnMappings.Add(value.COLFILEPOS, value.COLDATA)
							End If
						Next
						bulkCopy.WriteToServer(csv)
						transaction.Commit()
					End Using
				Catch ex As Exception
					transaction.Rollback()
					Me_ANSWER.ErrorCode = "PSQL#019"
					Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
					Return Me_ANSWER
			    Finally
					' The Finally closes the connection after Commit or Rollback on every path
					' through this block.
					myConnection.Close()
			    End Try
		Catch ex As Exception
		   	Me_ANSWER.JsonContent = "[]"
            Me_ANSWER.ErrorCode = "PSQL#020"
            Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
		End Try
	  	Return Me_ANSWER
	End Function

	''' <summary>
        ''' Description of Select_Query.
        ''' </summary>
	Public Function Select_Query(CX As CX_SQL_Info, Request As String) As QueryAnswer
		' Runs Request as given and returns the filled table as JSON, with "[]" and PSQL#021 on
		' failure.
		Dim Me_ANSWER As New QueryAnswer
		Try
			Using db = New SqlConnection(CX.ConnectionString)
				Dim da As New SqlDataAdapter
				Dim cmd As SqlCommand = db.CreateCommand
				Dim DT As New DataTable
				da = New SqlDataAdapter
				cmd.CommandText = JsonHelper.PS_Set_SHA256Hash(Request)
				db.Open()
				da.SelectCommand = cmd
				da.Fill(DT)
				Me_ANSWER.JsonContent = JsonHelper.PS_ConvertToJSON(DT)
				DT.Dispose() : da.Dispose()
			End Using
		Catch ex As Exception
			Me_ANSWER.JsonContent = "[]"
            Me_ANSWER.ErrorCode = "PSQL#021"
            Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
		End Try
  		Return Me_ANSWER
	End Function

    ''' <summary>
    ''' Description of Update_Query.
    ''' </summary>
    Public Function Update_Query(CX As CX_SQL_Info, Request As String) As QueryAnswer
	    ' JsonContent is {"updated":"OK"} on success and on failure alike, so only a non-empty
	    ' ErrorCode (PSQL#022) shows that the statement failed.
	    Dim Me_ANSWER As New QueryAnswer
	    Try
		    Using db = New SqlConnection(CX.ConnectionString)
		        Dim da As New SqlDataAdapter
		        Dim cmd As SqlCommand = db.CreateCommand
		        cmd.CommandText = JsonHelper.PS_Set_SHA256Hash(Request)
		        db.Open()
		        cmd.ExecuteNonQuery()
		        db.Close()
				Me_ANSWER.JsonContent = "{""updated"":""OK""}"
				da.Dispose()
		    End Using
	    Catch ex As Exception
  		    Me_ANSWER.JsonContent = "{""updated"":""OK""}"
            Me_ANSWER.ErrorCode = "PSQL#022"
            Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
        End Try
  		Return Me_ANSWER
    End Function

    ''' <summary>
    ''' Description of Insert_Query.
    ''' </summary>
    Public Function Insert_Query(CX As CX_SQL_Info, Request As String) As QueryAnswer
	    ' Same pattern as Update_Query with code PSQL#023: ErrorCode, not JsonContent, shows
	    ' whether the statement ran.
	    Dim Me_ANSWER As New QueryAnswer
	    Try
		    Using db = New SqlConnection(CX.ConnectionString)
		        Dim da As New SqlDataAdapter
		        Dim cmd As SqlCommand = db.CreateCommand
		        cmd.CommandText = JsonHelper.PS_Set_SHA256Hash(Request)
		        db.Open()
		        cmd.ExecuteNonQuery()
		        db.Close()
				Me_ANSWER.JsonContent = "{""updated"":""OK""}"
				da.Dispose()
		    End Using
	    Catch ex As Exception
  		    Me_ANSWER.JsonContent = "{""updated"":""OK""}"
            Me_ANSWER.ErrorCode = "PSQL#023"
            Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
        End Try
  		Return Me_ANSWER
    End Function

	''' <summary>
        ''' Description of Search_Query.
        ''' </summary>
	Public Function Search_Query(CX As CX_SQL_Info, Table As String, Search As String) As QueryAnswer
			Dim Me_ANSWER As New QueryAnswer
			Dim myFilter As String = String.Empty
			Dim mySearch As String = String.Empty
			Dim searchParams As New List(Of SqlParameter)
			Try
				' Search is a JSON array of objects whose cName and cValue give a column and a
				' text to match; each entry adds the column to the select list and a LIKE test
				' joined with AND. For [{"cName":"City","cValue":"Par"}] the parts become
				' "[City]," and "[City] like @cValue0 AND ", with @cValue0 bound to "%Par%".
				Dim o As JArray = JArray.Parse(Search)
				Dim searchItems As List(Of JToken) = o.Children().ToList()
				If searchItems.Count > 0 Then
					Dim searchItem As JProperty
			        For Each p As JToken In searchItems
						Dim cName As String = String.Empty
						Dim cValue As String = String.Empty
		    	        For Each searchItem In p
							searchItem.CreateReader()
							If searchItem.Name.ToString = "cName" Then
								cName = CStr(searchItem.Value)
							ElseIf searchItem.Name.ToString = "cValue" Then
								cValue = CStr(searchItem.Value)
							End If
						Next
						mySearch &= QuoteIdentifier(cName) & ","
						If cValue = String.Empty Then
							 ' An empty cValue uses a fixed literal pattern, so it binds no
							 ' parameter and does not shift the numbering of later ones.
							 myFilter &= QuoteIdentifier(cName) & " like '''''%''%''''' AND "
						Else
							 ' Parameter names count up from @cValue0 over the entries that have a
							 ' value, so each value is bound rather than placed in the SQL text.
							 Dim paramName As String = "@cValue" & searchParams.Count.ToString
							 searchParams.Add(New SqlParameter(paramName, "%" & cValue & "%"))
							 myFilter &= QuoteIdentifier(cName) & " like " & paramName & " AND "
						End If
					Next
				End If
			Catch ex As Exception
		        Me_ANSWER.JsonContent = "[]"
                Me_ANSWER.ErrorCode = "SQ#007"
                Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
				Return Me_ANSWER
			End Try

			Try
				' At this point mySearch ends with "," and myFilter with " AND "; both go through
				' JsonHelper.PS_Replace before being placed in the SELECT.
				myFilter = JsonHelper.PS_Replace(myFilter, "*")
				mySearch = JsonHelper.PS_Replace(mySearch, " ")

		        Using db = New SqlConnection(CX.ConnectionString)
		            Dim da As New SqlDataAdapter

		            Dim cmd As SqlCommand = db.CreateCommand
		            Dim DT As New DataTable
		            da = New SqlDataAdapter
					Dim finalSearch As String = "SELECT " & mySearch & _
												" FROM dbo." & QuoteIdentifier(Table) & _
												" WHERE " & myFilter
		            cmd.CommandText = JsonHelper.PS_Set_SHA256Hash(finalSearch)
		            ' The parameters built while parsing are attached here and matched by their
		            ' @cValueN names.
		            For Each searchParam As SqlParameter In searchParams
		                cmd.Parameters.Add(searchParam)
		            Next
					db.Open()
		            da.SelectCommand = cmd
		            da.Fill(DT)
		            Me_ANSWER.JsonContent = JsonHelper.PS_ConvertToJSON(DT)
		            DT.Dispose() : da.Dispose()
		        End Using
			Catch ex As Exception
		        Me_ANSWER.JsonContent = "[]"
                Me_ANSWER.ErrorCode = "SQ#007"
                Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
			End Try
	     	Return Me_ANSWER
	End Function

	Private Shared Function QuoteIdentifier(name As String) As String
		' Wraps a name in brackets and doubles any "]", so "a]b" becomes "[a]]b]" and Nothing
		' becomes "[]".
		Return "[" & If(name, String.Empty).Replace("]", "]]") & "]"
	End Function

	''' <summary>
        ''' Description of Select_A_Record.
        ''' </summary>
	Public Function Select_A_Record(CX As CX_SQL_Info, QUERY_DESCRI As CX_REQUEST) As QueryAnswer
		Dim Me_ANSWER As New QueryAnswer
		Try
			' A Nothing PK_value equals String.Empty in Visual Basic, so it also returns REC#001
			' without querying; the key value only gates the call, while the SQL comes entirely
			' from Request.
			If QUERY_DESCRI.PK_value = String.Empty Then
				Me_ANSWER.ErrorMessage = "Primary key value is missing"
				Me_ANSWER.ErrorCode = "REC#001"
			Else
				Using db = New SqlConnection(CX.ConnectionString)
					Dim da As New SqlDataAdapter
					Dim cmd As SqlCommand = db.CreateCommand
					Dim DT As New DataTable
					cmd.CommandText = JsonHelper.PS_Set_SHA256Hash(QUERY_DESCRI.Request)
					db.Open()
					da.SelectCommand = cmd
					da.Fill(DT)
					Me_ANSWER.JsonContent = JsonHelper.PS_ConvertToJSON(DT)
					DT.Dispose() : da.Dispose()
				End Using
			End If
		Catch ex As Exception
			Me_ANSWER.JsonContent = String.Empty
            Me_ANSWER.ErrorCode = "REC#002"
            Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
		End Try
  		Return Me_ANSWER
	End Function

	''' <summary>
        ''' Description of Update_A_Record.
        ''' </summary>
	Public Function Update_A_Record(CX As CX_SQL_Info, QUERY_DESCRI As CX_REQUEST) As QueryAnswer
		Dim Me_ANSWER As New QueryAnswer
		Dim db As New SqlConnection
		db.ConnectionString = CX.ConnectionString
		' Works as an upsert: with no key value it runs InsertRequest; with one it runs Request
		' and falls back to InsertRequest when no row was affected. ErrorMessage is built up
		' across steps, so a successful key-less insert reads "Primary key value is missing, new
		' record - record inserted".
		Dim nb As Integer = 0
		If QUERY_DESCRI.PK_value = String.Empty Then
			Me_ANSWER.ErrorMessage = "Primary key value is missing, new record"
			Try
				Using cmd As New SqlCommand(JsonHelper.PS_Set_SHA256Hash(QUERY_DESCRI.InsertRequest))
					cmd.Connection = db
					db.Open()
					nb = cmd.ExecuteNonQuery()
					If nb > 0 Then
						' SELECT @@IDENTITY runs on the same open connection because it reports
						' the last identity value of that session; the result becomes JsonContent
						' with code REC#000.
						cmd.CommandText = "SELECT @@IDENTITY"
						Dim newId As String = Convert.ToString(cmd.ExecuteScalar())
						Me_ANSWER.JsonContent = newId
						Me_ANSWER.ErrorCode = "REC#000"
						Me_ANSWER.ErrorMessage &= " - record inserted"
					End If
					db.Close()
				End Using
			Catch ex As Exception
				Me_ANSWER.JsonContent = String.Empty
				Me_ANSWER.ErrorCode = "REC#003"
				Me_ANSWER.ErrorMessage &= " - insert failed: " & ex.Message
			Finally
				db.Dispose()
			End Try
		Else
			Try
				Using cmd As New SqlCommand(JsonHelper.PS_Set_SHA256Hash(QUERY_DESCRI.Request))
					cmd.Connection = db
					db.Open()
					nb = cmd.ExecuteNonQuery()
					db.Close()
				End Using
				' ExecuteNonQuery gives -1 when the statement reports no row count; that is
				' treated like 0 rows, and both send the call to the insert fallback with code
				' REC#001.
				If nb = 0 Or nb = -1 Then
					Try
						Me_ANSWER.ErrorCode = "REC#001"
						Me_ANSWER.ErrorMessage = "Record not found, new record"
						' The same connection object is reopened for the insert; an insert error
						' only appends to ErrorMessage and keeps REC#001, and no identity is read
						' on this path.
						Using insertCmd As New SqlCommand(JsonHelper.PS_Set_SHA256Hash(QUERY_DESCRI.InsertRequest))
							insertCmd.Connection = db
							db.Open()
							nb = insertCmd.ExecuteNonQuery()
							db.Close()
						End Using
						If nb > 0 Then
							Me_ANSWER.ErrorMessage &= " - record inserted"
						End If
					Catch ex As Exception
						Me_ANSWER.ErrorMessage &= " - insert error: " & ex.Message
					End Try
				End If
			Catch ex As Exception
				Me_ANSWER.JsonContent = String.Empty
				Me_ANSWER.ErrorCode = "REC#002"
				Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
			Finally
				db.Dispose()
			End Try
		End If
		Return Me_ANSWER
	End Function

	''' <summary>
        ''' Description of Select_List_Records.
        ''' </summary>
	Public Function Select_List_Records(CX As CX_SQL_Info, QUERY_DESCRI As CX_REQUEST) As QueryAnswer
		Dim Me_ANSWER As New QueryAnswer
		Try
			' Runs QUERY_DESCRI.Request as given, with no key check, and returns the rows as JSON,
			' or an empty string with REC#004.
			Using db = New SqlConnection(CX.ConnectionString)
				Dim cmd As SqlCommand = db.CreateCommand
				Dim DT As New DataTable
				Dim da As New SqlDataAdapter
				cmd.CommandText = JsonHelper.PS_Set_SHA256Hash(QUERY_DESCRI.Request)
				db.Open()
				da.SelectCommand = cmd
				da.Fill(DT)
				Me_ANSWER.JsonContent = JsonHelper.PS_ConvertToJSON(DT)
				DT.Dispose() : da.Dispose()
			End Using
		Catch ex As Exception
			Me_ANSWER.JsonContent = String.Empty
            Me_ANSWER.ErrorCode = "REC#004"
            Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
		End Try
  		Return Me_ANSWER
	End Function

	''' <summary>
        ''' Description of Select_Datagrid_Records.
        ''' </summary>
	Public Function Select_Datagrid_Records(CX As CX_SQL_Info, QUERY_DESCRI As CX_REQUEST) As QueryAnswer
		Dim Me_ANSWER As New QueryAnswer
		Try
			' Same steps as Select_List_Records; only the failure code REC#005 differs.
			Using db = New SqlConnection(CX.ConnectionString)
				Dim cmd As SqlCommand = db.CreateCommand
				Dim DT As New DataTable
				Dim da As New SqlDataAdapter
				cmd.CommandText = JsonHelper.PS_Set_SHA256Hash(QUERY_DESCRI.Request)
				db.Open()
				da.SelectCommand = cmd
				da.Fill(DT)
				Me_ANSWER.JsonContent = JsonHelper.PS_ConvertToJSON(DT)
				DT.Dispose() : da.Dispose()
			End Using
		Catch ex As Exception
			Me_ANSWER.JsonContent = String.Empty
            Me_ANSWER.ErrorCode = "REC#005"
            Me_ANSWER.ErrorMessage = "ERR_" & Me_ANSWER.ErrorCode & ": " & ex.Message
		End Try
  		Return Me_ANSWER
	End Function
    End Class
