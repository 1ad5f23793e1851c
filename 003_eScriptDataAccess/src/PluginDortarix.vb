' Connects to a remote contact-list REST API and presents its lists to the calling program as
' tables. InitCX exchanges the credentials in a CX_DESCRIPTION for a bearer token. It then walks
' every service and that service's field set to fill Dortarix_ListTable with bracketed,
' comma-separated strings. The returned CX_Dortarix_Info is the state that every later call takes.
' GetDBSchematic turns those strings into a JSON column description whose TableName values, such
' as CONTACT_LIST_TABLE_12_3, Select_A_Record and Update_A_Record later split back into a service
' id and a list key. Search_Query, Select_A_Record and Update_A_Record each return a QueryAnswer
' and report a 401 response as an expired token.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq
Imports RestSharp

''' <summary>
''' The only field of its own is the dispose flag. Every call gets its connection state through a
''' CX_Dortarix_Info argument, so one instance can serve several connections side by side.
''' </summary>
Public Class PluginDortarix
    Implements IDisposable

    ''' <summary>
    ''' class représentant le produit les informations d'une cnx à un CX
    ''' </summary>
    <Serializable()> Public Class CX_Dortarix_Info
        ''' <summary>
        ''' Connection state returned by InitCX and passed to every other call. Token is the bearer
        ''' token, and Dortarix_ListTable holds the field entries built by Search_Contact_Tables.
        ''' </summary>
        Public Designation As String
        ''' <summary>
        ''' Stays String.Empty when the token request fails or its reply has no access_token. InitCX
        ''' tests for that empty value to decide that the connection failed.
        ''' </summary>
        Public Token As String
        Public Plugin As String
        Public URI As String
        ''' <summary>
        ''' InitCX sets this to the number of entries in Dortarix_ListTable. There is one entry per
        ''' field per service, not one per service, so a service with five fields adds five.
        ''' </summary>
        Public Tables As Integer
        ''' <summary>
        ''' InitCX sets this to 0 on every path, and the parameterless constructor also starts it at
        ''' 0.
        ''' </summary>
        Public Views As Integer
        Public Dortarix_tenant As String
        ''' <summary>
        ''' The parameterless constructor starts this at -1. InitCX overwrites it with the
        ''' description's value, which is 0 when the CX_DESCRIPTION was built with its own
        ''' constructors and never assigned.
        ''' </summary>
        Public Dortarix_ServiceID As Integer
        Public Dortarix_ContactListID As Integer
        ''' <summary>
        ''' Base URL for all contact-list calls. Search_Contact_Tables_Internal lowercases it and
        ''' strips "/servicelist", while the other calls use it exactly as stored.
        ''' </summary>
        Public Dortarix_Url_To_Contact As String
        ''' <summary>
        ''' One string per service field, in the shape "[serviceId],[serviceName],
        ''' [fieldKey],fieldName", for example "[12],[Main], [3],First Name".
        ''' </summary>
        Public Dortarix_ListTable As ArrayList
        ''' <summary>
        ''' Stays empty on success. InitCX sets a distinct code on each of its three failure paths,
        ''' so callers can check this instead of Token.
        ''' </summary>
        Public ErrorCode As String
        Public ErrorMessage As String

        ''' <summary>
        ''' Gives the strings empty values and the list a new empty ArrayList. GetDBSchematic can
        ''' then take Dortarix_ListTable.Count even when InitCX stopped before filling the list.
        ''' </summary>
        Public Sub New()
            Me.Designation = String.Empty
            Me.Token = String.Empty
            Me.URI = String.Empty
            Me.Plugin = "PluginDortarix"
            Me.Tables = 0
            Me.Views = 0
            Me.ErrorCode = String.Empty
            Me.ErrorMessage = String.Empty

            Me.Dortarix_tenant = String.Empty
            Me.Dortarix_ServiceID = -1
            Me.Dortarix_ContactListID = -1
            Me.Dortarix_Url_To_Contact = String.Empty

            Me.Dortarix_ListTable = New ArrayList
        End Sub
        ''' <summary>
        ''' Stores every argument as given. The ArrayList is kept by reference, so later changes the
        ''' caller makes to that list show through here.
        ''' </summary>
        Sub New(ByVal Me_Designation As String,
                ByVal Me_Token As String,
                ByVal Me_Plugin As String,
                ByVal Me_URI As String,
                ByVal Me_Tables As Integer,
                ByVal Me_Views As Integer,
                ByVal Me_Dortarix_tenant As String,
                ByVal Me_Dortarix_ServiceID As Integer,
                ByVal Me_Dortarix_ContactListID As Integer,
                ByVal Me_Dortarix_Url_To_Contact As String,
                ByVal Me_Dortarix_ListTable As ArrayList,
                ByVal Me_ErrorCode As String,
                ByVal Me_ErrorMessage As String)
            Me.Designation = Me_Designation
            Me.Token = Me_Token
            Me.Plugin = Me_Plugin
            Me.URI = Me_URI
            Me.Tables = Me_Tables
            Me.Views = Me_Views
            Me.ErrorCode = Me_ErrorCode
            Me.ErrorMessage = Me_ErrorMessage

            Me.Dortarix_tenant = Me_Dortarix_tenant
            Me.Dortarix_ServiceID = Me_Dortarix_ServiceID
            Me.Dortarix_ContactListID = Me_Dortarix_ContactListID
            Me.Dortarix_Url_To_Contact = Me_Dortarix_Url_To_Contact
            Me.Dortarix_ListTable = Me_Dortarix_ListTable
        End Sub

    End Class

    ''' <summary>
    ''' class représentant la description d'un CX
    ''' </summary>
    <Serializable()> Public Class CX_DESCRIPTION
        ''' <summary>
        ''' Input to InitCX. URI is the token endpoint base, and Dortarix_Url_To_Contact is the base
        ''' for the contact-list calls.
        ''' </summary>
        Public URI As String
        ''' <summary>
        ''' Client id, secret, scope, tenant, username and password are all sent as form fields of
        ''' InitCX's password-grant token request.
        ''' </summary>
        Public Dortarix_client_id As String
        Public Dortarix_client_secret As String
        Public Dortarix_scope As String
        Public Dortarix_tenant As String
        Public Dortarix_username As String
        Public Dortarix_password As String
        Public Dortarix_Url_To_Contact As String
        ''' <summary>
        ''' InitCX copies both IDs into CX_Dortarix_Info. In the calls shown they appear only in the
        ''' trace and in error text; the field walk does not filter on them.
        ''' </summary>
        Public Dortarix_ServiceID As Integer
        Public Dortarix_ContactListID As Integer
        ''' <summary>
        ''' InitCX never reads this list; it builds its own through Search_Contact_Tables.
        ''' </summary>
        Public Dortarix_ListTable As ArrayList

        ''' <summary>
        ''' This constructor leaves Dortarix_ListTable as Nothing and the integer IDs at 0.
        ''' </summary>
        Public Sub New()
            ' client_id, client_secret, scope, tenant and Dortarix_Url_To_Contact also stay
            ' Nothing here until the caller assigns them before calling InitCX.
            Me.Dortarix_username = String.Empty
            Me.Dortarix_password = String.Empty

            Me.URI = String.Empty
        End Sub
        ''' <summary>
        ''' Sets only the user credentials and the token base. Client settings, tenant, contact base
        ''' and IDs must still be assigned before InitCX.
        ''' </summary>
        Public Sub New(ByVal Me_Dortarix_username As String,
                ByVal Me_Dortarix_password As String,
                ByVal Me_URI As String)
            Me.Dortarix_username = Me_Dortarix_username
            Me.Dortarix_password = Me_Dortarix_password

            Me.URI = Me_URI
        End Sub
    End Class

#Region "IDisposable Support"
    ''' <summary>
    ''' Only Dispose(disposing) reads this flag. The class holds no connection or stream between
    ''' calls, so disposing only flips it.
    ''' </summary>
    Private disposedValue As Boolean = False ' Pour détecter les appels redondants

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            Me.disposedValue = True
        End If
    End Sub


    ' Ce code a été ajouté pour implémenter correctement le modèle Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ne pas modifier ce code. Placez le code de nettoyage dans Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' initialisation de la connexion au CTM.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function InitCX(ByVal aCX As CX_DESCRIPTION) As CX_Dortarix_Info
        ' The routing fields are copied first. Even a failed connection then returns an object
        ' that carries the URI, tenant, IDs and contact base.
        Dim myCX_Dortarix_Info As New CX_Dortarix_Info

        ''''''''''''''''''''''''''''''''''''''
        myCX_Dortarix_Info.URI = aCX.URI
        myCX_Dortarix_Info.Dortarix_ServiceID = aCX.Dortarix_ServiceID
        myCX_Dortarix_Info.Dortarix_ContactListID = aCX.Dortarix_ContactListID
        myCX_Dortarix_Info.Dortarix_tenant = aCX.Dortarix_tenant
        myCX_Dortarix_Info.Dortarix_Url_To_Contact = aCX.Dortarix_Url_To_Contact

        Dim mySearchResult As IRestResponse
        Dim Dortarix_CreateRestRequest As RestSharp.RestRequest
        Dim myTrace As String = String.Empty

        Try
            ' The client targets aCX.URI, and the token path is relative to it. The 5000 ms
            ' timeout bounds only this token call.
            Dim client As RestClient = New RestClient(aCX.URI)
            Dortarix_CreateRestRequest = New RestRequest("/connect/token", Method.POST)
            Dortarix_CreateRestRequest.Timeout = 5000
            Dortarix_CreateRestRequest.AddHeader("content-type", "application/x-www-form-urlencoded")
            Dortarix_CreateRestRequest.AddHeader("cache-control", "no-cache")
            ' Because of the urlencoded content type on a POST, RestSharp sends these parameters
            ' as form fields in one body.
            Dortarix_CreateRestRequest.AddParameter("grant_type", "password")
            Dortarix_CreateRestRequest.AddParameter("client_id", aCX.Dortarix_client_id)
            Dortarix_CreateRestRequest.AddParameter("client_secret", aCX.Dortarix_client_secret)
            Dortarix_CreateRestRequest.AddParameter("scope", aCX.Dortarix_scope)
            Dortarix_CreateRestRequest.AddParameter("tenant", aCX.Dortarix_tenant)
            Dortarix_CreateRestRequest.AddParameter("username", aCX.Dortarix_username)
            Dortarix_CreateRestRequest.AddParameter("password", aCX.Dortarix_password)

            ' The trace is assembled before the request runs so the catch below can log it and the
            ' search-failure message can append it. The client secret and password appear only as
            ' asterisks.
            myTrace = "curl -X POST ""https://login.medallia.com/connect/token"" -d ""client_id=" & aCX.Dortarix_client_id &
              "&" & "***" &
              "&" & aCX.Dortarix_scope &
              "&" & aCX.Dortarix_tenant &
              "&" & aCX.Dortarix_username &
              "&" & "***" &
              "&" & aCX.Dortarix_Url_To_Contact &
              "&" & aCX.Dortarix_ServiceID.ToString &
              "&" & aCX.Dortarix_ContactListID.ToString

            ' Execute reports HTTP and transport failures through the response object rather than
            ' by throwing. A failure therefore shows up as empty Content or a missing
            ' access_token, both checked next.
            mySearchResult = client.Execute(Dortarix_CreateRestRequest)
            If mySearchResult.Content <> String.Empty Then
                ' A non-JSON body makes JObject.Parse throw into the catch below. A JSON body
                ' without access_token yields Nothing.
                Dim myJSon = JObject.Parse(mySearchResult.Content)
                myCX_Dortarix_Info.Token = CType(myJSon.SelectToken("access_token"), String)
            End If
            ' VB compares Nothing equal to String.Empty, so this branch catches both an empty body
            ' and a JSON reply that lacks access_token.
            If myCX_Dortarix_Info.Token = String.Empty Then
                myCX_Dortarix_Info.ErrorCode = "Connect Token"
                myCX_Dortarix_Info.ErrorMessage = "[" & myCX_Dortarix_Info.ErrorCode & "] " & aCX.URI
                ' Each detail sits in its own Try because ErrorException is Nothing when the
                ' transport succeeded. A failing detail is dropped, and the later ones are still
                ' appended.
                Try
                    myCX_Dortarix_Info.ErrorMessage &= ", mySearchResult.ErrorMessage = " & mySearchResult.ErrorMessage
                Catch
                End Try
                Try
                    myCX_Dortarix_Info.ErrorMessage &= ", mySearchResult.ErrorException.Message = " & mySearchResult.ErrorException.Message
                Catch
                End Try
                Try
                    myCX_Dortarix_Info.ErrorMessage &= ", mySearchResult.StatusDescription = " & mySearchResult.StatusDescription
                Catch
                End Try
                Return myCX_Dortarix_Info

            End If
        Catch ex As Exception
            ' Reached on a parse error or an exception raised while building or sending the
            ' request. The full trace with masked secrets goes to the PluginDortarix logger.
            myCX_Dortarix_Info.ErrorCode = "Error Connect Token"
            myCX_Dortarix_Info.ErrorMessage = "[" & myCX_Dortarix_Info.ErrorCode & "] Can't Connect to " & aCX.URI & ", [Exception Details] " & ex.Message & "."

            Dim log As log4net.ILog
            log = log4net.LogManager.GetLogger("PluginDortarix")
            log.Error(("[PluginDortarix InitCX (CONNECT)]" & myTrace), ex)

            Return myCX_Dortarix_Info
        End Try

        ''''''''''''''''''''''''
        Try
            ' This runs only once a token is in hand. The helpers log and swallow their own
            ' request failures, so a failing service gives fewer entries; only what escapes them
            ' lands in this catch.
            myCX_Dortarix_Info.Dortarix_ListTable = Search_Contact_Tables(myCX_Dortarix_Info)

            ''''''''
            myCX_Dortarix_Info.Tables = myCX_Dortarix_Info.Dortarix_ListTable.Count
            myCX_Dortarix_Info.Views = 0
        Catch ex As Exception
            myCX_Dortarix_Info.Tables = 0
            myCX_Dortarix_Info.Views = 0

            myCX_Dortarix_Info.ErrorCode = "Exception Search Contact DB"
            ' The message shows the service URL built from the configured ServiceID, and it
            ' appends the trace.
            myCX_Dortarix_Info.ErrorMessage = "[" & myCX_Dortarix_Info.ErrorCode & "] Can't Search Contact DB from " & aCX.Dortarix_Url_To_Contact & "/api/contactlist/" & aCX.Dortarix_tenant & "/service/" & aCX.Dortarix_ServiceID.ToString & ", ErrorMessage = " & ex.Message & myTrace
            Return myCX_Dortarix_Info
        End Try

        ' On success ErrorCode and ErrorMessage are still empty, and Token and Dortarix_ListTable
        ' are filled.
        Return myCX_Dortarix_Info
    End Function

    ''' <summary>
    ''' Liste, pour chaque Service ID du contact list, les champs de ce service
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Search_Contact_Tables(ByVal CX As CX_Dortarix_Info) As ArrayList
        ' Walks two levels: first the list of services, then one field-set call per service,
        ' flattening both into strings.
        Dim i, j As Integer
        Dim myArrayList_Of_ServiceID As ArrayList
        Dim My_ArrayList_Of_ServiceID_Fields As ArrayList
        Dim myDortarix_ListTable As New ArrayList

        Dim myKey As String

        myArrayList_Of_ServiceID = Search_Contact_Tables_Internal(CX)

        For i = 0 To myArrayList_Of_ServiceID.Count - 1
            ' Element 0 of each service entry is the service_id stored as an Integer in an Object.
            ' It is passed late-bound to the Integer parameter.
            My_ArrayList_Of_ServiceID_Fields = Search_Contact_Tables_ServiceID(CX, myArrayList_Of_ServiceID(i)(0))
            For j = 0 To My_ArrayList_Of_ServiceID_Fields.Count - 1
                ' Example: service 12 named Main, with field key 3 named First Name, gives
                ' "[12],[Main], [3],First Name". GetDBSchematic later strips brackets, dots and
                ' spaces and splits on commas, so names must not contain commas.
                myKey = "[" & myArrayList_Of_ServiceID(i)(0).ToString & "],[" & myArrayList_Of_ServiceID(i)(1).ToString & "], [" & My_ArrayList_Of_ServiceID_Fields(j)(0).ToString & "]," & My_ArrayList_Of_ServiceID_Fields(j)(1).ToString
                myDortarix_ListTable.Add(myKey)
            Next j
        Next i

        ' Entries stay grouped by service, in the order the search returned the services.
        ' GetDBSchematic relies on this grouping to fetch each service only once.
        Return myDortarix_ListTable
    End Function

    ''' <summary>
    ''' POST {url_to_contact}/api/contactlist/{tenant}/search
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Search_Contact_Tables_Internal(ByVal CX As CX_Dortarix_Info) As ArrayList
        Dim myArrayList_Of_Table As New ArrayList
        ' The whole base is lowercased before "/servicelist" is removed, so the removal matches
        ' any casing. Example: "HOST/ServiceList" becomes "host", then
        ' "host/api/contactlist/{tenant}/search".
        Dim myDortarix_urlString As String = Replace(CX.Dortarix_Url_To_Contact.ToLower, "/servicelist", String.Empty) & "/api/contactlist/" & CX.Dortarix_tenant & "/search"

        Try
            Dim myHttpRequest As WebRequest = WebRequest.Create(myDortarix_urlString)
            myHttpRequest.Method = "POST"
            myHttpRequest.Headers("authorization") = "Bearer " & CX.Token
            myHttpRequest.ContentType = "application/json"
            myHttpRequest.Timeout = 5000

            Dim myHttpPostRequest As HttpWebRequest = CType(myHttpRequest, HttpWebRequest)

            ' The search is sent with no criteria, as an empty JSON object.
            Dim ReqDataStr As String = "{}"
            Dim ReqDataByteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(ReqDataStr)
            ' ContentLength must be set before GetRequestStream is opened. It is the UTF-8 byte
            ' count, 2 for "{}".
            myHttpRequest.ContentLength = ReqDataByteArray.Length

            Dim myRequestStream As Stream = myHttpRequest.GetRequestStream

            myRequestStream.Write(ReqDataByteArray, 0, ReqDataByteArray.Length)
            myRequestStream.Close()    '<!> Appel de myHttpPostRequest

            Dim myHttpWebResponse As HttpWebResponse
            myHttpWebResponse = Nothing

            Try
                ' HttpWebRequest throws WebException on 4xx and 5xx statuses. An expired token
                ' therefore ends here with an empty list and a log entry, not an error code.
                myHttpWebResponse = myHttpPostRequest.GetResponse

            Catch ex As WebException
                Dim myResponse As HttpWebResponse = ex.Response
                Dim log As log4net.ILog
                log = log4net.LogManager.GetLogger("PluginDortarix")
                log.Error("[Search_Contact_Tables_Internal]", ex)

                Return myArrayList_Of_Table
            End Try

            ' A status that neither throws nor equals OK is only logged, and the list stays empty.
            If myHttpWebResponse.StatusCode = HttpStatusCode.OK Then

                Dim myResponseStream As Stream = myHttpWebResponse.GetResponseStream
                Dim myStreamReader As New StreamReader(myResponseStream)

                Dim myResponse As String = myStreamReader.ReadToEnd

                If myResponse <> String.Empty Then
                    Dim myJSonFinal As JObject = JObject.Parse(myResponse)

                    ''''''''
                    Dim myStr_JSon_Results As String = myJSonFinal.SelectToken("results").ToString
                    Dim myJ_SON_Results As JArray = JArray.Parse(myStr_JSon_Results)
                    Dim myCount As Integer = myJ_SON_Results.Count

                    Dim idx As Integer

                    For idx = 0 To myCount - 1

                        ' Each service becomes a two-element ArrayList: service_id cast to
                        ' Integer, then name as String. Search_Contact_Tables reads them by index
                        ' 0 and 1.
                        Dim myService_ID = CType(JArray.Parse(myJSonFinal.SelectToken("results").ToString)(idx).SelectToken("service_id"), Integer)
                        Dim mySelected_Service_Name = CType(JArray.Parse(myJSonFinal.SelectToken("results").ToString)(idx).SelectToken("name"), String)

                        Dim myServiceIDDescri As New ArrayList
                        myServiceIDDescri.Add(myService_ID)
                        myServiceIDDescri.Add(mySelected_Service_Name)

                        myArrayList_Of_Table.Add(myServiceIDDescri)

                    Next
                End If ' myResponse <> String.Empty 

                myStreamReader.Close()
                myResponseStream.Close()
            Else
                Dim log As log4net.ILog
                log = log4net.LogManager.GetLogger("PluginDortarix")
                log.Error(("[Search_Contact_Tables_Internal] StatusCode = " & myHttpWebResponse.StatusCode.ToString & "[myHttpWebResponse.Err]" & myHttpWebResponse.StatusDescription))
            End If

            myHttpWebResponse.Close()

        Catch ex As Exception
            Dim log As log4net.ILog
            log = log4net.LogManager.GetLogger("PluginDortarix")
            log.Error("[Search_Contact_Tables_Internal]", ex)
        End Try

        ' Returns whatever was gathered before any failure, possibly nothing. Callers cannot tell
        ' a failed search from a tenant with no services.
        Return myArrayList_Of_Table
    End Function

    ''' <summary>
    ''' GET {url_to_contact}/api/contactlist/{tenant}/service/{Service_ID}/member_fieldset
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Search_Contact_Tables_ServiceID(ByVal CX As CX_Dortarix_Info,
                                                     ByVal aServiceID As Integer) As ArrayList
        Dim myArrayList_Of_ServiceID As New ArrayList

        Try
            ''''''''''
            Dim myDortarix_urlString As String = String.Empty

            ' Uses the stored base unchanged, unlike the service search, which lowercases it and
            ' drops "/servicelist".
            myDortarix_urlString = CX.Dortarix_Url_To_Contact & "/api/contactlist/" & CX.Dortarix_tenant & "/service/" & aServiceID.ToString & "/member_fieldset"

            Dim myHttpRequest As WebRequest = WebRequest.Create(myDortarix_urlString)
            myHttpRequest.Method = "GET"
            myHttpRequest.Headers("authorization") = "Bearer " & CX.Token
            myHttpRequest.ContentType = "application/json"
            myHttpRequest.Timeout = 5000

            ' Any HTTP error status, 401 included, throws here. The catch then returns the list as
            ' it stands, which is empty at this point.
            Dim myHttpGetResponse As WebResponse = myHttpRequest.GetResponse
            Dim jmResponseStream As Stream = myHttpGetResponse.GetResponseStream

            Dim myStreamReader As New StreamReader(jmResponseStream)

            Dim myResponse As String
            myResponse = myStreamReader.ReadToEnd
            myStreamReader.Close()
            myHttpGetResponse.Close()

            If myResponse <> String.Empty Then    ''<!> ERROR 401 : token obsolete
                Dim myJSonFinal As JObject = JObject.Parse(myResponse)

                ''''''''
                Dim myStr_JSon_Results As String = myJSonFinal.SelectToken("results").ToString
                Dim myJ_SON_Results As JArray = JArray.Parse(myStr_JSon_Results)
                Dim myCount As Integer = myJ_SON_Results.Count

                Dim idx As Integer

                For idx = 0 To myCount - 1

                    ' key is cast to Integer, so a non-numeric key throws and ends the walk for
                    ' this service. The fields added before it are kept.
                    Dim myKeyName = CType(JArray.Parse(myJSonFinal.SelectToken("results").ToString)(idx).SelectToken("key"), Integer)
                    Dim myDisplayName = CType(JArray.Parse(myJSonFinal.SelectToken("results").ToString)(idx).SelectToken("display_name"), String)

                    Dim my_DB_FieldCode_DisplayName As New ArrayList
                    my_DB_FieldCode_DisplayName.Add(myKeyName)
                    my_DB_FieldCode_DisplayName.Add(myDisplayName)

                    myArrayList_Of_ServiceID.Add(my_DB_FieldCode_DisplayName)

                Next ' idx = 0 To myCount - 1
            End If ' myResponse <> String.Empty 

        Catch ex As Exception
            Dim log As log4net.ILog
            log = log4net.LogManager.GetLogger("PluginDortarix")
            log.Error("[Search_Contact_Tables_ServiceID]" & aServiceID.ToString, ex)
        End Try

        ' Each element is a pair: field key as Integer and display_name as String, read by index 0
        ' and 1 in Search_Contact_Tables.
        Return myArrayList_Of_ServiceID
    End Function

    ''' <summary>
    ''' Cette méthode va chercher le schema de la Table Contact list
    ''' </summary>
    ''' <param name="CX">connexion au th_desktop</param>
    ''' <returns>objet QueryAnswer contenant en JSon content le nom des tables avec, projetées en JSON, les données des champs</returns>
    ''' <remarks>
    ''' {url_to_contact}/api/contactlist/{tenant}/service/{service_id}/member_fieldset
    ''' retourne, entres autres, les champs du service
    ''' Pour chaque table, elle va chercher les différents champs de la table afin de constituter le descriptif des colonnes nécessaires à l'élaboration du .Dbml
    ''' </remarks>
    Public Function GetDBSchematic(ByVal CX As CX_Dortarix_Info) As QueryAnswer
        ' JsonContent is built as text: an opening bracket, one object per column per list entry,
        ' then a JsonHelper.PS_Replace pass with a comma before the closing bracket.
        Dim myQueryAnswer As New QueryAnswer
        Dim j As Integer
        Dim myTable As String

        myQueryAnswer.JsonContent = "["

        Dim log As log4net.ILog
        log = log4net.LogManager.GetLogger("PluginDortarix")
        ' Dortarix_ListTable must not be Nothing here. A CX_Dortarix_Info from InitCX or the
        ' parameterless constructor always has a list, possibly empty.
        log.Error("[GetDBSchematic]START... @[" & CX.Dortarix_ListTable.Count.ToString)

        Dim i As Integer
        Dim myResult As String
        Dim TableFieldCodeField() As String
        Dim myTableDbName As String
        ' Remembers the service last fetched, so a run of entries from the same service triggers
        ' only one fetch. -1 stands for none yet.
        Dim myLast_ServiceID As Integer = -1
        Dim myDortarix_urlString As String
        Dim myIntKey As Integer
        Dim myFieldKey As Integer
        For i = 0 To CX.Dortarix_ListTable.Count - 1

            ' Example: "[12],[Main], [3],First Name" becomes "12,Main,3,FirstName" after brackets,
            ' dots and spaces go. The split gives service id, service name, field key and field
            ' name.
            myTable = Replace(CStr(CX.Dortarix_ListTable(i)), "[", String.Empty)
            myTable = Replace(myTable, "]", String.Empty)
            myTable = Replace(myTable, ".", String.Empty)
            myTable = Replace(myTable, " ", String.Empty)
            ''_ServiceID_,_ServiceNAME_,_FieldKey_,FieldName
            TableFieldCodeField = Split(myTable, ",", , CompareMethod.Binary)
            ' These CInt calls sit outside the Try, so a non-numeric id or key makes the whole
            ' method throw instead of returning an error code.
            myIntKey = CInt(TableFieldCodeField(0))
            myFieldKey = CInt(TableFieldCodeField(2))
            myDortarix_urlString = CX.Dortarix_Url_To_Contact & "/api/contactlist/" & CX.Dortarix_tenant & "/service/" & myIntKey.ToString & "/member_fieldset"

            ''Evite de passer 2 fois si le même Service ID
            If myLast_ServiceID = myIntKey Then
                Continue For
            Else
                myLast_ServiceID = myIntKey
            End If

            log.Error("[GetDBSchematic][URL=" & myDortarix_urlString)

            ''''
            Try
                ' Follows paging: each reply's next value becomes the URL of the following pass. A
                ' missing next gives Nothing, which VB compares equal to String.Empty, so the loop
                ' stops after the last page.
                Do
                    Dim myHttpRequest As WebRequest = WebRequest.Create(myDortarix_urlString)
                    myHttpRequest.Method = "GET"
                    myHttpRequest.Headers("authorization") = "Bearer " & CX.Token
                    myHttpRequest.ContentType = "application/json"
                    myHttpRequest.Timeout = 5000

                    Dim myHttpGetResponse As WebResponse = myHttpRequest.GetResponse
                    Dim myResponseStream As Stream = myHttpGetResponse.GetResponseStream
                    Dim myStreamReader As New StreamReader(myResponseStream)

                    Dim myResponse As String
                    myResponse = myStreamReader.ReadToEnd
                    myStreamReader.Close()
                    myHttpGetResponse.Close()

                    If myResponse <> String.Empty Then    ''<!> ERROR 401 : token obsolete
                        log.Error("[GetDBSchematic][myJSON_Descriptif_Table=" & myResponse)

                        Dim myJSON_Descriptif_Table As JObject = JObject.Parse(myResponse)
                        Dim myResult_Number_Of_Fields = CType(Val(myJSON_Descriptif_Table.SelectToken("resultCount")), Integer)
                        myDortarix_urlString = CType(myJSON_Descriptif_Table.SelectToken("next"), String)

                        Dim myStr_JSon_Results As String = myJSON_Descriptif_Table.SelectToken("results").ToString
                        Dim myJ_SON_Results As JArray = JArray.Parse(myStr_JSon_Results)
                        Dim mySize As Integer = myJ_SON_Results.Count
                        ' The column template is reset per page, so each page's columns are
                        ' expanded and appended to JsonContent separately.
                        myResult = String.Empty

                        For j = 0 To mySize - 1
                            ' A missing or null string_based gives Nothing, and If treats Nothing
                            ' as False, so such a field is left out.
                            Dim myFieldHeading As Boolean? = CType(JArray.Parse(myJSON_Descriptif_Table.SelectToken("results").ToString)(j).SelectToken("string_based"), Boolean?)
                            If myFieldHeading Then

                                Dim myFieldName = JArray.Parse(myJSON_Descriptif_Table.SelectToken("results").ToString)(j).SelectToken("display_name").ToString
                                ' A field whose display_name is in isValidOpenAPI_CX_DataType's
                                ' list is left out of the schema. Every other string-based field
                                ' becomes a column.
                                If Not isValidOpenAPI_CX_DataType(myFieldName) Then

                                    Dim myFieldAccessType As Integer = CInt(JArray.Parse(myJSON_Descriptif_Table.SelectToken("results").ToString)(j).SelectToken("access_type").ToString)

                                    Dim myComputed = CType(JArray.Parse(myJSON_Descriptif_Table.SelectToken("results").ToString)(j).SelectToken("computed"), Boolean)

                                    Dim myID = JArray.Parse(myJSON_Descriptif_Table.SelectToken("results").ToString)(j).SelectToken("dbname").ToString

                                    ' GetHTMLInputType maps the access_type code to the column's
                                    ' type string.
                                    Dim myFieldHTML = GetHTMLInputType(myFieldAccessType)

                                    ''La visualisation du champ dépend du type d'accès
                                    Dim myTypeField As String = String.Empty
                                    ' Example: access_type 231 gives type Date from
                                    ' GetHTMLInputType and TypeField Text. Any other code leaves
                                    ' TypeField empty.
                                    If myFieldAccessType = 231 Then
                                        myTypeField = "Text"
                                    End If
                                    ' "MyDbName" and "MyHHScriptDisplayingName" are placeholders,
                                    ' filled in per table by the loop below. FieldReadOnly holds
                                    ' the negation of computed as a JSON boolean, and type
                                    ' comes from the access_type code.
                                    myResult = myResult & "{""TableName"":""MyDbName"",""TableDisplayName"":""MyHHScriptDisplayingName"",""ColumnName"":""" & myFieldName & """,""displayColumnName"":""" & Replace(myID, """", String.Empty) & """,""FieldReadOnly"":" & (Not myComputed).ToString.ToLower & ",""type"":""" & myFieldHTML & """,""TypeField"":""" & myTypeField & """},"
                                End If
                            End If
                        Next j

                        ''''''''''''''''''''''''''''''
                        For j = 0 To CX.Dortarix_ListTable.Count - 1

                            ' Every list entry of the service just fetched gets a copy of the
                            ' page's column template, so each entry becomes its own table carrying
                            ' all of the service's columns. Two entries and three columns give six
                            ' objects.
                            myTable = Replace(CStr(CX.Dortarix_ListTable(j)), "[", String.Empty)
                            myTable = Replace(myTable, "]", String.Empty)
                            myTable = Replace(myTable, ".", String.Empty)
                            myTable = Replace(myTable, " ", String.Empty)
                            TableFieldCodeField = Split(myTable, ",", , CompareMethod.Binary)
                            myIntKey = CInt(TableFieldCodeField(0))
                            myFieldKey = CInt(TableFieldCodeField(2))

                            ' Example: "12,Main,3,FirstName" gives TableName
                            ' CONTACT_LIST_TABLE_12_3 and TableDisplayName [Main].FirstName.
                            ' Select_A_Record and Update_A_Record split that name back at its
                            ' underscores.
                            myTableDbName = "CONTACT_LIST_TABLE_" & TableFieldCodeField(0) & "_" & TableFieldCodeField(2)
                            Dim myHHScriptDisplayingName = "[" & TableFieldCodeField(1) & "]." & TableFieldCodeField(3)

                            ' myLast_ServiceID holds the service being paged, so only that
                            ' service's entries take the template.
                            If myLast_ServiceID = myIntKey Then
                                myQueryAnswer.JsonContent &= Replace(Replace(myResult, "MyDbName", myTableDbName), "MyHHScriptDisplayingName", myHHScriptDisplayingName)
                            End If
                        Next j
                        ''''''''''''''''''''''''''''''
                    End If ' myResponse <> String.Empty
                Loop While myDortarix_urlString <> String.Empty

            Catch ex As Exception
                ' A failure on any page replaces everything built so far, opening bracket
                ' included, with one fallback object and an error code. The outer loop then goes
                ' on with the next entry.
                Dim log2 As log4net.ILog
                log2 = log4net.LogManager.GetLogger("PluginDortarix")
                log2.Error("[GetDBSchematic][myDortarix_urlString=" & myDortarix_urlString, ex)
                myQueryAnswer.ErrorCode = "Exception <GetDBSchematic> Return"
                myQueryAnswer.ErrorMessage = "[" & myQueryAnswer.ErrorCode & "] " & ex.Message
                myQueryAnswer.JsonContent = "{""ColumnName"":""?"",""displayColumnName"":"""",""computed"":""0""}"
            End Try

        Next i

        ' Applied once, after all services and pages, just before the closing bracket is added.
        myQueryAnswer.JsonContent = JsonHelper.PS_Replace(myQueryAnswer.JsonContent, ",")
        myQueryAnswer.JsonContent &= "]"
        log.Error("[GetDBSchematic][myQueryAnswer.JsonContent2=" & myQueryAnswer.JsonContent)
        Return myQueryAnswer
    End Function

    ''' <summary>
    ''' Functions used in GetDBSchematic
    ''' </summary>
    ''' <param name="myTypeFieldType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isValidOpenAPI_CX_DataType(ByVal myTypeFieldType As String) As Boolean
        ' Names listed here return True, and GetDBSchematic excludes those columns. Any name not
        ' listed returns False and the field is kept.
        Select Case myTypeFieldType
            Case "ContactID"
                Return True
            Case "LastUpdate"
                Return True
            Case "ContactListTypeName"
                Return True
            Case "_ServiceID_"
                Return True
            Case "ContactListId"
                Return True
            Case "IdContactList"
                Return True

            Case "_ServiceKey_"
                Return True
            Case "IdVisitor"
                Return True

            Case "Name"
                Return True
            Case "Overview"
                Return True
            Case "Handle"
                Return True
            Case "Email"
                Return True
            Case "Title"
                Return True
            Case "Tags"
                Return True
            Case "Blog"
                Return True
            Case "Twitter"
                Return True
            Case "Facebook"
                Return True
            Case "LinkedIn"
                Return True
            Case "Address"
                Return True
            Case "Address2"
                Return True
            Case "City"
                Return True
            Case "State"
                Return True
            Case "Country"
                Return True
            Case "PostalCode"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Search is a JSON array of objects with FieldName and value properties, and other properties
    ''' are ignored. Table is sent as schematable.
    ''' </summary>
    Public Function Search_Query(ByVal CX As CX_Dortarix_Info, ByVal Table As String, ByVal Search As String) As QueryAnswer
        Dim myQueryAnswer As New QueryAnswer

        Try
            Dim myFieldValue As String
            Dim myFieldName As String
            Dim mySearchCondition As String = "{"
            Dim myFieldList As String = String.Empty

            Dim myJson_Search_Query As Newtonsoft.Json.Linq.JArray
            ' A Search that is not a JSON array makes JArray.Parse throw, and the outer catch
            ' reports it as Exception Search_Query.
            myJson_Search_Query = Newtonsoft.Json.Linq.JArray.Parse(Search)
            Dim myJsonData As List(Of JToken) = myJson_Search_Query.Children().ToList()
            If myJsonData.Count > 0 Then
                For Each myJToken As JToken In myJsonData
                    myFieldName = String.Empty
                    myFieldValue = String.Empty
                    ' When an object repeats FieldName or value, the last one wins. A missing one
                    ' stays empty.
                    For Each myProp As JProperty In myJToken
                        Dim myPropReader As Newtonsoft.Json.JsonReader = myProp.CreateReader
                        If myProp.Name.ToString = "FieldName" Then
                            myFieldName = CType(myProp.Value, String)
                        ElseIf myProp.Name.ToString = "value" Then
                            myFieldValue = CType(myProp.Value, String)
                        End If
                    Next
                    ' JsonConvert.ToString adds quotes and escapes, so names and values may
                    ' contain quotes or backslashes without breaking the body.
                    myFieldList = myFieldList & Newtonsoft.Json.JsonConvert.ToString(myFieldName) & ","
                    ' Example: {"FieldName":"Email","value":"a@b"} adds
                    ' "Email":[{"value":"a@b","operator":"is"}]. An empty value is sent as "" with
                    ' no operator.
                    If myFieldValue = String.Empty Then
                        mySearchCondition = mySearchCondition & Newtonsoft.Json.JsonConvert.ToString(myFieldName) & ":[{""value"":""""}],"
                    Else
                        mySearchCondition = mySearchCondition & Newtonsoft.Json.JsonConvert.ToString(myFieldName) & ":[{""value"":" & Newtonsoft.Json.JsonConvert.ToString(myFieldValue) & ",""operator"":""is""}],"
                    End If
                Next

            End If

            mySearchCondition = JsonHelper.PS_Replace(mySearchCondition, ",")
            myFieldList = JsonHelper.PS_Replace(myFieldList, ",")
            mySearchCondition &= "}"

            ''''''''''''
            Dim myDortarix_urlString As String = CX.URI & "/api/desktop/5/search"

            Dim myHttpRequest As WebRequest = WebRequest.Create(myDortarix_urlString)
            myHttpRequest.Method = "POST"
            myHttpRequest.Headers("authorization") = "Bearer " & CX.Token
            myHttpRequest.Headers("cache-control") = "no-cache"
            myHttpRequest.ContentType = "application/json"
            Dim Request As HttpWebRequest = CType(myHttpRequest, HttpWebRequest)

            ' Only page 1 with up to 200 rows is asked for, and pagesize and page are sent as
            ' strings. Example body:
            ' {"pagesize":"200","page":"1","schematable":"T","query":{...},"fields":["Email"]}.
            Dim ReqDataStrPost As String = "{""pagesize"":""200"",""page"":""1"",""schematable"":" & Newtonsoft.Json.JsonConvert.ToString(Table) & ",""query"":" & mySearchCondition & ",""fields"":[" & myFieldList & "]}"
            Dim ReqDataByteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(ReqDataStrPost)
            myHttpRequest.ContentLength = ReqDataByteArray.Length

            Dim myRequestStream As Stream = myHttpRequest.GetRequestStream
            myRequestStream.Write(ReqDataByteArray, 0, ReqDataByteArray.Length)
            myRequestStream.Close()

            Dim myHttpWebResponse As HttpWebResponse
            myHttpWebResponse = Nothing
            Try
                myHttpWebResponse = Request.GetResponse
            Catch ex As WebException
                Dim myExceptionResponse As HttpWebResponse = ex.Response
                ' A 401 reply returns at once with JsonContent "{}" and the expired-token code, so
                ' callers can detect it and call InitCX again.
                If (Not myExceptionResponse Is Nothing) AndAlso (myExceptionResponse.StatusCode = HttpStatusCode.Unauthorized) Then
                    ''The access token expired
                    myQueryAnswer.JsonContent = "{}"
                    myQueryAnswer.ErrorCode = "The access token expired"
                    myQueryAnswer.ErrorMessage = "[" & myQueryAnswer.ErrorCode & "] " & myExceptionResponse.StatusDescription
                    Return myQueryAnswer
                Else
                    ' Every other WebException, including one with no response, is rethrown and
                    ' reported by the outer catch as Exception Search_Query.
                    Throw
                End If
            End Try

            ''200 OK -> All good
            If myHttpWebResponse.StatusCode = HttpStatusCode.OK Then
                Dim myResponseStream As Stream = myHttpWebResponse.GetResponseStream
                Dim myStreamReader As New StreamReader(myResponseStream)

                Dim myServerResponse As String
                myServerResponse = myStreamReader.ReadToEnd
                If myServerResponse <> String.Empty Then
                    ''Au lieu de contenir des doubles quotes '"', ces derniers contiennent '\"';
                    ''car ces \ sont rajoutés automatiquement,
                    ''Lorsqu'ils doivent être ajoutés, ils ne le sont pas et casse tout ....
                    myServerResponse = Replace(myServerResponse, "\", String.Empty)
                    myServerResponse = Replace(myServerResponse, "%m%", "\")
                    myServerResponse = Replace(myServerResponse, """"" ", """""" & " ")
                End If
                myQueryAnswer.JsonContent = myServerResponse
                myStreamReader.Close()
                myResponseStream.Close()

            Else
                ' A non-OK status that did not throw gives "{}" with the status in ErrorCode and
                ' its description in ErrorMessage.
                myQueryAnswer.JsonContent = "{}"
                myQueryAnswer.ErrorCode = "Http Execute Code[" & myHttpWebResponse.StatusCode.ToString
                myQueryAnswer.ErrorMessage = "[" & myQueryAnswer.ErrorCode & "] " & myHttpWebResponse.StatusDescription
            End If

            myHttpWebResponse.Close()

        Catch ex As Exception
            myQueryAnswer.JsonContent = "{}"
            myQueryAnswer.ErrorCode = "Exception Search_Query"
            myQueryAnswer.ErrorMessage = "[" & myQueryAnswer.ErrorCode & "] " & ex.Message
        End Try

        Return myQueryAnswer
    End Function

    ''' <summary>
    ''' SELECT : Cette méthode va chercher un enregistrement en indiquant la clé primaire
    ''' </summary>
    ''' <param name="CX">connexion au CX Collaboration</param>
    ''' <param name="QUERY_DESCRI">Classe décrivant la requete</param>
    ''' <returns>objet QueryAnswer contenant en JSON Content au format JSON, les données des champs</returns>
    ''' <remarks></remarks>
    Public Function Select_A_Record(ByVal CX As CX_Dortarix_Info, ByVal QUERY_DESCRI As CX_REQUEST, ByVal isInContactManagement_Version As String) As QueryAnswer
        Dim myQueryAnswer As New QueryAnswer
        Dim myQueryResult As HttpWebResponse
        Dim myHttpRequest As WebRequest

        Dim i As Integer

        ''''''''
        Dim mySearchUrl As String = String.Empty

        ''''''''
        Dim myScope As String = "viewfield"
        Dim myServiceId As String = "message_editor"

        If isInContactManagement_Version <> String.Empty Then
            Try
                ' A value with an underscore after its first character is split. Example:
                ' ME_editfield gives serviceId me and scope editfield. Anything after a second
                ' underscore is dropped.
                If isInContactManagement_Version.IndexOf("_") > 0 Then
                    Dim myV = Split(isInContactManagement_Version, "_")
                    myServiceId = myV(0).ToLower
                    myScope = myV(1)
                Else
                    ' Without such an underscore, only ME is kept as given, not lowercased. Any
                    ' other value falls back to message_editor with scope viewfield.
                    If isInContactManagement_Version = "message_editor" Or isInContactManagement_Version = "ME" Then
                        myServiceId = isInContactManagement_Version
                    Else
                        myServiceId = "message_editor"
                    End If
                End If
            Catch

            End Try
        End If


        Try
            ' An empty primary key returns at once with ErrorCode set, and no request is made.
            If QUERY_DESCRI.PK_value = String.Empty Then
                myQueryAnswer.ErrorMessage = "[Select_A_Record] Value is null for Primary Key"
                myQueryAnswer.ErrorCode = "Select_A_Record PK_Value"
                Return myQueryAnswer
            End If

            ' Example: CONTACT_LIST_TABLE_12_3 gives service 12 and table 3. A name with no second
            ' underscore throws on index 1, which the outer catch reports.
            Dim myServiceName As String = Split(Replace(QUERY_DESCRI.Table, "CONTACT_LIST_TABLE_", String.Empty), "_", , CompareMethod.Binary)(0)
            Dim myListTable As String = Split(Replace(QUERY_DESCRI.Table, "CONTACT_LIST_TABLE_", String.Empty), "_", , CompareMethod.Binary)(1)

            ' Service, table, member id, serviceId and scope are each escaped with
            ' Uri.EscapeDataString. The base and tenant are used as stored.
            mySearchUrl = CX.Dortarix_Url_To_Contact & "/api/contactlist/" & CX.Dortarix_tenant &
                "/service/" & Uri.EscapeDataString(myServiceName.ToString()) &
                "/table/" & Uri.EscapeDataString(myListTable.ToString()) &
                "/member?memberID=" & Uri.EscapeDataString(QUERY_DESCRI.PK_value) &
                "&serviceId=" & Uri.EscapeDataString(myServiceId) &
                "&scope=" & Uri.EscapeDataString(myScope)

            myHttpRequest = WebRequest.Create(mySearchUrl)
            Dim Request As HttpWebRequest = CType(myHttpRequest, HttpWebRequest)
            myHttpRequest.Method = "GET"
            myHttpRequest.Headers("authorization") = "Bearer " & CX.Token
            myHttpRequest.ContentType = "application/json"
            myHttpRequest.Timeout = 5000

            myQueryResult = Nothing
            Try
                myQueryResult = Request.GetResponse
            Catch ex As WebException
                Dim myExceptionResponse = DirectCast(ex.Response, HttpWebResponse)
                If (Not myExceptionResponse Is Nothing) AndAlso (myExceptionResponse.StatusCode = HttpStatusCode.Unauthorized) Then
                    ''The access token expired
                    myQueryAnswer.JsonContent = "{}"
                    myQueryAnswer.ErrorCode = "The access token expired"
                    myQueryAnswer.ErrorMessage = "[" & myQueryAnswer.ErrorCode & "] " & myExceptionResponse.StatusDescription
                    Return myQueryAnswer
                Else
                    Throw
                End If
            End Try

            ''IF query GET suceed
            If myQueryResult.StatusCode = HttpStatusCode.OK Then

                Dim myResponseStream As Stream = myQueryResult.GetResponseStream
                Dim myStreamReader As New StreamReader(myResponseStream)
                Dim myJsonContent As String
                myJsonContent = myStreamReader.ReadToEnd

                myQueryAnswer.JsonContent = "{""table"":["

                Dim mySelect_one_Record As String
                Dim myFieldName As String
                Dim myValue As String
                Dim myReturned_OBJECT As JObject
                Dim myReturned_OBJECT_COLUMN As JObject

                mySelect_one_Record = String.Empty
                ' The member's fields sit under data as a JSON object, each field being an object
                ' that holds value.
                myReturned_OBJECT = JObject.Parse(myJsonContent).SelectToken("data")
                ' Output follows the order of QUERY_DESCRI.DB_Columns. A column absent from data,
                ' or not an object, throws inside the Try and is left out; a missing value is
                ' written as null.
                For i = 0 To QUERY_DESCRI.DB_Columns.Count - 1
                    myFieldName = QUERY_DESCRI.DB_Columns(i).ColumnName
                    Try
                        myReturned_OBJECT_COLUMN = JObject.Parse(myReturned_OBJECT.ToString).SelectToken(myFieldName)
                        myValue = CType(JObject.Parse(myReturned_OBJECT_COLUMN.ToString).SelectToken("value"), String)

                        ' Example: column Email with value a@b gives
                        ' {"ColumnName":"Email","ColumnValue":"a@b"}. The whole answer is
                        ' {"table":[...]}.
                        mySelect_one_Record = mySelect_one_Record & "{""ColumnName"":" & Newtonsoft.Json.JsonConvert.ToString(myFieldName) & ",""ColumnValue"":" & Newtonsoft.Json.JsonConvert.ToString(myValue) & "},"
                    Catch
                    End Try
                Next i

                mySelect_one_Record = JsonHelper.PS_Replace(mySelect_one_Record, ",")
                myQueryAnswer.JsonContent &= mySelect_one_Record & "]}"

            Else
                myQueryAnswer.JsonContent = "{}"
                myQueryAnswer.ErrorCode = "Http Execute Code[" & myQueryResult.StatusCode.ToString
                myQueryAnswer.ErrorMessage = "[" & myQueryAnswer.ErrorCode & "] " & myQueryResult.StatusDescription
            End If

            myQueryResult.Close()

        Catch ex As Exception
            myQueryAnswer.JsonContent = "{}"
            myQueryAnswer.ErrorCode = "Exception Select_A_Record"
            myQueryAnswer.ErrorMessage = "[" & myQueryAnswer.ErrorCode & "] " & ex.Message & ", CX = " & mySearchUrl
        End Try

        Return myQueryAnswer
    End Function

    ''' <summary>
    ''' UPDATE : Cette méthode va MAJ un enregistrement en indiquant la clé primaire
    ''' </summary>
    ''' <param name="CX">connexion au CX Collaboration</param>
    ''' <param name="QUERY_DESCRI">Classe décrivant la requete</param>
    ''' <returns>objet QueryAnswer contenant en JSon content au format JSON, les données des champs</returns>
    ''' <remarks></remarks>
    Public Function Update_A_Record(ByVal CX As CX_Dortarix_Info, ByVal QUERY_DESCRI As CX_REQUEST, ByVal isInContactManagement_Version As String) As QueryAnswer
        Dim ReqDataStrPost As String
        Dim myQueryAnswer As New QueryAnswer
        Dim myQueryResult As HttpWebResponse

        ''''''''
        Dim mySearchUrl As String = String.Empty
        ReqDataStrPost = String.Empty

        ''''''''
        Dim myScope As String = "viewfield"
        Dim myServiceId As String = "message_editor"

        If isInContactManagement_Version <> String.Empty Then
            Try
                If isInContactManagement_Version.IndexOf("_") > 0 Then
                    Dim myV = Split(isInContactManagement_Version, "_")
                    myServiceId = myV(0).ToLower
                    myScope = myV(1)
                Else
                    If isInContactManagement_Version = "message_editor" Or isInContactManagement_Version = "ME" Then
                        myServiceId = isInContactManagement_Version
                    Else
                        myServiceId = "message_editor"
                    End If
                End If
            Catch

            End Try
        End If


        ' This check sits outside the Try, so an empty key returns with its code and no request is
        ' made.
        If QUERY_DESCRI.PK_value = String.Empty Then
            myQueryAnswer.ErrorMessage = "[Update_A_Record] Value is null for Primary Key"
            myQueryAnswer.ErrorCode = "Update_A_Record PK_Value"
            Return myQueryAnswer
        End If

        Try
            ' PK_value is converted to Integer for the key parameter. A non-numeric key throws,
            ' and the catch reports it with an empty JsonContent.
            Dim mycollab_key_id As Integer = QUERY_DESCRI.PK_value
            Dim myServiceName As String = Split(Replace(QUERY_DESCRI.Table, "CONTACT_LIST_TABLE_", String.Empty), "_", , CompareMethod.Binary)(0)
            Dim myListTable As String = Split(Replace(QUERY_DESCRI.Table, "CONTACT_LIST_TABLE_", String.Empty), "_", , CompareMethod.Binary)(1)

            ' The primary key goes out twice: escaped as memberID and as the integer key. The
            ' service and table come from TableName as in Select_A_Record.
            mySearchUrl = CX.Dortarix_Url_To_Contact & "/api/contactlist/" & CX.Dortarix_tenant &
                "/service/" & Uri.EscapeDataString(myServiceName.ToString()) &
                "/table/" & Uri.EscapeDataString(myListTable.ToString()) &
                "/member?memberID=" & Uri.EscapeDataString(QUERY_DESCRI.PK_value) &
                "&key=" & mycollab_key_id.ToString() &
                "&serviceId=" & Uri.EscapeDataString(myServiceId) &
                "&scope=" & Uri.EscapeDataString(myScope)

            Dim myHttpPostRequest As WebRequest = WebRequest.Create(mySearchUrl)

            ' The update is a PATCH whose body is a JSON array with one object per column.
            myHttpPostRequest.Method = "PATCH"
            myHttpPostRequest.Headers("authorization") = "Bearer " & CX.Token
            myHttpPostRequest.ContentType = "application/json"
            myHttpPostRequest.Timeout = 5000

            Dim Request As HttpWebRequest = CType(myHttpPostRequest, HttpWebRequest)
            Dim myValue As String
            Dim myValue2 As String

            ReqDataStrPost = "["

            For Each myColumn_Info In QUERY_DESCRI.DB_Columns

                myValue = myColumn_Info.ColumnValue.ToString

                ' A value wrapped in double quotes at both ends passes through
                ' JsonHelper.PS_Replace with a quote and then loses its first character.
                If myValue.LastIndexOf("""") = myValue.Length - 1 And myValue.IndexOf("""") = 0 Then
                    myValue = JsonHelper.PS_Replace(myValue, """")
                    myValue = myValue.Substring(1)
                End If
                myValue2 = myValue
                ' VB literals have no escape sequences, so these replace the two-character text \r
                ' and \n, not real line breaks, with <br/>.
                myValue2 = Replace(myValue2, "\r", "<br/>")
                myValue2 = Replace(myValue2, "\n", "<br/>")
                ' Entity forms are turned back into plain characters so that JsonConvert.ToString
                ' below escapes the real characters once.
                myValue2 = Replace(myValue2, "&#x27;", "'")
                myValue2 = Replace(myValue2, "&quot;", """")
                myValue2 = Replace(myValue2, "&amp", "&")
                myValue2 = Replace(myValue2, "&#x60;", "`")
                myValue2 = Replace(myValue2, "&lt;", "<")
                myValue2 = Replace(myValue2, "&gt;", ">")

                ' ColumnName is also sent as displayColumnName. Example: Email with a@b gives
                ' {"ColumnName":"Email","displayColumnName":"Email","ColumnValue":"a@b"}.
                ReqDataStrPost = ReqDataStrPost & "{""ColumnName"":" & Newtonsoft.Json.JsonConvert.ToString(myColumn_Info.ColumnName.ToString) & ",""displayColumnName"":" & Newtonsoft.Json.JsonConvert.ToString(myColumn_Info.ColumnName.ToString) & ",""ColumnValue"":" & Newtonsoft.Json.JsonConvert.ToString(myValue2) & "},"
                ReqDataStrPost &= ""
                ReqDataStrPost &= ""
                ReqDataStrPost &= ""
                ReqDataStrPost &= ""
                ReqDataStrPost &= ""
                ReqDataStrPost &= ""
                ReqDataStrPost &= ""

            Next

            ReqDataStrPost = JsonHelper.PS_Replace(ReqDataStrPost, ",")
            ReqDataStrPost &= "]"

            Dim ReqDataByteArray As Byte() = System.Text.Encoding.UTF8.GetBytes(ReqDataStrPost)
            myHttpPostRequest.ContentLength = ReqDataByteArray.Length

            'Send Post Data and Get Response
            Dim myRequestStream As Stream = myHttpPostRequest.GetRequestStream
            myRequestStream.Write(ReqDataByteArray, 0, ReqDataByteArray.Length)
            myRequestStream.Close()    '<!> Appel de myHttpPostRequest

            myQueryResult = Nothing
            Try
                ' A 401 reply returns with the expired-token code. Any other WebException is
                ' rethrown into the outer catch.
                myQueryResult = Request.GetResponse
            Catch ex As WebException
                Dim myExceptionResponse = DirectCast(ex.Response, HttpWebResponse)
                If (Not myExceptionResponse Is Nothing) AndAlso (myExceptionResponse.StatusCode = HttpStatusCode.Unauthorized) Then
                    ''The access token expired
                    myQueryAnswer.JsonContent = "{}"
                    myQueryAnswer.ErrorCode = "The access token expired"
                    myQueryAnswer.ErrorMessage = "[" & myQueryAnswer.ErrorCode & "] " & myExceptionResponse.StatusDescription
                    Return myQueryAnswer
                Else
                    Throw
                End If
            End Try


            ''200 OK
            If myQueryResult.StatusCode = HttpStatusCode.OK Then

                Dim myResponseStream As Stream = myQueryResult.GetResponseStream
                Dim myStreamReader As New StreamReader(myResponseStream)
                Dim myJsonContent As String
                myJsonContent = myStreamReader.ReadToEnd
                ' The response body is returned as it came, with no reshaping, unlike
                ' Select_A_Record.
                myQueryAnswer.JsonContent = myJsonContent

                myStreamReader.Close()
                myResponseStream.Close()
            Else
                myQueryAnswer.JsonContent = "{}"
                myQueryAnswer.ErrorCode = "Http Execute Code[" & myQueryResult.StatusCode.ToString
                myQueryAnswer.ErrorMessage = "[" & myQueryAnswer.ErrorCode & "] " & myQueryResult.StatusDescription
            End If

            myQueryResult.Close()

        Catch ex As Exception
            ' An exception leaves JsonContent empty rather than "{}". The message carries the URL
            ' and the request body built so far.
            myQueryAnswer.JsonContent = String.Empty
            myQueryAnswer.ErrorCode = "Exception Update_A_Record"
            myQueryAnswer.ErrorMessage = "[Exception Update_A_Record] " & ex.Message & ", CX = " & mySearchUrl & ", QUERY_DESCRI.Values= " & ReqDataStrPost

            Return myQueryAnswer
        End Try

        Return myQueryAnswer
    End Function

    ''' <summary>
    ''' Codes 48, 52, 56, 61, 108, 127 and 189 give Text, 104 gives Textarea and 231 gives Date. Any
    ''' other code comes back as its own digits, for example 77 gives "77", which GetDBSchematic
    ''' writes as the column type.
    ''' </summary>
    Private Function GetHTMLInputType(ByVal myAccessCode As Integer) As String
        Select Case myAccessCode
            Case 48
                ''Lecture
                Return "Text"

            Case 52
                ''Lecture
                Return "Text"

            Case 56
                ''Lecture
                Return "Text"

            Case 61
                ''Ecriture
                Return "Text"

            Case 104
                ''NOT DEFFINED
                Return "Textarea"

            Case 108
                ''NOT DEFFINED
                Return "Text"

            Case 127
                ''NOT DEFFINED
                Return "Text"

            Case 189
                ''NOT DEFFINED
                Return "Text"

            Case 231
                Return "Date"

            Case Else
                Return myAccessCode.ToString
        End Select
    End Function

End Class
