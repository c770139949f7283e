Public Class LangStringCollection
    Inherits Fi2ObjectCollection(Of LangString)


    ''' <summary>
    ''' Creates a LangString from the name, adds it, and returns it so the caller can keep
    ''' configuring it.
    ''' </summary>
    Overloads Function Add(ByVal name As String) As LangString
        Dim n As New LangString(name)
        MyBase.Add(n)
        Return n
    End Function

    Overloads Function Add(ByVal name As String, ByVal lang As String) As LangString
        Dim n As New LangString(name, lang)
        MyBase.Add(n)
        Return n
    End Function


End Class
