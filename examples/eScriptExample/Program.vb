''' <summary>
''' Does the eScript host's part for PluginMySQL: InitCX, then a few calls, printing each answer.
''' Usage: eScriptExample.exe server database user password
''' </summary>
Public Module Program

    ''' <summary>
    ''' Print writes JsonContent when ErrorCode is empty, and otherwise the code and the message. An
    ''' empty ErrorCode is the success signal that Main and every answer here rely on.
    ''' </summary>
    Private Sub Print(ByVal Name As String, ByVal Answer As QueryAnswer)
        Console.WriteLine(Name & ": " & If(Answer.ErrorCode = String.Empty, Answer.JsonContent, Answer.ErrorCode & " " & Answer.ErrorMessage))
    End Sub

    ''' <summary>
    ''' Main returns 2 for a wrong argument count and 1 when InitCX reports an error. Otherwise it
    ''' returns 0: failures of the later calls are printed but do not change the exit code.
    ''' </summary>
    Public Function Main(ByVal Args As String()) As Integer
        If Args.Length <> 4 Then
            Console.WriteLine("usage: eScriptExample.exe server database user password")
            Return 2
        End If
        Dim Plugin As New PluginMySQL
        Dim Info = Plugin.InitCX(New PluginMySQL.CX_DESCRIPTION(Args(0), Args(1), Args(2), Args(3)))
        Console.WriteLine("InitCX: " & If(Info.ErrorCode = String.Empty, Info.Tables & " tables, " & Info.Views & " views", Info.ErrorMessage))
        If Info.ErrorCode <> String.Empty Then Return 1

        ' Each column is a ';'-separated group ended by '@', starting with its name and type, so
        ' this spec makes two columns, ID and NAME.
        Print("CreateFullTable", Plugin.CreateFullTable(Info, "example_contacts", "ID;INT;null;0;0;1@NAME;VARCHAR;40;0;0;0@"))
        Print("Insert_Query", Plugin.Insert_Query(Info, "INSERT INTO example_contacts (ID, NAME) VALUES (1, 'Ann'), (2, 'Bob')"))
        Print("Select_Query", Plugin.Select_Query(Info, "SELECT * FROM example_contacts ORDER BY ID"))
        Print("Search_Query", Plugin.Search_Query(Info, "example_contacts", "[{""Column"":""NAME"",""Key"":""Bo""}]"))
        Print("DelTable", Plugin.DelTable(Info, "example_contacts"))
        Return 0
    End Function

End Module
