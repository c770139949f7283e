' Loads value lists by id from the value-list folder and keeps each in a shared dictionary, so
' repeated calls with the same id return the same List object.
''' <summary>
''' Class for valuelists
''' </summary>
''' <remarks></remarks>
Public Class Valuelist
    Inherits Galberix.Fi2express.Lists.List

    ''' <summary>
    ''' Uses the default case-sensitive comparer, so 'sfk' and 'SFK' are loaded and cached as
    ''' separate entries.
    ''' </summary>
    Private Shared cache As New Dictionary(Of String, List)

    Protected Friend Sub New()
    End Sub

    ''' <summary>
    ''' Load a value list
    ''' </summary>
    ''' <param name="listId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Shadows Function Load(ByVal listId As String) As List

        If Not cache.ContainsKey(listId) Then
            Dim l As List = Galberix.Fi2express.Lists.List.Load(listId, ListType.Valuelist)

            If l Is Nothing Then
                Return Nothing
            End If

            ' A Nothing result is never cached, so a later call retries.
            cache.Add(listId, l)
        End If

        Return cache(listId)

    End Function

End Class
