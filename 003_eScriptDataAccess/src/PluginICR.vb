Imports System
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Data
Imports System.Security.Cryptography
Imports System.Net
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json.Linq


''' <summary>
''' PluginICR wraps a REST service. InitCX trades user credentials for a bearer token and packs it,
''' with the base URI, into a CX_ICR_Info. Every other public method takes that CX_ICR_Info, sends
''' one authorized HTTP request built under URI + "services/data/v28.0/" and returns a QueryAnswer.
''' Errors raised inside each method's Try blocks do not reach the caller. They come back as a
''' letter-prefixed ErrorCode and an ErrorMessage, usually with JsonContent set to "[]" or empty
''' text.
''' </summary>
Public Class PluginICR
    Implements IDisposable

    ''' <summary>
    ''' Connection input handed to InitCX: the login pair, the service base URI and an optional
    ''' suffix for the schema request.
    ''' </summary>
    <Serializable()>
    Public Class CX_DESCRIPTION
        Public ICR_User As String = String.Empty
        Public ICR_Pwd As String = String.Empty
        ''' <summary>
        ''' Base address. It is used as the RestSharp base for the token call and is prefixed
        ''' directly to "services/data/..." paths with no separator added, so it has to end with "/"
        ''' for the later URLs to join correctly.
        ''' </summary>
        Public URI As String = String.Empty
        ''' <summary>
        ''' Copied by InitCX into CX_ICR_Info.Extra_Fields. GetDBSchematic then appends it verbatim
        ''' to the describe URL in place of the default "?fields=".
        ''' </summary>
        Public Extra_Fields As String = String.Empty

        Public Sub New(Me_ICR_User As String, Me_ICR_Pwd As String, Me_URI As String, Me_Extra_Fields As String)
            ICR_User = Me_ICR_User
            ICR_Pwd = Me_ICR_Pwd
            URI = Me_URI
            Extra_Fields = Me_Extra_Fields

        End Sub

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Session produced by InitCX and passed to every other call. Its Token and URI are the only
    ''' members the request methods read, apart from Extra_Fields in GetDBSchematic.
    ''' </summary>
    <Serializable()>
    Public Class CX_ICR_Info
        Public Designation As String = String.Empty
        Public Token As String = String.Empty
        ''' <summary>
        ''' Default label. InitCX never overwrites it, so it survives into every session InitCX
        ''' returns.
        ''' </summary>
        Public Plugin As String = "eScript Salesforce"
        Public URI As String = String.Empty
        ''' <summary>
        ''' Stays 0 unless InitCX gets a token, in which case it is set to 1 and Views to 0. A
        ''' non-zero value therefore marks a successful login.
        ''' </summary>
        Public Tables As Integer = 0
        Public Extra_Fields As String = String.Empty
        Public Views As Integer = 0
        ''' <summary>
        ''' Empty after a successful InitCX. It holds "S01" when the token call threw and "S02" when
        ''' a reply came back without a token.
        ''' </summary>
        Public ErrorCode As String = String.Empty
        Public ErrorMessage As String = String.Empty


        Public Sub New(Me_Designation As String, Me_Token As String, Me_Plugin As String, Me_URI As String, Me_Tables As Integer, Me_Views As Integer,
                   Me_ErrorCode As String, Me_ErrorMessage As String, Me_Extra_Fields As String)
            Designation = Me_Designation
            Token = Me_Token
            Plugin = Me_Plugin
            URI = Me_URI
            Tables = Me_Tables
            Views = Me_Views
            ErrorCode = Me_ErrorCode
            ErrorMessage = Me_ErrorMessage
            Extra_Fields = Me_Extra_Fields

        End Sub

        Public Sub New()
        End Sub

    End Class


    ''' <summary>
    ''' Set by the first Dispose call. The guarded block in Dispose(Boolean) is empty, so disposing
    ''' only records this flag and releases nothing.
    ''' </summary>
    Private disposedValue As Boolean
    '------------------------------------------------------------------------------------
    '
    '
    Public Sub New()
        disposedValue = False

    End Sub
    '------------------------------------------------------------------------------------
    '  IDisposable
    '
    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Muster richtig zu implementieren.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ändern Sie diesen Code nicht. Fügen Sie oben in Protected Overloads Sub Dispose(ByVal disposing As Boolean) Bereinigungscode ein.
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this instance once Dispose has been called
        ' explicitly.
        GC.SuppressFinalize(Me)
    End Sub

    '------------------------------------------------------------------------------------
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then

        End If
        disposedValue = True
    End Sub

    '------------------------------------------------------------------------------------
    '  InitCX()

    Function InitCX(aCX As CX_DESCRIPTION) As CX_ICR_Info

        ' Logs in with an OAuth2 password grant. The method POSTs grant_type, username, password
        ' and an empty client_id as form parameters to services/oauth2/token with a 5000 ms
        ' timeout, and reads access_token from the JSON reply. A thrown error gives S01 and a
        ' missing token gives S02, and both return early. Only a successful login reaches the
        ' lines that set Tables, Views and Extra_Fields.
        Dim aCX_ICR As New CX_ICR_Info
        ' Copied before any network work so that error results still tell the caller which address
        ' failed.
        aCX_ICR.URI = aCX.URI
        Dim Client As RestSharp.RestClient
        Dim Request As RestSharp.RestRequest
        Dim Response As RestSharp.IRestResponse
        Try
            ' The client is rooted at the caller's URI, and the request resource below is relative
            ' to it.
            Client = New RestSharp.RestClient(aCX.URI)
            ' Request object
            Request = New RestSharp.RestRequest("services/oauth2/token", RestSharp.Method.POST)
            ' set timeout
            Request.Timeout = 5000
            ' add Params...
            Request.AddParameter("grant_type", "password")
            ' Credentials go out unchanged as form fields. RestSharp encodes them into the POST
            ' body because the method is POST.
            Request.AddParameter("username", aCX.ICR_User)
            Request.AddParameter("password", aCX.ICR_Pwd)
            ' client_id is always sent, but with no value.
            Request.AddParameter("client_id", String.Empty)
            ' execute the request 
            Response = Client.Execute(Request)
            ' in response, we receive the token in the content
            ' got token
            If Response.Content <> String.Empty Then
                ' Parse throws when the body is not a JSON object, for example an HTML error page.
                ' That exception lands in the Catch and is reported as S01 with the parser's
                ' message.
                Dim aContentJSON As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(Response.Content)
                ' SelectToken yields Nothing when the reply has no access_token member. The Token
                ' then holds no text, and the check below treats that the same as an empty body.
                aCX_ICR.Token = aContentJSON.SelectToken("access_token")
            End If
            If aCX_ICR.Token = String.Empty Then
                ' S02 covers a reply that arrived but gave no token, including an empty body,
                ' which skips parsing entirely. RestSharp's ErrorMessage is appended as is and may
                ' be empty.
                aCX_ICR.ErrorCode = "S02"
                aCX_ICR.ErrorMessage = "Error code: " + aCX_ICR.ErrorCode + " " + Response.ErrorMessage + ". " + aCX.URI
                Return aCX_ICR
            End If

        Catch ex As Exception
            ' S01 covers anything thrown while building or executing the request or parsing its
            ' body, such as a malformed URI, an unreachable host or invalid JSON.
            aCX_ICR.ErrorCode = "S01"
            aCX_ICR.ErrorMessage = "Error code: " + aCX_ICR.ErrorCode + " Can't connect to " + aCX.URI + ". " + ex.Message + ". "
            Return aCX_ICR
        End Try

        ' Reached only with a non-empty token. These values, together with Extra_Fields, mark the
        ' session as usable.
        aCX_ICR.Tables = 1
        aCX_ICR.Views = 0
        aCX_ICR.Extra_Fields = aCX.Extra_Fields
        Return aCX_ICR

    End Function
    '------------------------------------------------------------------------------------
    '  GetDBSchematic()

    Public Function GetDBSchematic(CX As CX_ICR_Info) As QueryAnswer

        ' Builds a field list from the account describe call. Each child of the reply's "fields"
        ' member is classified twice, once under a "name":"fields" label and once under a
        ' "queryableFields":"fields" label, and each is appended as a small JSON object to
        ' JsonContent. JsonContent starts as "[]" so that every early exit still returns valid
        ' JSON text, and the error codes are C31, D33 and D31.
        Dim aQueryAnswer As New QueryAnswer
        aQueryAnswer.JsonContent = "[]"
        Dim aURI As String
        Dim aWebresponse As HttpWebResponse
        Dim aWebrequest As WebRequest
        Dim aTableFields_Upper As String
        Dim aTableFields_Lower As String
        ' Key/value pair written at the head of every first-pass entry. The "name" key is then
        ' repeated with the field's own name.
        Const Table_fields As String = "fields" ' name table fields id JSON answer
        Const TableName_Label As String = "name" ' name table id JSON answer
        ' Keys that carry the classified type and, for TINYINT, its parenthesised size.
        Const Table_States As String = "spec.States"
        Const TableName_State As String = "spec.State"
        Dim aJsonContent As String
        Dim aJSON As JObject
        Dim array_fields As Array
        Dim aTableField As JToken
        Dim aTable_Field As JToken
        Dim aTableState As String
        Dim States As String
        ' Label pair that replaces the first-pass header in the second pass.
        Dim aRequestFields As String = "fields"
        Dim aQueryFields As String = "queryableFields"
        Dim anHttp_WebRequest As HttpWebRequest

        Try
            ' table object schema
            aURI = CX.URI + "services/data/v28.0/sobjects/account/describe"
            ' some instances MUST not include columns with queryableFields,however we can try
            If CX.Extra_Fields = String.Empty Then
                ' With no Extra_Fields the request ends in an empty "fields" query parameter.
                ' Otherwise Extra_Fields is appended with no separator, so it must bring its own
                ' "?" or "/".
                aURI = aURI + "?fields="
            Else
                aURI = aURI + CX.Extra_Fields
            End If

            aWebrequest = WebRequest.Create(aURI)
            ' WebRequest.Create returns an HttpWebRequest for http and https addresses. This
            ' assignment relies on that, and a different scheme would throw here and end as D31.
            anHttp_WebRequest = aWebrequest
            aWebrequest.Method = "GET"
            ' The token from InitCX. An empty or expired token makes the server answer 401, which
            ' is reported as C31 below.
            aWebrequest.Headers("Authorization") = "Bearer " + CX.Token
            aWebrequest.ContentType = "application/json"

            ' execute request
            aWebresponse = Nothing
            Try
                ' GetResponse throws WebException for 4xx and 5xx statuses. Only 401 is turned
                ' into C31 here, and every other failure, including timeouts where no response
                ' exists, is rethrown to the outer Catch as D31.
                aWebresponse = anHttp_WebRequest.GetResponse
            Catch Ex2 As WebException
                Dim aWebException As WebException = Ex2
                Dim aWebexepRes As HttpWebResponse = aWebException.Response
                ' aWebexepRes is Nothing when the request never got an HTTP reply, for example on
                ' a DNS failure or a timeout. The IsNot test keeps that case from throwing here.
                If aWebexepRes IsNot Nothing AndAlso aWebexepRes.StatusCode = HttpStatusCode.Unauthorized Then

                    aQueryAnswer.JsonContent = "[]"
                    aQueryAnswer.ErrorCode = "C31"
                    aQueryAnswer.ErrorMessage = "Error code: " + aQueryAnswer.ErrorCode + " " + aWebexepRes.StatusDescription
                    Return aQueryAnswer
                Else
                    Throw
                End If
            End Try

            ' get result
            If aWebresponse.StatusCode = HttpStatusCode.OK Then
                Dim aStreamResponse As Stream = aWebresponse.GetResponseStream()
                Dim aReader As StreamReader = New StreamReader(aStreamResponse)
                aJsonContent = aReader.ReadToEnd()
                aReader.Close()
                If aJsonContent <> String.Empty Then
                    ' Only a JSON object is accepted. A top-level array or invalid text throws and
                    ' becomes D31, and so does a reply lacking "fields", because Item returns
                    ' Nothing and ToList then fails.
                    aJSON = Newtonsoft.Json.Linq.JObject.Parse(aJsonContent)
                    ' first scan table fields to get state enumerated definitions value(s)
                    For Each aTableField In aJSON.Item("fields").ToList
                        ' The child's text is split on every ':' character. Element 0 is taken as
                        ' the field name and element 1 as its type text. A child whose text has no
                        ' ':' makes element 1 fail with an index error, which ends as D31.
                        array_fields = aTableField.ToString().Split(":"c)
                        aTableState = String.Empty
                        States = String.Empty
                        ' The type text is uppercased, stripped of double quotes and stripped of
                        ' "PICKLIST" before classification. For example, text  "tinyint(3)"
                        ' becomes TINYINT(3).
                        aTableFields_Upper = Replace(Replace(array_fields(1).ToString().ToUpper(), """", String.Empty),
                                                     "PICKLIST",
                                                     String.Empty)
                        ' A TINYINT type keeps its size as the state. TINYINT(3) splits on "("
                        ' into "3)", and the ")" is then removed, which leaves "3".
                        If aTableFields_Upper.IndexOf("TINYINT") = 0 Then
                            aTableState = "TINYINT"
                            States = aTableFields_Upper.Split("("c)(1).Replace(")", String.Empty)
                        ElseIf aTableFields_Upper.IndexOf("MULTIPICKLIST") = 0 Then
                            aTableState = "VARCHAR"
                            States = String.Empty
                        Else
                            ' Any other type is stored lowercased. For example, PHONE becomes
                            ' "phone" with an empty state.
                            aTableState = aTableFields_Upper.ToLower
                        End If
                        ' Build DB table schema (start with table name)
                        aQueryAnswer.JsonContent += ("{" + """" + TableName_Label + """" + ":" + """" + Table_fields + """" + ", " +
                             """name""" + ":" + """" + Replace(array_fields(0).ToString(), """", String.Empty) + """") + ", " +
                             """" + Table_States + """" + ":" +
                            """" + aTableState + """" + ", " +
                            """" + TableName_State + """" + ":" +
                            """" + States + """" + "}"
                    Next
                    ' Adds a final header-only entry and then "]" after the first-pass entries.
                    aQueryAnswer.JsonContent += ("{" + """" + TableName_Label + """" + ":" + """" + Table_fields + """" + "}") + "]"

                    ' GETS QUERYABLE FIELDS ( WHERE STATE ENUMERATED, QUERY FOR PICKLIST ID WILL FAIL IF ITEMS IS SO COMPLEX THAT IS SET AS NOT QUERYABLE...)
                    For Each aTable_Field In aJSON.Item("fields").ToList
                        array_fields = aTable_Field.ToString().Split(":"c)
                        aTableState = String.Empty
                        States = String.Empty
                        aTableFields_Lower = Replace(Replace(array_fields(1).ToString.ToUpper, """", String.Empty),
                                                     "PICKLIST",
                                                     String.Empty)
                        If aTableFields_Lower.IndexOf("TINYINT") = 0 Then
                            aTableState = "TINYINT"
                            States = aTableFields_Lower.Split("("c)(1).Replace(")", String.Empty)
                        ElseIf aTableFields_Lower.IndexOf("MULTIPICKLIST") = 0 Then
                            aTableState = "VARCHAR"
                            States = String.Empty
                        Else
                            aTableState = aTableFields_Lower.ToLower
                        End If
                        ' Build DB  schema (start with table name)
                        aQueryAnswer.JsonContent += ("{" + """" + aQueryFields + """" + ":" + """" + aRequestFields + """" + ", " +
                             """name""" + ":" + """" + Replace(array_fields(0).ToString(), """", String.Empty) + """") + ", " +
                             """" + Table_States + """" + ":" +
                            """" + aTableState + """" + ", " +
                            """" + TableName_State + """" + ":" +
                            """" + States + """" + "}"
                    Next
                    ' done
                    aQueryAnswer.JsonContent = JsonHelper.PS_Replace(aQueryAnswer.JsonContent, ", ")
                    ' Closing brace added after the separator handling done by
                    ' JsonHelper.PS_Replace.
                    aQueryAnswer.JsonContent += "}"
                Else
                    ' An empty body counts as no fields, not an error, so ErrorCode stays unset.
                    aQueryAnswer.JsonContent = "[]"
                End If
            Else
                aQueryAnswer.JsonContent = "[]"
                ' Reached only for statuses GetResponse does not throw on, such as another 2xx
                ' code. The status enum name is appended, so a 204 reply gives "D33NoContent".
                aQueryAnswer.ErrorCode = "D33" + aWebresponse.StatusCode.ToString
                aQueryAnswer.ErrorMessage = "Error code: " + aQueryAnswer.ErrorCode + " " + aWebresponse.StatusDescription
            End If
            ' Closes the response on the OK and non-OK paths alike. Paths that throw skip this
            ' call.
            aWebresponse.Close()
        Catch ex As Exception
            ' Catch-all for URI, parsing and rethrown network failures. Any partly built
            ' JsonContent is discarded in favour of "[]".
            aQueryAnswer.ErrorCode = "D31"
            aQueryAnswer.ErrorMessage = "Error code: " + aQueryAnswer.ErrorCode + " " + ex.Message
            aQueryAnswer.JsonContent = "[]"
        End Try

        Return aQueryAnswer
    End Function
    '=================================================================================================================================
    '   Function Search_Query() This function launhes a search query on a DB (Table) using criteria Search . Returns JSON tables
    '=================================================================================================================================
    Public Function Search_Query(CX As CX_ICR_Info, Table As String, Search As String) As QueryAnswer
        ' Sends a query built from Search, a JSON array of {"name":..., "value":...} objects. Each
        ' criterion adds one condition and one field name. The table name does not go into the
        ' query text but travels separately in the "params" member of the POST body. For example,
        ' [{"name":"Phone","value":"123"},{"name":"City","value":""}] builds "select Phone = '123'
        ' and City != null and " and the field list "Phone, City, ", and both then go through
        ' JsonHelper.PS_Replace.
        Dim aQueryres As New QueryAnswer
        Try

            ' define SOQL request (query)
            Dim aSOQL_Request As String = "select "
            Dim aRequestFields As String = String.Empty
            ' JArray.Parse throws on text that is not a JSON array, and that error becomes E38. An
            ' empty array adds no conditions and no fields.
            Dim aSearch_Array As Newtonsoft.Json.Linq.JArray = Newtonsoft.Json.Linq.JArray.Parse(Search)
            Dim aSearch_Objects As List(Of Newtonsoft.Json.Linq.JToken) = aSearch_Array.Children().ToList()
            If aSearch_Objects.Count > 0 Then
                For Each aSearch_object As Newtonsoft.Json.Linq.JToken In aSearch_Objects
                    Dim aParam As String = String.Empty
                    Dim aValue As String = String.Empty
                    ' Only properties called "name" and "value" are read and any others are
                    ' ignored. If a key repeats inside one criterion, the last one wins.
                    For Each aCriteria As Newtonsoft.Json.Linq.JProperty In aSearch_object
                        aCriteria.CreateReader()
                        If aCriteria.Name.ToString() = "name" Then
                            aParam = aCriteria.Value
                        ElseIf aCriteria.Name.ToString() = "value" Then
                            aValue = aCriteria.Value
                        End If
                    Next
                    ' Validates the name before it is concatenated into the query and the JSON
                    ' body. A missing, empty or invalid name throws ArgumentException, which is
                    ' reported as E38.
                    aParam = CheckFieldName(aParam)

                    ' Every criterion, whatever its value, also adds its field name to the list
                    ' sent in "fields".
                    aRequestFields += aParam + ", "

                    ' An empty or absent value becomes a not-null test instead of an equality
                    ' test.
                    If aValue = String.Empty Then
                        aSOQL_Request += aParam +
                                     " != null and "
                    Else
                        ' Backslashes are doubled and single quotes are backslash-escaped for the
                        ' query literal, and the result is then JSON-escaped. O'Neil becomes
                        ' O\'Neil and then O\\'Neil in the JSON text, which a JSON reader turns
                        ' back into O\'Neil.
                        aSOQL_Request += aParam +
                                     " = '" +
                                     JsonText(aValue.Replace("\", "\\").Replace("'", "\'")) +
                                     "' and "
                    End If
                Next
            End If
            ' replace trailing string
            aSOQL_Request = JsonHelper.PS_Replace(aSOQL_Request, " and ")
            ' Both lists are built with a trailing separator after every item, and the matching
            ' separator is handed to JsonHelper.PS_Replace.
            aRequestFields = JsonHelper.PS_Replace(aRequestFields, ", ")

            aSOQL_Request += " from "
            ' to query URL
            Dim aHTTP_Request As HttpWebRequest
            ' Same base-URI joining rule as the other calls. The query goes out as a POST with a
            ' JSON body, not as a GET with a query string.
            Dim aWebrequest As WebRequest = WebRequest.Create(CX.URI + "services/data/v28.0/query/")
            aHTTP_Request = aWebrequest
            aWebrequest.Method = "POST"
            aWebrequest.Headers("Authorization") = "Bearer " + CX.Token
            ' Asks the service for indented JSON output.
            aWebrequest.Headers("X-PrettyPrint") = "1"

            aWebrequest.ContentType = "application/json"

            ' POST request (query definition)
            Dim String_REQUEST As String = "{" + """params""" + ":" +
                                    """" + JsonText(Table) + """" + ", " +
                           """queryString""" + ":" +
                            """" + aSOQL_Request + """" + ", " +
                           """fields""" + ":" +
                          """" + aRequestFields + """" + " " +
                    "}"
            ' execute request
            Dim Byte_REQUEST As Byte() = Encoding.UTF8.GetBytes(String_REQUEST)
            ' ContentLength must be the byte count, not the character count. An "é" in a value
            ' costs two UTF-8 bytes, so the string length would be too short.
            aWebrequest.ContentLength = Byte_REQUEST.Length
            ' HttpWebRequest needs ContentLength set before the request stream is opened, and the
            ' stream must be closed before GetResponse.
            Dim dataStream As Stream = aWebrequest.GetRequestStream()
            dataStream.Write(Byte_REQUEST, 0, Byte_REQUEST.Length)
            dataStream.Close()
            ' get result
            Dim aWebresponse As HttpWebResponse = Nothing
            Try
                ' 401 becomes E31. Other HTTP and network failures are rethrown and end as E38.
                aWebresponse = aHTTP_Request.GetResponse
            Catch Ex2 As WebException
                Dim aWebException As WebException = Ex2
                Dim aWebexepRes As HttpWebResponse = aWebException.Response
                If aWebexepRes IsNot Nothing AndAlso aWebexepRes.StatusCode = HttpStatusCode.Unauthorized Then
                    aQueryres.JsonContent = "[]"
                    aQueryres.ErrorCode = "E31"
                    aQueryres.ErrorMessage = "Error code: " + aQueryres.ErrorCode + " " + aWebexepRes.StatusDescription
                    Return aQueryres
                Else
                    Throw
                End If
            End Try

            If aWebresponse.StatusCode = HttpStatusCode.OK Then
                Dim aStreamResponse As Stream = aWebresponse.GetResponseStream()
                Dim aReader As StreamReader = New StreamReader(aStreamResponse)
                Dim aJsonContent As String = aReader.ReadToEnd()
                If aJsonContent <> String.Empty Then
                    ' substitute "attributes field in table line
                    aJsonContent = Replace(aJsonContent, """attributes""" + ":" + "{}", String.Empty)
                    aJsonContent = Replace(aJsonContent, """" + ":" + "null", """" + ":" + """" + """")
                    aJsonContent = Replace(aJsonContent, """" + ":" + "one", """" + ":" + """")
                End If
                ' The reply text is passed through otherwise unchanged, so its shape is whatever
                ' the service returned.
                aQueryres.JsonContent = aJsonContent
                aReader.Close()
                aStreamResponse.Close()
            Else
                aQueryres.JsonContent = "[]"
                ' Only non-throwing, non-200 statuses get here, with the status enum name appended
                ' to E33.
                aQueryres.ErrorCode = "E33" + aWebresponse.StatusCode.ToString
                aQueryres.ErrorMessage = "Error code: " + aQueryres.ErrorCode + " " + aWebresponse.StatusDescription
            End If
            aWebresponse.Close()

        Catch ex As Exception
            aQueryres.JsonContent = "[]"
            ' Catch-all that also covers invalid field names, an unparsable Search and missing or
            ' non-array input.
            aQueryres.ErrorCode = "E38"
            aQueryres.ErrorMessage = "Error code: " + aQueryres.ErrorCode + " " + ex.Message
        End Try

        Return aQueryres
    End Function

    ''' <summary>
    ''' Allows only ASCII letters, digits, "_" and ".", and returns the name unchanged. Nothing, an
    ''' empty string, spaces, quotes, operators and non-ASCII letters such as "é" all throw
    ''' ArgumentException. Account.Name passes, while Name' and "Name or 1" are rejected.
    ''' </summary>
    Private Shared Function CheckFieldName(aName As String) As String
        If String.IsNullOrEmpty(aName) Then
            Throw New ArgumentException("Invalid field name")
        End If
        For Each c As Char In aName
            If Not ((c >= "a"c AndAlso c <= "z"c) OrElse (c >= "A"c AndAlso c <= "Z"c) OrElse
                    (c >= "0"c AndAlso c <= "9"c) OrElse c = "_"c OrElse c = "."c) Then
                Throw New ArgumentException("Invalid field name: " + aName)
            End If
        Next
        Return aName
    End Function

    ''' <summary>
    ''' Returns the JSON-escaped form of aText without its surrounding quotes, so it can be placed
    ''' inside an existing JSON string. JsonConvert.ToString turns a"b into "a\"b", and the outer
    ''' characters are then dropped, which leaves a\"b. Nothing returns an empty string.
    ''' </summary>
    Private Shared Function JsonText(aText As String) As String
        If aText Is Nothing Then
            Return String.Empty
        End If
        Dim aQuoted As String = Newtonsoft.Json.JsonConvert.ToString(aText)
        Return aQuoted.Substring(1, aQuoted.Length - 2)
    End Function
    '=================================================================================================================================
    '   Function Select_A_Record() : This function gets data from a DB record identified by primary key content
    '=================================================================================================================================
    Public Function Select_A_Record(CX As CX_ICR_Info, QUERY_DESCRI As CX_REQUEST) As QueryAnswer
        ' Reads one account by id with a GET and returns one JSON object made by splicing the text
        ' of three members of the reply: Account_Info__c, then attributes, then Contact_Info__c
        ' when present. The error codes are F91, F11, F13 and F15.
        Dim aQueryres As New QueryAnswer
        Dim aJSON As JObject

        Dim aContact_Info__c_String As String
        Dim anAccount_Info__c_String As String

        Try
            ' Without a key no request is sent. F91 is set, and JsonContent keeps whatever
            ' QueryAnswer starts with.
            If QUERY_DESCRI.PK_value = String.Empty Then
                aQueryres.ErrorMessage = "No account name or number query value"
                aQueryres.ErrorCode = "F91"
            Else
                ' define query
                Dim aWebrequest As WebRequest = WebRequest.Create(CX.URI + "services/data/v28.0/sobjects/account/" + QUERY_DESCRI.PK_value)
                ' PK_value is appended to the path as given, so the caller supplies the record id.
                Dim anHTTP_Request As HttpWebRequest = aWebrequest
                aWebrequest.Method = "GET"
                aWebrequest.Headers("Authorization") = "Bearer " + CX.Token
                aWebrequest.ContentType = "application/json"

                ' execute query 
                Dim aWebresponse As HttpWebResponse = Nothing
                Try
                    ' 401 becomes F11. Other failures are rethrown to the outer Catch as F15.
                    aWebresponse = anHTTP_Request.GetResponse
                Catch Ex2 As WebException
                    Dim aWebException As WebException = Ex2
                    Dim aWebexepRes As HttpWebResponse = aWebException.Response
                    If aWebexepRes IsNot Nothing AndAlso aWebexepRes.StatusCode = HttpStatusCode.Unauthorized Then
                        aQueryres.JsonContent = "[]"
                        aQueryres.ErrorCode = "F11"
                        aQueryres.ErrorMessage = "Error code: " + aQueryres.ErrorCode + " " + aWebexepRes.StatusDescription
                        Return aQueryres
                    Else
                        Throw
                    End If
                End Try

                ' get results if response OK
                If aWebresponse.StatusCode = HttpStatusCode.OK Then
                    Dim aStreamResponse As Stream = aWebresponse.GetResponseStream()
                    Dim aReader As StreamReader = New StreamReader(aStreamResponse)
                    Dim aJsonContent As String = aReader.ReadToEnd()
                    If aJsonContent <> String.Empty Then
                        aJSON = Newtonsoft.Json.Linq.JObject.Parse(aJsonContent)
                        ' SelectToken gives Nothing when a member is absent, and ToString on
                        ' Nothing throws. A reply missing any of the three members therefore ends
                        ' as F15.
                        anAccount_Info__c_String = aJSON.SelectToken("Account_Info__c").ToString()
                        aContact_Info__c_String = aJSON.SelectToken("Contact_Info__c").ToString()
                        Dim anAttributes_String As String = aJSON.SelectToken("attributes").ToString()
                        ' The contact part is left out when its text is empty or exactly "Null".
                        If aContact_Info__c_String = "Null" Or aContact_Info__c_String = String.Empty Then
                            ' Splices two objects by dropping the last character of the first and
                            ' the first character of the second. Account text {"a":1} and
                            ' attributes {"type":"Account"} give {"a":1, "type":"Account"}. This
                            ' relies on both texts starting with "{" and ending with "}", and an
                            ' empty text makes Substring throw, which ends as F15.
                            aQueryres.JsonContent = anAccount_Info__c_String.Substring(0, anAccount_Info__c_String.Length - 1) + ", " + anAttributes_String.Substring(1)
                        Else
                            Dim aQueryResAcct As String = anAccount_Info__c_String.Substring(0, anAccount_Info__c_String.Length - 1) + ", " + anAttributes_String.Substring(1)
                            ' The same splice is repeated to add the contact members behind the
                            ' account and attributes members.
                            aQueryres.JsonContent = aQueryResAcct.Substring(0, aQueryResAcct.Length - 1) + ", " + aContact_Info__c_String.Substring(1)
                        End If
                    Else
                        ' An empty body gives "[]" with no error code.
                        aQueryres.JsonContent = "[]"
                    End If
                Else
                    aQueryres.JsonContent = "[]"
                    ' F13 plus the status enum name, for non-200 statuses that GetResponse does
                    ' not throw on.
                    aQueryres.ErrorCode = "F13" + aWebresponse.StatusCode.ToString
                    aQueryres.ErrorMessage = "Error code: " + aQueryres.ErrorCode + " " + aWebresponse.StatusDescription
                End If
                aWebresponse.Close()
            End If

        Catch ex As Exception
            aQueryres.JsonContent = "[]"
            ' Catch-all, including absent members, splice failures and rethrown network errors.
            aQueryres.ErrorCode = "F15"
            aQueryres.ErrorMessage = "Error code: " + aQueryres.ErrorCode + " " + ex.Message
        End Try

        Return aQueryres
    End Function


    '=================================================================================================================================
    '   Function Update_A_Record() : This function updates data field(s) from a DB record identified by his primary key
    '    With no primary key a new contact is inserted, named after the current date and time
    '=================================================================================================================================
    Public Function Update_A_Record(CX As CX_ICR_Info, QUERY_DESCRI As CX_REQUEST) As QueryAnswer
        ' Has two paths chosen by PK_value. With no key it creates a contact, seeding Last_Name
        ' with a timestamp. With a key it POSTs the columns to the sobjects root, seeded with
        ' Last_Name for contacts or Id for accounts. Both paths turn each DB_Columns entry into a
        ' "name":"value" pair and send the body as UTF-8 JSON.
        Dim aQueryRes As New QueryAnswer
        Dim aContact_ObjectId As String
        ' VB string comparison treats Nothing as equal to String.Empty, so a missing key also
        ' takes the create path.
        If QUERY_DESCRI.PK_value = String.Empty Then
            ' if no object id, self create if we are updating a contact (this step in the push cycle comes first)
            Try
                ' reformat the current date to set the name of the contact
                aContact_ObjectId = CStr(Now.Year) +
                    Right("0" + Now.Month.ToString, 2) +
                    Right("0" + Now.Day.ToString, 2) +
                    Right("0" + Now.Hour.ToString, 2) +
                    Right("0" + Now.Minute.ToString, 2) +
                    Right("0" + Now.Second.ToString, 2)
                ' Can't create a contact with no lastname, so we fix a default contact name
                ' create a websrequest object with salesforce URI
                Dim aWebRequest As WebRequest = WebRequest.Create(CX.URI + "services/data/v28.0/sobjects/contact/")
                ' WRITE MODE
                Dim aHTTP_Request As HttpWebRequest = aWebRequest
                ' Create request: a POST to the contact collection with the bearer token.
                aWebRequest.Method = "POST"
                aWebRequest.Headers("Authorization") = "Bearer " + CX.Token
                aWebRequest.ContentType = "application/json"
                Dim aString_SOQL As String = String.Empty
                ' Only "contact" gets a seed member, and "account" is refused with S34. Any other
                ' table name leaves the body empty before the columns are appended.
                If QUERY_DESCRI.Table = "contact" Then
                    aString_SOQL = "{" + """Last_Name""" + ":" +
                                                """" + aContact_ObjectId + """" + " " +
                                                String.Empty
                ElseIf QUERY_DESCRI.Table = "account" Then
                    ' Can't create an Account :not an object Table
                    aQueryRes.JsonContent = String.Empty
                    ' Returns before any request is sent. The text is appended to whatever
                    ' ErrorMessage already holds.
                    aQueryRes.ErrorCode = "S34"
                    aQueryRes.ErrorMessage += " cannot create a new Account Object"
                    Return aQueryRes
                End If

                ' Each column value is converted with ToString. A column whose value is Nothing
                ' throws here, which ends as S36.
                For Each aField As COLUMN_DESCRI In QUERY_DESCRI.DB_Columns
                    Dim aField_value As String = aField.ColumnValue.ToString()
                    Dim aField_value_without_quotes As String = String.Empty
                    ' replace HTML characters in field values
                    ' if the field starts and ends with a double quote ", add line breaks if required
                    If ((aField_value.IndexOf("""") = 0 And aField_value.LastIndexOf("""") = aField_value.Length - 1)) Then
                        ' remove lines double quotes
                        aField_value_without_quotes = aField_value.Substring(1, aField_value.Length - 2)
                    Else
                        ' Both "And" operands are always evaluated. A value wrapped in double
                        ' quotes, such as "abc", loses them and becomes abc. A one-character value
                        ' made of a single quote mark matches both tests, and Substring(1, -1)
                        ' then throws, giving S36. An empty value matches neither test and is
                        ' kept.
                        aField_value_without_quotes = aField_value
                    End If
                    ' Only these eight exact spellings of line and paragraph tags are turned into
                    ' the two characters \n, which a JSON reader reads as a newline. Other forms
                    ' such as <Br> or <br/> pass through unchanged.
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "<br>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "<BR>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "</br>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "</BR>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "<p>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "<P>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "</p>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "</P>", "\n")
                    ' Embedded double quotes get a backslash so the value stays inside its JSON
                    ' string.
                    aField_value_without_quotes = Replace(aField_value_without_quotes, """", "\""")
                    ' Each column adds ,"Name":"value" followed by a space. With a City column
                    ' holding Rome, the body grows to {"Last_Name":"<stamp>" ,"City":"Rome" .
                    aString_SOQL += "," + """" + aField.ColumnName.ToString() + """" + ":" +
                                            """" + aField_value_without_quotes + """" + " "
                Next
                ' The trailing separator is handed to JsonHelper.PS_Replace, and the closing brace
                ' is added afterwards.
                aString_SOQL = JsonHelper.PS_Replace(aString_SOQL, ", ")
                aString_SOQL += "}"

                ' execute request
                Dim aByte_SOQL As Byte() = Encoding.UTF8.GetBytes(aString_SOQL)
                ' Byte length, not character length, because UTF-8 characters outside ASCII take
                ' more than one byte.
                aWebRequest.ContentLength = aByte_SOQL.Length
                Dim aDataStream As Stream = aWebRequest.GetRequestStream()
                aDataStream.Write(aByte_SOQL, 0, aByte_SOQL.Length)
                aDataStream.Close()
                ' get result
                Dim aWebresponse As HttpWebResponse = Nothing
                Try
                    ' 401 becomes G21, the same code the update path uses. Other failures end as
                    ' S36.
                    aWebresponse = aHTTP_Request.GetResponse
                Catch Ex2 As WebException
                    Dim aWebException As WebException = Ex2
                    Dim aWebexepRes As HttpWebResponse = aWebException.Response
                    If aWebexepRes IsNot Nothing AndAlso aWebexepRes.StatusCode = HttpStatusCode.Unauthorized Then
                        aQueryRes.JsonContent = "[]"
                        aQueryRes.ErrorCode = "G21"
                        aQueryRes.ErrorMessage = "Error code: " + aQueryRes.ErrorCode + " " + aWebexepRes.StatusDescription
                        Return aQueryRes
                    Else
                        Throw
                    End If
                End Try

                ' Parse Results: get ID field if inserted in contact
                If aWebresponse.StatusCode = HttpStatusCode.OK Then
                    ' Only status 200 counts as success. Any other status that GetResponse returns
                    ' without throwing lands in S31 plus the status enum name.
                    Dim aStreamResponse As Stream = aWebresponse.GetResponseStream()
                    Dim aReader As StreamReader = New StreamReader(aStreamResponse)
                    Dim aJsonContent As String = aReader.ReadToEnd()
                    Dim aJSON As JObject
                    aJSON = Newtonsoft.Json.Linq.JObject.Parse(aJsonContent)
                    ' The new record id is read from the reply. A reply without "id" throws and
                    ' ends as S36.
                    Dim aContactId As String = aJSON.SelectToken("id").ToString()
                    aQueryRes.JsonContent = aContactId
                    ' S37 is set on success. It signals that JsonContent holds a newly created
                    ' contact id, not an error.
                    aQueryRes.ErrorCode = "S37"
                    aQueryRes.ErrorMessage += " Contact ID: "
                    aReader.Close()
                    aStreamResponse.Close()
                Else
                    aQueryRes.JsonContent = "[]"
                    ' S31 plus the status enum name.
                    aQueryRes.ErrorCode = "S31" + aWebresponse.StatusCode.ToString
                    aQueryRes.ErrorMessage = "Error code: " + aQueryRes.ErrorCode + " " + aWebresponse.StatusDescription
                End If
                aWebresponse.Close()

            Catch ex As Exception
                aQueryRes.JsonContent = String.Empty
                ' Catch-all for the create path. JsonContent is set to empty text, not "[]".
                aQueryRes.ErrorCode = "S36"
                aQueryRes.ErrorMessage = "Error code: Contact update error " + ex.Message
            End Try
        Else

            ' define query
            Try
                ' Update path: a POST to the sobjects root. The key is carried in the body, as
                ' Last_Name for contacts or Id for accounts, not in the URL.
                Dim aWebrequest As WebRequest = WebRequest.Create(CX.URI + "services/data/v28.0/sobjects/")
                Dim anHTTP_Request As HttpWebRequest = aWebrequest
                aWebrequest.Method = "POST"
                aWebrequest.Headers("Authorization") = "Bearer " + CX.Token
                aWebrequest.ContentType = "application/json"
                Dim aString_SOQL As String = String.Empty
                ' For "contact" the key goes into Last_Name, and for "account" into Id. Other
                ' tables get no seed member, as in the create path.
                If QUERY_DESCRI.Table = "contact" Then
                    aString_SOQL = "{" + """Last_Name""" + ":" +
                                                    """" + QUERY_DESCRI.PK_value + """" + " " +
                                                    String.Empty
                ElseIf QUERY_DESCRI.Table = "account" Then
                    aString_SOQL = "{" + """Id""" + ":" +
                                                      """" + QUERY_DESCRI.PK_value + """" + " " +
                                                      String.Empty
                End If

                ' Same column conversion as the create path, including quote stripping, tag
                ' replacement and quote escaping. A change to one loop has to be made in both to
                ' keep the two paths consistent.
                For Each aField As COLUMN_DESCRI In QUERY_DESCRI.DB_Columns
                    Dim aField_value As String = aField.ColumnValue.ToString()
                    Dim aField_value_without_quotes As String = String.Empty
                    ' if the field starts and ends with a double quote ", add line breaks if required
                    If ((aField_value.IndexOf("""") = 0 And aField_value.LastIndexOf("""") = aField_value.Length - 1)) Then
                        ' remove lines double quotes
                        aField_value_without_quotes = aField_value.Substring(1, aField_value.Length - 2)
                    Else
                        aField_value_without_quotes = aField_value
                    End If
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "<br>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "<BR>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "</br>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "</BR>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "<p>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "<P>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "</p>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, "</P>", "\n")
                    aField_value_without_quotes = Replace(aField_value_without_quotes, """", "\""")
                    aString_SOQL += "," + """" + aField.ColumnName.ToString() + """" + ":" +
                                                """" + aField_value_without_quotes + """" + " "
                Next
                aString_SOQL = JsonHelper.PS_Replace(aString_SOQL, ", ")
                aString_SOQL += "}"

                ' execute request
                Dim aByte_SOQL As Byte() = Encoding.UTF8.GetBytes(aString_SOQL)
                aWebrequest.ContentLength = aByte_SOQL.Length
                Dim aDataStream As Stream = aWebrequest.GetRequestStream()
                aDataStream.Write(aByte_SOQL, 0, aByte_SOQL.Length)
                aDataStream.Close()
                ' get result
                Dim aWebresponse As HttpWebResponse = Nothing

                Try
                    ' 401 again becomes G21, so G21 alone does not tell which path ran.
                    aWebresponse = anHTTP_Request.GetResponse
                Catch Ex2 As WebException
                    Dim aWebException As WebException = Ex2
                    Dim aWebexepRes As HttpWebResponse = aWebException.Response
                    If aWebexepRes IsNot Nothing AndAlso aWebexepRes.StatusCode = HttpStatusCode.Unauthorized Then
                        aQueryRes.JsonContent = "[]"
                        aQueryRes.ErrorCode = "G21"
                        aQueryRes.ErrorMessage = "Error code: " + aQueryRes.ErrorCode + " " + aWebexepRes.StatusDescription
                        Return aQueryRes
                    Else
                        Throw
                    End If
                End Try

                If aWebresponse.StatusCode = HttpStatusCode.OK Then
                    Dim aStreamResponse As Stream = aWebresponse.GetResponseStream()
                    Dim aReader As StreamReader = New StreamReader(aStreamResponse)
                    Dim aJsonContent As String = aReader.ReadToEnd()
                    ' The raw reply text is returned unparsed.
                    aQueryRes.JsonContent = aJsonContent
                    aReader.Close()
                    aStreamResponse.Close()
                Else
                    aQueryRes.JsonContent = "[]"
                    ' G22 plus the status enum name.
                    aQueryRes.ErrorCode = "G22" + aWebresponse.StatusCode.ToString
                    aQueryRes.ErrorMessage = "Error code: " + aQueryRes.ErrorCode + " " + aWebresponse.StatusDescription
                End If
                aWebresponse.Close()

            Catch ex As Exception
                aQueryRes.JsonContent = String.Empty
                ' Same S36 code and message as the create path.
                aQueryRes.ErrorCode = "S36"
                aQueryRes.ErrorMessage = "Error code: Contact update error " + ex.Message
            End Try

        End If
        Return aQueryRes
    End Function
    '---------------------------------------------------------
    Function AddCustomer(CX As CX_ICR_Info, Name As String, FLname As String, CampaignId As String) As QueryAnswer
        ' Inserts one campaign-history record with a POST. Its Name is a yyyyMMddHHmmss-style
        ' timestamp, and it carries the given campaign id and the contact's last and first names.
        ' On success the new record id is returned in JsonContent with an empty ErrorCode. The
        ' error codes are H21, H22 and H24.
        Dim aQueryRes As New QueryAnswer

        Try
            ' Name and FLname get the same tag-to-\n replacement and quote escaping as column
            ' values in Update_A_Record, but no stripping of surrounding quotes. CampaignId is
            ' inserted as given.
            Name = Replace(Name, "<br>", "\n")
            Name = Replace(Name, "<BR>", "\n")
            Name = Replace(Name, "</br>", "\n")
            Name = Replace(Name, "</BR>", "\n")
            Name = Replace(Name, "<p>", "\n")
            Name = Replace(Name, "<P>", "\n")
            Name = Replace(Name, "</p>", "\n")
            Name = Replace(Name, "</P>", "\n")
            Name = Replace(Name, """", "\""")
            FLname = Replace(FLname, "<br>", "\n")
            FLname = Replace(FLname, "<BR>", "\n")
            FLname = Replace(FLname, "</br>", "\n")
            FLname = Replace(FLname, "</BR>", "\n")
            FLname = Replace(FLname, "<p>", "\n")
            FLname = Replace(FLname, "<P>", "\n")
            FLname = Replace(FLname, "</p>", "\n")
            FLname = Replace(FLname, "</P>", "\n")
            FLname = Replace(FLname, """", "\""")

            ' Each part is zero-padded to two digits by prefixing "0" and keeping the last two
            ' characters. Month 3 gives "03", and month 12 gives "012", which becomes "12".
            Dim aContact_ObjectId As String
            ' reformat the current date
            aContact_ObjectId = CStr(Now.Year) +
                Right("0" + Now.Month.ToString, 2) +
                Right("0" + Now.Day.ToString, 2) +
                Right("0" + Now.Hour.ToString, 2) +
                Right("0" + Now.Minute.ToString, 2) +
                Right("0" + Now.Second.ToString, 2)

            Dim aWebrequest As WebRequest = WebRequest.Create(CX.URI + "services/data/v28.0/sobjects/ICR__CAMPAIGN__History__c/")
            aWebrequest.Method = "POST"
            aWebrequest.Headers("Authorization") = "Bearer " + CX.Token
            aWebrequest.ContentType = "application/json"
            ' WebRequest.Create returns an HttpWebRequest for http and https addresses, and this
            ' assignment relies on that.
            Dim aHTTP_Request As HttpWebRequest = aWebrequest

            ' create the String_SOQL request to insert a customer (contact) wih a campaign
            Dim aString_SOQL As String = "{" + """Name""" + ":" +
                    """" + aContact_ObjectId + """" + ", " +
                    """CAMPAIGN__c""" + ":" +
                    """" + CampaignId + """" + ", " +
                    """Contact_Last_Name__c""" + ":" +
                    """" + Name + """" + ", " +
                    """Contact_First_Name__c""" + ":" +
                    """" + FLname + """" +
                    "}"

            ' The body's byte count is needed for ContentLength before the request stream opens.
            Dim aByte_ARRAY As Byte() = Encoding.UTF8.GetBytes(aString_SOQL)
            aWebrequest.ContentLength = aByte_ARRAY.Length
            Dim aDataStream As Stream = aWebrequest.GetRequestStream()
            aDataStream.Write(aByte_ARRAY, 0, aByte_ARRAY.Length)
            aDataStream.Close()
            ' get result
            Dim aWebresponse As HttpWebResponse = Nothing
            Try
                ' 401 becomes H21. Other HTTP and network failures end as H24.
                aWebresponse = aHTTP_Request.GetResponse
            Catch Ex2 As WebException
                Dim aWebException As WebException = Ex2
                Dim aWebexepRes As HttpWebResponse = aWebException.Response
                If aWebexepRes IsNot Nothing AndAlso aWebexepRes.StatusCode = HttpStatusCode.Unauthorized Then
                    aQueryRes.JsonContent = "[]"
                    aQueryRes.ErrorCode = "H21"
                    aQueryRes.ErrorMessage = "Error code: " + aQueryRes.ErrorCode + " " + aWebexepRes.StatusDescription
                    Return aQueryRes
                Else
                    Throw
                End If
            End Try

            ' Only status 200 is read as success. A reply without "id" throws and ends as H24.
            If aWebresponse.StatusCode = HttpStatusCode.OK Then
                Dim aStreamResponse As Stream = aWebresponse.GetResponseStream()
                Dim aReader As StreamReader = New StreamReader(aStreamResponse)
                Dim aJsonContent As String = aReader.ReadToEnd()
                Dim aJSON As JObject
                aJSON = Newtonsoft.Json.Linq.JObject.Parse(aJsonContent)
                Dim aContactId As String = aJSON.SelectToken("id").ToString()
                aQueryRes.JsonContent = aContactId
                aQueryRes.ErrorCode = String.Empty
                ' Leaves ErrorMessage unchanged, so a success result carries no error text added
                ' here.
                aQueryRes.ErrorMessage += String.Empty
                aReader.Close()
                aStreamResponse.Close()
            Else
                aQueryRes.JsonContent = "[]"
                ' H22 plus the status enum name, for non-200 statuses that GetResponse does not
                ' throw on.
                aQueryRes.ErrorCode = "H22" + aWebresponse.StatusCode.ToString
                aQueryRes.ErrorMessage = "Error code: " + aQueryRes.ErrorCode + " " + aWebresponse.StatusDescription
            End If
            aWebresponse.Close()
        Catch ex As Exception
            aQueryRes.JsonContent = String.Empty
            ' Catch-all for this method. JsonContent is set to empty text, not "[]".
            aQueryRes.ErrorCode = "H24"
            aQueryRes.ErrorMessage = "Error code: Adding customer " + ex.Message
        End Try
        Return aQueryRes
    End Function

End Class
