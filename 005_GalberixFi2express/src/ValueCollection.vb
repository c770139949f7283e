Public Class ValueCollection
    Inherits Fi2ObjectCollection(Of Value)

    ''' <summary>
    ''' Only code is required; as in the Value constructor, a Scheme is created only when a scheme
    ''' argument is given.
    ''' </summary>
    Public Overloads Function Add(ByVal code As String, Optional ByVal value As String = Nothing, _
                        Optional ByVal schemeId As String = Nothing, _
                        Optional ByVal schemeName As String = Nothing, _
                        Optional ByVal schemeUrl As String = Nothing) As Value
        Dim v As New Value(code, value, schemeId, schemeName, schemeUrl)
        MyBase.Add(v)
        Return v
    End Function
End Class
