' Keyed collection of list items indexed by each item's Value, so sibling items need distinct
' values.
Imports System.Collections.ObjectModel

Public Class ListitemCollection
    Inherits KeyedCollection(Of String, Listitem)

    Protected Overrides Function GetKeyForItem(ByVal item As Listitem) As String
        Return item.Value
    End Function

    Public Overloads Function Add(ByVal value As System.String, Optional ByVal description As System.String = Nothing, Optional ByVal definition As System.String = Nothing) As Listitem
        Dim l As Listitem = New Listitem(value, description, Nothing, definition)
        ' A value already in this collection makes this throw ArgumentException; Datatype stays
        ' Nothing.
        MyBase.Add(l)
        Return l
    End Function

    Public Function Count() As Integer
        Return MyBase.Count
    End Function

End Class
