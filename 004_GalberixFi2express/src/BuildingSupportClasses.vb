' Hierarchy is a named list of HierarchyItem nodes with free-text descriptions, and both lists are
' created together with the object.
Imports System.Xml.Serialization

<Fi2Serializable("hierarchy")> _
Public Class Hierarchy
    Inherits NamedStandardBase

#Region "Properties"
    ''' <summary>
    ''' Order 110 and 120 make XmlSerializer write every description before any item. Both lists
    ''' are written as unwrapped repeated elements.
    ''' </summary>
    <XmlElement("fi2hierarchy_descr", Order:=110)> _
    <Fi2Collection("", "descr", 100)> _
    Public Property Descriptions() As Collections.ObjectModel.Collection(Of String)
        Get
            Return Me.mDescriptions
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of String))
            Me.mDescriptions = value
        End Set
    End Property
    Private mDescriptions As New Collections.ObjectModel.Collection(Of String)

    <XmlElement("fi2hierarchy_item", Order:=120), Fi2Collection("", "item")> _
    Public Property Items() As HierarchyItemCollection
        Get
            Return Me.mHierarchyItems
        End Get
        Set(ByVal value As HierarchyItemCollection)
            Me.mHierarchyItems = value
        End Set
    End Property
    Private mHierarchyItems As HierarchyItemCollection = New HierarchyItemCollection()
#End Region
End Class

Public Class HierarchyCollection
    Inherits Fi2ObjectCollection(Of Hierarchy)

End Class
