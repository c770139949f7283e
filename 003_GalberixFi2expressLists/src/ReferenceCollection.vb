' Keyed collection of item references indexed by Id, so ids must be unique within one item.
Imports System.Collections.ObjectModel

Public Class ReferenceCollection
    Inherits KeyedCollection(Of String, Reference)

    Protected Overrides Function GetKeyForItem(ByVal item As Reference) As String
        Return item.Id
    End Function

    Public Function Add(ByVal id As System.String, ByVal value As System.String) As Reference
        Dim r As Reference = New Reference(id, value)
        ' A duplicate Id throws ArgumentException.
        MyBase.Add(r)
        Return r
    End Function

    Public Function Count() As Integer
        ' Same number as the base Count property.
        Return MyBase.Count
    End Function

End Class
