' Loads class lists by id from the class-list folder and keeps each in a shared dictionary, so
' repeated calls with the same id return the same List object.
''' <summary>
''' Class for classlists
''' </summary>
''' <remarks></remarks>
Public Class Classlist
    Inherits Galberix.Fi2express.Lists.List

    Private Shared cache As New Dictionary(Of String, List)

    Protected Friend Sub New()
    End Sub

    ''' <summary>
    ''' Load a class list
    ''' </summary>
    ''' <param name="listId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Shadows Function Load(ByVal listId As String) As List

        If Not cache.ContainsKey(listId) Then
            ' Shadowing hides List.Load(String), which treats its argument as a path; this call
            ' builds the address from the id instead.
            Dim l As List = Galberix.Fi2express.Lists.List.Load(listId, ListType.Classlist)

            If l Is Nothing Then
                Return Nothing
            End If

            ' A Nothing result is never cached, so a later call with that id tries again.
            cache.Add(listId, l)
        End If

        Return cache(listId)

    End Function

End Class
