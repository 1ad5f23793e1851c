Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization

''' <summary>
''' Text and JSON helpers shared by the plug-ins.
''' </summary>
Public Module JsonHelper

    ''' <summary>
    ''' Pre-pass on SQL text before it is run: runs of spaces and tabs become one space; line
    ''' breaks stay, so a -- comment ends with its line.
    ''' </summary>
    Public Function PS_Set_SHA256Hash(ByVal Sql As String) As String
        If Sql Is Nothing Then Return Sql
        Return Regex.Replace(Sql, "[ \t]+", " ").Trim()
    End Function

    ''' <summary>
    ''' A table as a JSON array with one object per row, column name to value, within the
    ''' serializer's default size limit.
    ''' </summary>
    Public Function PS_ConvertToJSON(ByVal Table As DataTable) As String
        Return ToJson(Table, New JavaScriptSerializer())
    End Function

    ''' <summary>
    ''' As PS_ConvertToJSON, with no size limit.
    ''' </summary>
    Public Function PS_ConvertToJSON_NO_LIMIT(ByVal Table As DataTable) As String
        Dim Serializer As New JavaScriptSerializer()
        Serializer.MaxJsonLength = Integer.MaxValue
        Return ToJson(Table, Serializer)
    End Function

    Private Function ToJson(ByVal Table As DataTable, ByVal Serializer As JavaScriptSerializer) As String
        Dim Rows As New List(Of Dictionary(Of String, Object))
        For Each Row As DataRow In Table.Rows
            Dim Item As New Dictionary(Of String, Object)
            For Each Column As DataColumn In Table.Columns
                Item.Add(Column.ColumnName, If(Row.IsNull(Column), Nothing, Row(Column)))
            Next
            Rows.Add(Item)
        Next
        Return Serializer.Serialize(Rows)
    End Function

    ''' <summary>
    ''' Drops Trailing from the end of Text when Text ends with it.
    ''' </summary>
    Public Function PS_Replace(ByVal Text As String, ByVal Trailing As String) As String
        If Text IsNot Nothing AndAlso Trailing <> String.Empty AndAlso Text.EndsWith(Trailing) Then
            Return Text.Substring(0, Text.Length - Trailing.Length)
        End If
        Return Text
    End Function

    ''' <summary>
    ''' Exception text made fit for one line of a JSON or RTF answer: line breaks become spaces and
    ''' double quotes single ones.
    ''' </summary>
    Public Function PS_Replace(ByVal Text As String) As String
        If Text Is Nothing Then Return Text
        Return Regex.Replace(Text, "[\r\n\t]+", " ").Replace("""", "'")
    End Function

    ''' <summary>
    ''' A column name as given, without the quotes around it, so that the caller quotes it once.
    ''' </summary>
    Public Function PS_Replace_ReservedWords(ByVal Name As String) As String
        If Name Is Nothing Then Return Name
        Return Name.Trim().Trim("`"c, "["c, "]"c)
    End Function

End Module
