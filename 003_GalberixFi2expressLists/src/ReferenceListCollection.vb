' Keyed collection of reference lists indexed by Id, with helpers that build and add a
' ReferenceList in one call.
Imports System.Collections.ObjectModel

Public Class ReferenceListCollection
    Inherits KeyedCollection(Of String, ReferenceList)

    Protected Overrides Function GetKeyForItem(ByVal item As ReferenceList) As String
        Return item.Id
    End Function

    Public Function Add(ByVal id As System.String, ByVal name As System.String) As ReferenceList
        ' Delegates with a Nothing link.
        Return Me.Add(id, name, Nothing)
    End Function

    Public Function Add(ByVal id As System.String, ByVal name As System.String, ByVal link As System.String) As ReferenceList
        Dim r As ReferenceList = New ReferenceList(id, name, link)
        ' A duplicate Id throws ArgumentException, also when a loaded file repeats an id.
        MyBase.Add(r)
        Return r
    End Function

    Public Function Count() As Integer
        Return MyBase.Count
    End Function

End Class
