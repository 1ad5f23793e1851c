' Wraps a token-protected REST service so callers can connect, read its table layout, search,
' fetch one record, and create or update records, with every outcome returned as an object that
' carries an error code. InitCX has to run first. It posts the credentials from a CX_DESCRIPTION,
' then stores the access token and base URI in a CX_NIXXIS_Info. Every later method takes that
' CX_NIXXIS_Info, appends an API path to its URI, and sends the token as a Bearer header. Failures
' are caught and written into ErrorCode and ErrorMessage instead of being thrown, and the data
' calls give an HTTP 401 its own code so a caller can tell an expired token from other errors.
Imports System.Net
Imports System.IO
Imports RestSharp
Imports Newtonsoft.Json.Linq
Imports System.Text
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json

Public Class PluginNIXXIS : Implements IDisposable

    ''' <summary>
    ''' Input to InitCX: the login pair and the base URI. The URI is joined directly to relative
    ''' paths such as "api/describe/tables", so it needs a trailing "/" for the paths to be well
    ''' formed.
    ''' </summary>
    <Serializable()>
    Public Class CX_DESCRIPTION

        Public Nixxis_User As String
        Public Nixxis_Pwd As String
        Public URI As String

        ''' <summary>
        ''' Every field starts empty rather than Nothing, so InitCX can read and concatenate them
        ''' without null checks.
        ''' </summary>
        Public Sub New()
            Nixxis_User = String.Empty
            Nixxis_Pwd = String.Empty
            URI = String.Empty
        End Sub

        Public Sub New(ByVal Me_Nixxis_User As String, ByVal Me_Nixxis_Pwd As String, ByVal Me_URI As String)

            Nixxis_User = Me_Nixxis_User
            Nixxis_Pwd = Me_Nixxis_Pwd
            URI = Me_URI

        End Sub

    End Class

#Region "Initialisation Classe"

    ''' <summary>
    ''' Connection state returned by InitCX and passed back into every data method. Token and URI
    ''' are the only fields those methods read.
    ''' </summary>
    <Serializable()>
    Public Class CX_NIXXIS_Info

        Public Designation As String
        Public Token As String
        Public Plugin As String
        Public URI As String
        ''' <summary>
        ''' Number of entries in the array returned by api/describe/tables when InitCX runs. It
        ''' stays 0 if the token step fails.
        ''' </summary>
        Public Tables As Integer
        Public Views As Integer
        ''' <summary>
        ''' Empty means the connection succeeded. "1000" means no token came back, "0100" means the
        ''' token call threw, and "3600" means the table count failed after a token was obtained.
        ''' </summary>
        Public ErrorCode As String
        Public ErrorMessage As String

        Public Sub New()
            Designation = String.Empty
            Token = String.Empty
            URI = String.Empty
            ' The default constructor fixes Plugin to this literal. The parameterised constructor
            ' takes Plugin from its caller.
            Plugin = "Plugin_NIXXIS"
            Tables = 0
            Views = 0
            ErrorCode = String.Empty
            ErrorMessage = String.Empty

        End Sub

        Public Sub New(ByVal Me_Designation As String, ByVal Me_Token As String, ByVal Me_Plugin As String,
                       ByVal Me_URI As String, ByVal Me_Tables As Integer, ByVal Me_Views As Integer, ByVal Me_ErrorCode As String,
                       ByVal Me_ErrorMessage As String)
            Designation = Me_Designation
            Token = Me_Token
            Plugin = Me_Plugin
            URI = Me_URI
            Tables = Me_Tables
            Views = Me_Views
            ErrorCode = Me_ErrorCode
            ErrorMessage = Me_ErrorMessage

        End Sub

    End Class

    ''' <summary>
    ''' Checked and set only by Dispose(Boolean), so repeated Dispose calls do nothing after the
    ''' first.
    ''' </summary>
    Private disposed As Boolean = False

    ''' <summary>
    ''' Runs the dispose path with disposing=True. It then removes the object from the finalization
    ''' queue, because the cleanup has already been done.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Take yourself off the Finalization queue 
        ' to prevent finalization code for this object
        ' from executing a second time.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Only sets the disposed flag. No connection, stream or response is stored on the instance,
    ''' since each method closes its own.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If disposed Then
        Else

            disposed = True 'Mark as cleaned up

        End If
    End Sub
#End Region

    ''' <summary>
    ''' Makes two calls in order. It first gets a token, then uses that token to count the described
    ''' tables. Either step can fail, and then the method returns early with the partial info and an
    ''' error code. A caller should check ErrorCode before using Token.
    ''' </summary>
    Function InitCX(ByVal aCX As CX_DESCRIPTION) As CX_NIXXIS_Info

        Dim aCX_Info As New CX_NIXXIS_Info

        ' URI is copied before any network call, so even a failed result still shows which
        ' endpoint was tried.
        aCX_Info.URI = aCX.URI
        Dim TokenRequest As RestRequest

        'Call api auth/token to get a token
        Try

            ' RestSharp resolves "api/auth/token" against this base. The later WebRequest calls in
            ' the file concatenate strings instead.
            Dim client = New RestClient(aCX.URI)

            TokenRequest = New RestRequest("api/auth/token", Method.POST)
            ' RestSharp timeouts are in milliseconds, so the token call gives up after 5 seconds.
            ' The WebRequest calls below keep the framework default.
            TokenRequest.Timeout = 5000
            TokenRequest.AddParameter("grant_type", "password")
            TokenRequest.AddParameter("username", aCX.Nixxis_User)
            TokenRequest.AddParameter("password", aCX.Nixxis_Pwd)

            Dim r As IRestResponse = client.Execute(TokenRequest)

            ' An empty body skips parsing, which leaves Token empty and leads into the code "1000"
            ' branch below.
            If (r.Content <> String.Empty) Then

                Dim N_Info = JObject.Parse(r.Content)
                ' SelectToken returns Nothing when the JSON has no access_token. The assignment
                ' then leaves Token as Nothing, and VB's "=" treats Nothing as equal to
                ' String.Empty in the next check.
                aCX_Info.Token = N_Info.SelectToken("access_token")

            End If

            ' Reached when the request completed but gave no token. The message uses RestSharp's
            ' ErrorMessage, which may itself be empty when the server simply answered without a
            ' token.
            If aCX_Info.Token = String.Empty Then
                aCX_Info.ErrorCode = "1000"
                aCX_Info.ErrorMessage = "Error Code : " & aCX_Info.ErrorCode & vbCrLf & "  Message  : " & r.ErrorMessage & vbCrLf & "at : " & aCX.URI

                Return aCX_Info
            End If

        Catch ex As Exception
            ' Exceptions here come from building or executing the request, or from JObject.Parse
            ' when the body is not JSON.
            aCX_Info.ErrorCode = "0100"
            aCX_Info.ErrorMessage = "Error Code : " & aCX_Info.ErrorCode & vbCrLf & "when calling api/auth/token at " & aCX.URI & vbCrLf & "Message = " & ex.Message & vbCrLf & "Muy be due to bad credentials"

            Return aCX_Info
        End Try

        ' Call API/Describe/tables to get number of tables
        Try

            Dim StreamD As Stream
            Dim sRDescription As System.IO.StreamReader

            Dim sDTables As String
            Dim aJArrDesc As JArray


            ' Same endpoint that GetDBSchematic walks, called here only to count entries. A
            ' non-success HTTP status makes GetResponse throw a WebException, which lands in the
            ' "3600" catch.
            Dim wReq2 As WebRequest = WebRequest.Create(aCX.URI & "api/describe/tables")


            wReq2.Method = "GET"
            wReq2.Headers("Authorization") = "Bearer " & aCX_Info.Token
            wReq2.Headers("ACCEPT-CHARSET") = "ISO-8859-1,utf-8"
            wReq2.ContentType = "text/json"

            Dim response2 As WebResponse = wReq2.GetResponse

            StreamD = response2.GetResponseStream
            sRDescription = New StreamReader(StreamD)

            sDTables = sRDescription.ReadToEnd
            sRDescription.Close()
            response2.Close()

            ' Expects a top-level JSON array. An object or other text throws and is reported as
            ' "3600".
            aJArrDesc = JArray.Parse(sDTables)

            ' For example, a body of [{..},{..},{..}] gives Tables = 3.
            aCX_Info.Tables = aJArrDesc.Count

            ' Views is never fetched and is always reported as 0.
            aCX_Info.Views = 0

        Catch ex As Exception
            aCX_Info.ErrorCode = "3600"
            aCX_Info.ErrorMessage = "Error Code : " & aCX_Info.ErrorCode & vbCrLf & "  Message  : " & ex.Message

            Return aCX_Info
        End Try

        Return aCX_Info

    End Function

    ''' <summary>
    ''' Builds one flat JSON document with one entry per column of every table. It first lists the
    ''' tables, then requests each table's columns separately. A failure on one table is recorded
    ''' and the loop moves on, but a failure while listing tables replaces the whole result with a
    ''' single placeholder row.
    ''' </summary>
    Function GetDBSchematic(ByVal CX As CX_NIXXIS_Info) As QueryAnswer

        Dim oJsonAnswer As New QueryAnswer

        Try
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' API/Describe/tables
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim wReq As WebRequest = WebRequest.Create(CX.URI & "api/describe/tables")

            wReq.Method = "GET"
            wReq.Headers("Authorization") = "Bearer " & CX.Token
            wReq.Headers("ACCEPT-CHARSET") = "ISO-8859-1,utf-8"
            wReq.ContentType = "text/json"

            Dim response As WebResponse = wReq.GetResponse

            ' Get the response stream
            Dim Stream = response.GetResponseStream

            ' Read the data stream
            Dim sR As System.IO.StreamReader = New StreamReader(Stream)

            'Get datas in STRING format
            Dim sDTables As String = sR.ReadToEnd
            sR.Close()
            response.Close()

            ' An empty table list skips all per-table calls and returns the same single empty-row
            ' placeholder that the catch block uses.
            If sDTables <> String.Empty Then

                Dim jss As JavaScriptSerializer = New JavaScriptSerializer()
                ' JavaScriptSerializer maps the array items onto TableDescription by property
                ' name. Only TABLE_NAME and TABLE_DESCRIPTION are used below.
                Dim aTable_liste_Answer As List(Of TableDescription) = jss.Deserialize(Of List(Of TableDescription))(sDTables)

                Dim aColumn_Answer As List(Of ColumnDescription)

                ' The opening is written here, entries are appended with a trailing comma, and the
                ' closing "]}" is added after the loop.
                oJsonAnswer.JsonContent = "{""Tables"":["

                ' Requests are sent one table after another. N tables cost N+1 HTTP calls in
                ' total.
                For Each tbDescr As TableDescription In aTable_liste_Answer

                    ' This per-table Try keeps one failing table from discarding the columns
                    ' already gathered. That table adds nothing to the JSON.
                    Try

                        '''''''''''''''''''''''''''''''''''''''''''''''''
                        'API/DESCRIBE/tables/TABLENAME
                        'Colonnes de la table TABLENAME
                        '''''''''''''''''''''''''''''''''''''''''''''''''

                        wReq = WebRequest.Create(CX.URI & "api/describe/tables/" & tbDescr.TABLE_NAME)

                        wReq.Method = "GET"
                        wReq.Headers("Authorization") = "Bearer " & CX.Token
                        wReq.Headers("ACCEPT-CHARSET") = "ISO-8859-1,utf-8"
                        wReq.ContentType = "text/json"

                        ' Reuses the wReq, response, Stream and sR variables from the table-list
                        ' call. Each was closed before being reassigned.
                        response = wReq.GetResponse
                        Stream = response.GetResponseStream

                        sR = New StreamReader(Stream)
                        Dim sColumnDesc As String = sR.ReadToEnd
                        sR.Close()
                        response.Close()

                        '                  Si la table a au moins une colonne
                        If sColumnDesc <> String.Empty Then
                            ' An empty body means no columns, so the table contributes no entry at
                            ' all.
                            aColumn_Answer = jss.Deserialize(Of List(Of ColumnDescription))(sColumnDesc)

                            For Each coldesc As ColumnDescription In aColumn_Answer

                                ' Writes the table's TABLE_DESCRIPTION under "TABLE_NAME" and its
                                ' TABLE_NAME under "TABLE_COMMENT". Values are joined in as they
                                ' are, and each entry ends with ",".
                                oJsonAnswer.JsonContent = oJsonAnswer.JsonContent & "{""TABLE_NAME"":""" & tbDescr.TABLE_DESCRIPTION & """,""TABLE_COMMENT"":""" & tbDescr.TABLE_NAME & """,""COLUMN_NAME"":""" & coldesc.ColumnName & """,""DEFAULT_VALUE"":""" & coldesc.DefaultValue & """,""IS_NULLABLE"":""" & coldesc.IsNullable & """,""DATA_TYPE"":""" & coldesc.DataType & """,""MAX_LENGTH"":""" & coldesc.MaxLength & """},"

                            Next
                        End If

                    Catch ex As Exception
                        ' ErrorCode and ErrorMessage are overwritten on each failing table, so
                        ' only the last failed table is named. JsonContent keeps growing for the
                        ' others.
                        oJsonAnswer.ErrorCode = "3600"
                        oJsonAnswer.ErrorMessage = "Error Code : " & oJsonAnswer.ErrorCode & vbCrLf & "  Message  : " & "column describe error for table : " & tbDescr.TABLE_DESCRIPTION
                    End Try

                Next

                ' The comma-terminated entry list goes through JsonHelper.PS_Replace before the
                ' array is closed.
                oJsonAnswer.JsonContent = JsonHelper.PS_Replace(oJsonAnswer.JsonContent, ",")

                oJsonAnswer.JsonContent = oJsonAnswer.JsonContent & "]}"

            Else
                ' Callers always receive a parseable "Tables" array, even when the service lists
                ' nothing.
                oJsonAnswer.JsonContent = "{""Tables"":[{""TABLE_NAME"":"""",""TABLE_COMMENT"":"""",""COLUMN_NAME"":"""",""DEFAULT_VALUE"":"""",""IS_NULLABLE"":"""",""DATA_TYPE"":"""",""MAX_LENGTH"":""""}]}"
                Return oJsonAnswer

            End If

            Return oJsonAnswer

        Catch ex As Exception
            ' Any failure outside the per-table Try replaces the whole result with the
            ' placeholder, including content already built.
            oJsonAnswer.ErrorCode = "3600"
            oJsonAnswer.ErrorMessage = "Error Code : " & oJsonAnswer.ErrorCode & vbCrLf & "  Message  : " & ex.Message
            oJsonAnswer.JsonContent = "{""Tables"":[{""TABLE_NAME"":"""",""TABLE_COMMENT"":"""",""COLUMN_NAME"":"""",""DEFAULT_VALUE"":"""",""IS_NULLABLE"":"""",""DATA_TYPE"":"""",""MAX_LENGTH"":""""}]}"
        End Try

        Return oJsonAnswer

    End Function

    ''' <summary>
    ''' Search is expected to be a JSON array of objects with "Field" and optional "Value"
    ''' properties. The method turns it into a field list and a condition string and posts both with
    ''' the table name. The response body is rewritten with fixed substitutions before being
    ''' returned.
    ''' </summary>
    Function Search_Query(ByVal CX As CX_NIXXIS_Info, ByVal Table As String, ByVal Search As String) As QueryAnswer

        Dim oJsonAnswer As New QueryAnswer

        Try
            Dim WCond As String = "{"
            Dim WQuery As String = String.Empty

            ' Parsing errors, for example when Search is not an array, fall to the outer catch and
            ' give code "3600".
            Dim JsonToken As JArray = JArray.Parse(Search)
            Dim aList As List(Of JToken) = JsonToken.Children.ToList

            'To enter is not a void list
            If aList.Count > 0 Then

                ' For example, [{"Field":"A","Value":""},{"Field":"B","Value":"x"}] gives WQuery
                ' with entries for A and B, each closed by "],". In WCond, A is listed like a
                ' field while B becomes "B] Like x;".
                For Each item As JToken In aList

                    Dim Field As String = String.Empty
                    Dim Value As String = String.Empty

                    ' Property names other than "Field" and "Value" are ignored. If a name repeats
                    ' within one item, the last value wins.
                    For Each Subitem As JProperty In item

                        Dim itemReader As JsonReader = Subitem.CreateReader

                        If Subitem.Name.ToString = "Field" Then
                            Field = Subitem.Value

                        ElseIf Subitem.Name.ToString = "Value" Then
                            Value = Subitem.Value

                        End If

                    Next

                    ' Every field goes into the field list, whether or not it has a value.
                    WQuery = WQuery & ResourceStrings.dz(1274473079) & Field & "],"

                    ' An empty Value makes the field appear in the condition without a filter.
                    ' Otherwise a "Like" clause ending in ";" is added, with the value inserted as
                    ' given.
                    If Value = String.Empty Then
                        WCond = WCond & ResourceStrings.dz(1274473079) & Field & "],"
                    Else
                        WCond = WCond & ResourceStrings.dz(1274473079) & Field & "] Like " & Value & ";"
                    End If

                Next

            End If

            ' Both accumulated lists end in a separator, and both go through JsonHelper.PS_Replace
            ' before being wrapped into the body.
            WCond = JsonHelper.PS_Replace(WCond, ",")
            WQuery = JsonHelper.PS_Replace(WQuery, ",")

            ' WCond opened with "{" before the loop, so the condition block is always braced, even
            ' when the search array is empty.
            WCond &= "}"

            ' Uses the same path as the table listing, but with POST and a body.
            Dim wReq As WebRequest = WebRequest.Create(CX.URI & "api/describe/tables")

            wReq.Method = "POST"
            wReq.Headers("Authorization") = "Bearer " & CX.Token
            wReq.Headers("ACCEPT-CHARSET") = "ISO-8859-1,utf-8"
            wReq.ContentType = "text/json"

            ' The HttpWebRequest view is needed to read StatusCode from the response. Both
            ' variables refer to the same request.
            Dim req As HttpWebRequest = wReq

            ' The body is the table name and the two lists, joined between four fixed pieces from
            ' ResourceStrings.
            Dim data As String = ResourceStrings.dz(1274477299) & Table & ResourceStrings.dz(1274477289) & WCond & ResourceStrings.dz(1274477189) & WQuery & ResourceStrings.dz(1274477234)

            'On écrit
            Dim byteData As Byte() = Encoding.UTF8.GetBytes(data)

            ' ContentLength is the UTF-8 byte count, not the character count, so accented field
            ' names or values still send the full body.
            wReq.ContentLength = byteData.Length

            Dim ReqStream = wReq.GetRequestStream()
            ReqStream.Write(byteData, 0, byteData.Length)
            ReqStream.Close()

            'Get response
            Dim responseDescribe As HttpWebResponse = Nothing
            ' GetResponse throws a WebException for 4xx and 5xx statuses. This inner Try inspects
            ' only that exception.
            Try
                responseDescribe = req.GetResponse
            Catch WebExcept As WebException
                Dim httpResp As HttpWebResponse = WebExcept.Response
                ' With no response attached, as with a timeout or DNS failure, or with any status
                ' other than 401, the exception is rethrown to the outer catch and becomes "3600".
                If httpResp Is Nothing OrElse httpResp.StatusCode <> HttpStatusCode.Unauthorized Then
                    Throw
                Else
                    ' A 401 returns at once with code "401". This lets a caller recognise an
                    ' expired or rejected token and call InitCX again.
                    oJsonAnswer.JsonContent = "{""Error"" : """"}"
                    oJsonAnswer.ErrorCode = "401"
                    oJsonAnswer.ErrorMessage = "Error Code : " & oJsonAnswer.ErrorCode & vbCrLf & "  Message  : " & httpResp.StatusDescription
                    Return oJsonAnswer
                End If
            End Try

            ' Only non-throwing statuses reach this point, so the else branch covers codes such as
            ' other 2xx or 3xx.
            If responseDescribe.StatusCode = HttpStatusCode.OK Then

                ' Get the response stream
                Dim StreamDescribe = responseDescribe.GetResponseStream
                ' Read the data stream
                Dim sRDescription As System.IO.StreamReader = New StreamReader(StreamDescribe)

                'Get datas in STRING format
                Dim sDTables As String = sRDescription.ReadToEnd

                If sDTables <> String.Empty Then
                    ' Three fixed substitutions from ResourceStrings are applied to the raw body
                    ' in this order, and only when it is non-empty.
                    sDTables = Replace(sDTables, ResourceStrings.dz(1274477230), String.Empty)
                    sDTables = Replace(sDTables, ResourceStrings.dz(1274477405), ResourceStrings.dz(1274477376))
                    sDTables = Replace(sDTables, ResourceStrings.dz(1274477386), ResourceStrings.dz(1274477436))
                End If

                oJsonAnswer.JsonContent = sDTables

                sRDescription.Close()
                StreamDescribe.Close()

            Else
                oJsonAnswer.JsonContent = "{""Error"" : """"}"
                ' The status name is appended to the code, so OK-but-unexpected results can be
                ' told apart, for example "0374dNoContent".
                oJsonAnswer.ErrorCode = "0374d" & responseDescribe.StatusCode.ToString
                oJsonAnswer.ErrorMessage = "Error Code : " & oJsonAnswer.ErrorCode & vbCrLf & "  Message  : " & responseDescribe.StatusDescription
            End If

            responseDescribe.Close()

        Catch ex As Exception
            ' Also catches errors thrown after the request, such as a failed read. Any partial
            ' JsonContent is replaced by the error object.
            oJsonAnswer.JsonContent = "{""Error"" : """"}"
            oJsonAnswer.ErrorCode = "3600"
            oJsonAnswer.ErrorMessage = "Error Code : " & oJsonAnswer.ErrorCode & vbCrLf & "  Message  : " & ex.Message
        End Try

        Return oJsonAnswer

    End Function

    ''' <summary>
    ''' Fetches one record from api/{Table}/{PK_value} and returns the body without changing it.
    ''' PK_value is used exactly as given, so a composite key must already be in the form the
    ''' service expects.
    ''' </summary>
    Function Select_A_Record(ByVal CX As CX_NIXXIS_Info, ByVal QUERY_DESCRI As CX_REQUEST) As QueryAnswer

        Dim oJsonAnswer As New QueryAnswer

        Try

            ' With no key, no request is sent and JsonContent stays at whatever QueryAnswer starts
            ' with.
            If QUERY_DESCRI.PK_value = String.Empty Then
                oJsonAnswer.ErrorMessage = "No PK (LoginName) : Syntax should be ""api/Nx_Users/:UserLogin"" "
                oJsonAnswer.ErrorCode = "0404"
            Else

                ' Table and key are concatenated without URL encoding, so characters such as "/"
                ' or spaces in the key become part of the path.
                Dim requestDescribe As WebRequest = WebRequest.Create(CX.URI & "api/" & QUERY_DESCRI.Table & "/" & QUERY_DESCRI.PK_value)

                Dim GetRequest As HttpWebRequest = requestDescribe

                requestDescribe.Method = "GET"
                requestDescribe.Headers("Authorization") = "Bearer " & CX.Token
                requestDescribe.Headers("ACCEPT-CHARSET") = "ISO-8859-1,utf-8"
                requestDescribe.ContentType = "text/json"

                Dim responseDescribe As HttpWebResponse = Nothing
                Try
                    ' The 401 handling here matches Search_Query. Other failures reach the catch
                    ' below as "0374c".
                    responseDescribe = GetRequest.GetResponse
                Catch WebExcept As WebException
                    Dim httpResp As HttpWebResponse = WebExcept.Response
                    If httpResp Is Nothing OrElse httpResp.StatusCode <> HttpStatusCode.Unauthorized Then
                        Throw
                    Else
                        oJsonAnswer.JsonContent = "{""Error"" : """"}"
                        oJsonAnswer.ErrorCode = "401"
                        oJsonAnswer.ErrorMessage = "Error Code : " & oJsonAnswer.ErrorCode & vbCrLf & "  Message  : " & httpResp.StatusDescription
                        Return oJsonAnswer
                    End If
                End Try

                ' A missing record normally arrives as a 404, which throws and is reported through
                ' the outer catch, not through this else branch.
                If responseDescribe.StatusCode = HttpStatusCode.OK Then

                    ' Get the response stream
                    Dim StreamDescribe = responseDescribe.GetResponseStream
                    ' Read the data stream
                    Dim sRDescription As System.IO.StreamReader = New StreamReader(StreamDescribe)

                    'Get datas in STRING format
                    Dim sDTables As String = sRDescription.ReadToEnd

                    oJsonAnswer.JsonContent = sDTables

                Else
                    oJsonAnswer.JsonContent = "{""Error"" : """"}"

                    ' For example, a 204 response gives ErrorCode "0374bNoContent".
                    oJsonAnswer.ErrorCode = "0374b" & responseDescribe.StatusCode.ToString
                    oJsonAnswer.ErrorMessage = "Error Code : " & oJsonAnswer.ErrorCode & vbCrLf & "  Message  : " & responseDescribe.StatusDescription
                End If

                responseDescribe.Close()

            End If

        Catch ex As Exception
            oJsonAnswer.JsonContent = "{""Error"" : """"}"

            ' Any rethrown WebException or read failure ends here, and the underlying message is
            ' kept in ErrorMessage.
            oJsonAnswer.ErrorCode = "0374c"
            oJsonAnswer.ErrorMessage = "Error Code : " & oJsonAnswer.ErrorCode & vbCrLf & "  Message  : " & ex.Message
        End Try

        Return oJsonAnswer

    End Function

    ''' <summary>
    ''' Sends the record in DB_Columns to the service. An empty PK_value means a create (POST,
    ''' expecting 201 Created, and the new key is taken from the Location header). A non-empty key
    ''' means an update (PUT to that key, expecting 200). Both branches build the same flat JSON
    ''' object of column name to string value.
    ''' </summary>
    Function Update_A_Record(ByVal CX As CX_NIXXIS_Info, ByVal QUERY_DESCRI As CX_REQUEST) As eScript_DataAccess.QueryAnswer

        Dim oJsonAnswer As New QueryAnswer

        ' The branch choice depends only on PK_value being empty. A key of only spaces still
        ' counts as an update.
        If QUERY_DESCRI.PK_value = String.Empty Then

            Try

                oJsonAnswer.ErrorMessage = "No PK (LoginName) : Syntax should be ""api/Nx_Users/"" "
                ' ErrorMessage and ErrorCode are set before the request is sent. Later outcomes in
                ' this branch append to the message with "&=", so the opening text stays at the
                ' front.
                oJsonAnswer.ErrorCode = ResourceStrings.dz(1274464175)

                ' The create endpoint is the table path with no key segment.
                Dim request As WebRequest = WebRequest.Create(CX.URI & "api/" & QUERY_DESCRI.Table)

                ' POST : http://[nixxis-connect-host]/api/[entity name]

                request.Method = "POST"
                request.Headers("Authorization") = "Bearer " & CX.Token
                request.Headers("ACCEPT-CHARSET") = "ISO-8859-1,utf-8"
                request.ContentType = "text/json"

                Dim GetRequest As HttpWebRequest = request

                Dim sData As String = "{"
                Dim Values As String

                ' Each column becomes one "name":"value" pair. All values are sent as JSON
                ' strings, whatever their column type.
                For Each aColDescri As eScript_DataAccess.COLUMN_DESCRI In QUERY_DESCRI.DB_Columns

                    Values = aColDescri.ColumnValue.ToString

                    Dim Value As String = String.Empty

                    ' If the value starts and ends with the marker from
                    ' ResourceStrings.dz(1274473079), one character is stripped from each end. For
                    ' example, a 5-character value keeps its 3 middle characters.
                    If Values.IndexOf(ResourceStrings.dz(1274473079)) = 0 And Values.LastIndexOf(ResourceStrings.dz(1274473079)) = Values.Length - 1 Then
                        Value = Values.Substring(1, Values.Length - 2)
                    Else
                        Value = Values
                    End If

                    ' Fixed substitutions from ResourceStrings are applied in this order. The
                    ' order matters where one replacement's output could match a later pattern.
                    Value = Replace(Value, ResourceStrings.dz(1274476801), ResourceStrings.dz(1274476809))
                    Value = Replace(Value, ResourceStrings.dz(1274476883), ResourceStrings.dz(1274476891))
                    Value = Replace(Value, ResourceStrings.dz(1274476876), ResourceStrings.dz(1274476916))
                    Value = Replace(Value, ResourceStrings.dz(1274472968), ResourceStrings.dz(1274473009))
                    Value = Replace(Value, ResourceStrings.dz(1274473018), ResourceStrings.dz(1274476925))
                    Value = Replace(Value, ResourceStrings.dz(1274472994), ResourceStrings.dz(1274473009))
                    Value = Replace(Value, ResourceStrings.dz(1274472252), ResourceStrings.dz(1274476902))
                    Value = Replace(Value, ResourceStrings.dz(1274476911), ResourceStrings.dz(1274476823))
                    ' Double quotes become single quotes, so a value cannot close the JSON string
                    ' it is placed in.
                    Value = Replace(Value, Chr(34), Chr(39))

                    ' Column names are inserted without escaping. Each pair ends with "," and the
                    ' trailing separator is handled after the loop.
                    sData = sData & "" & Chr(34) & aColDescri.ColumnName.ToString & Chr(34) & ":" & Chr(34) & Value & Chr(34) & ","

                Next

                ' The trailing comma goes through JsonHelper.PS_Replace before the closing brace
                ' is added. With no columns, the body starts as "{".
                sData = JsonHelper.PS_Replace(sData, ",")
                sData = sData & "}"

                ' The body is sent as UTF-8, and ContentLength below is set from this byte array.
                Dim byteData As Byte() = Encoding.UTF8.GetBytes(sData)

                request.ContentLength = byteData.Length

                Dim ReqStream = request.GetRequestStream()

                ReqStream.Write(byteData, 0, byteData.Length)
                ReqStream.Close()

                'Get response
                Dim responseRecorded As HttpWebResponse = Nothing
                Try
                    ' The same 401 rule as the read methods applies. Other HTTP errors are
                    ' rethrown into this branch's catch.
                    responseRecorded = GetRequest.GetResponse
                Catch WebExcept As WebException
                    Dim httpResp As HttpWebResponse = WebExcept.Response
                    If httpResp Is Nothing OrElse httpResp.StatusCode <> HttpStatusCode.Unauthorized Then
                        Throw
                    Else
                        oJsonAnswer.JsonContent = "{""Error"" : """"}"
                        oJsonAnswer.ErrorCode = "401"
                        oJsonAnswer.ErrorMessage = "Error Code : " & oJsonAnswer.ErrorCode & vbCrLf & "  Message  : " & httpResp.StatusDescription
                        Return oJsonAnswer
                    End If
                End Try

                ' A create counts as done only on 201 Created. A 200 falls into the else branch
                ' with a "0374c" code.
                If responseRecorded.StatusCode = HttpStatusCode.Created Then
                    'Get the response stream
                    Dim StreamDescribe = responseRecorded.GetResponseStream
                    ' Read the data stream
                    Dim sRDescription As System.IO.StreamReader = New StreamReader(StreamDescribe)

                    'Get datas in STRING format
                    Dim sDTables As String = sRDescription.ReadToEnd

                    oJsonAnswer.JsonContent = sDTables

                    sRDescription.Close()
                    StreamDescribe.Close()

                    Dim RecordUrl As String = String.Empty
                    ' A Location header with no "/" after its first character leaves the key
                    ' unreadable. A missing header throws and is reported through the catch.
                    If responseRecorded.Headers.Item("Location").LastIndexOf("/") > 0 Then
                        ' LastIndexOf is 0-based but Mid is 1-based, so adding 2 starts just after
                        ' the last slash. For example, "api/T/42" has its last slash at index 5,
                        ' so Mid starts at 7 and returns "42".
                        RecordUrl = Mid(responseRecorded.Headers.Item("Location"), responseRecorded.Headers.Item("Location").LastIndexOf("/") + 2)

                        oJsonAnswer.JsonContent = RecordUrl
                        oJsonAnswer.ErrorCode = "0377"
                        ' On success the body read above is discarded: JsonContent holds only the
                        ' new key, and code "0377" marks that case.
                        oJsonAnswer.ErrorMessage &= "< the PK of new record is returned as a Jsoncontent value >"
                    Else
                        oJsonAnswer.ErrorCode = ResourceStrings.dz(1274464175)
                        oJsonAnswer.ErrorMessage &= "< new record is not created by Nixxis rest API >"

                    End If

                Else
                    ' A create that was not 201 returns empty content, not the {"Error"} object
                    ' used elsewhere.
                    oJsonAnswer.JsonContent = String.Empty
                    oJsonAnswer.ErrorCode = "0374c" & responseRecorded.StatusCode.ToString
                    oJsonAnswer.ErrorMessage = "Error Code : " & oJsonAnswer.ErrorCode & vbCrLf & "  Message  : " & responseRecorded.StatusDescription
                End If

                responseRecorded.Close()

            Catch ex As Exception
                ' The exception text is appended after the opening message, so the caller sees
                ' both lines.
                oJsonAnswer.JsonContent = String.Empty
                oJsonAnswer.ErrorCode = ResourceStrings.dz(1274464175)
                oJsonAnswer.ErrorMessage &= vbCrLf & "DM catch a valid error >" & ex.Message
            End Try

        Else

            ' Update path: the key goes in the URL and the columns go in the body, built exactly
            ' as in the create branch.
            Try

                ' cmd : curl -X PUT http://{server}/api/{table}/{primary key as comma separated list in same order as primary key fields}

                Dim request2 As WebRequest = WebRequest.Create(CX.URI & "api/" & QUERY_DESCRI.Table & "/" & QUERY_DESCRI.PK_value)

                ' PUT sends the full column set given in DB_Columns.
                request2.Method = "PUT"
                request2.Headers("Authorization") = "Bearer " & CX.Token
                request2.Headers("ACCEPT-CHARSET") = "ISO-8859-1,utf-8"
                request2.ContentType = "text/json"

                Dim GetRequest As HttpWebRequest = request2

                Dim sData As String = "{"
                Dim Values As String

                For Each aColDescri As eScript_DataAccess.COLUMN_DESCRI In QUERY_DESCRI.DB_Columns

                    Values = aColDescri.ColumnValue.ToString

                    Dim Value As String = String.Empty

                    ' Same outer-character stripping as the create branch. The two loops must be
                    ' kept in step when either one changes.
                    If Values.IndexOf(ResourceStrings.dz(1274473079)) = 0 And Values.LastIndexOf(ResourceStrings.dz(1274473079)) = Values.Length - 1 Then
                        Value = Values.Substring(1, Values.Length - 2)
                    Else
                        Value = Values
                    End If

                    Value = Replace(Value, ResourceStrings.dz(1274476801), ResourceStrings.dz(1274476809))
                    Value = Replace(Value, ResourceStrings.dz(1274476883), ResourceStrings.dz(1274476891))
                    Value = Replace(Value, ResourceStrings.dz(1274476876), ResourceStrings.dz(1274476916))
                    Value = Replace(Value, ResourceStrings.dz(1274472968), ResourceStrings.dz(1274473009))
                    Value = Replace(Value, ResourceStrings.dz(1274473018), ResourceStrings.dz(1274476925))
                    Value = Replace(Value, ResourceStrings.dz(1274472994), ResourceStrings.dz(1274473009))
                    Value = Replace(Value, ResourceStrings.dz(1274472252), ResourceStrings.dz(1274476902))
                    Value = Replace(Value, ResourceStrings.dz(1274476911), ResourceStrings.dz(1274476823))
                    Value = Replace(Value, Chr(34), Chr(39))

                    sData = sData & "" & Chr(34) & aColDescri.ColumnName.ToString & Chr(34) & ":" & Chr(34) & Value & Chr(34) & ","

                Next

                sData = JsonHelper.PS_Replace(sData, ",")
                sData = sData & "}"

                Dim byteData As Byte() = Encoding.UTF8.GetBytes(sData)

                request2.ContentLength = byteData.Length

                Dim ReqStream = request2.GetRequestStream()

                ReqStream.Write(byteData, 0, byteData.Length)
                ReqStream.Close()

                'Get response
                Dim responseRecorded As HttpWebResponse = Nothing
                Try
                    responseRecorded = GetRequest.GetResponse
                Catch WebExcept As WebException
                    Dim httpResp As HttpWebResponse = WebExcept.Response
                    If httpResp Is Nothing OrElse httpResp.StatusCode <> HttpStatusCode.Unauthorized Then
                        Throw
                    Else
                        oJsonAnswer.JsonContent = "{""Error"" : """"}"
                        oJsonAnswer.ErrorCode = "401"
                        oJsonAnswer.ErrorMessage = "Error Code : " & oJsonAnswer.ErrorCode & vbCrLf & "  Message  : " & httpResp.StatusDescription
                        Return oJsonAnswer
                    End If
                End Try

                ' A 200 is treated as a successful update, and the service's response body is
                ' passed back as JsonContent.
                If responseRecorded.StatusCode = HttpStatusCode.OK Then
                    'if call succed, we return the data we provide as a response for desired update, which means nothing to update
                    'Get the response stream
                    Dim StreamDescribe = responseRecorded.GetResponseStream
                    ' Read the data stream
                    Dim sRDescription As System.IO.StreamReader = New StreamReader(StreamDescribe)

                    'Get datas in STRING format
                    Dim sDTables As String = sRDescription.ReadToEnd

                    oJsonAnswer.JsonContent = sDTables

                    sRDescription.Close()
                    StreamDescribe.Close()

                Else
                    ' Non-200 statuses that did not throw, such as 204, produce "0374d" plus the
                    ' status name.
                    oJsonAnswer.JsonContent = "{""Error"" : """"}"
                    oJsonAnswer.ErrorCode = "0374d" & responseRecorded.StatusCode.ToString
                    oJsonAnswer.ErrorMessage = "Error Code : " & oJsonAnswer.ErrorCode & vbCrLf & "  Message  : " & responseRecorded.StatusDescription

                End If
                responseRecorded.Close()

            Catch ex As Exception
                ' Unlike the create branch, this catch replaces ErrorMessage instead of appending,
                ' since no message was set earlier here.
                oJsonAnswer.JsonContent = String.Empty
                oJsonAnswer.ErrorCode = "0374b"
                oJsonAnswer.ErrorMessage = "Error catch by DM : >" & ex.Message
            End Try

        End If

        ' Both branches and every early return give a QueryAnswer. Exceptions are never passed on
        ' to the caller.
        Return oJsonAnswer

    End Function

End Class
