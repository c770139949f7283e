''' <summary>
''' File helpers the delivery data uses.
''' </summary>
Public Module Funktioner

    ''' <summary>
    ''' The file's bytes as a Base64 string, for a document carried inside the message.
    ''' </summary>
    Public Function FileToBase64(ByVal filePath As String) As String
        Return Convert.ToBase64String(IO.File.ReadAllBytes(filePath))
    End Function

End Module
