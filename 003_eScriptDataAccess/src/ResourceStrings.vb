''' <summary>
''' Stands for the plug-ins' hidden strings, which are not in this repository. Nothing is decoded
''' here: a call fails plainly.
''' </summary>
Public Module ResourceStrings

    Public Function dz(ByVal Id As Integer) As String
        Throw New NotSupportedException("Hidden string " & Id & " is not available.")
    End Function

End Module
