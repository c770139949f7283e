' HierarchyItem describes one node of a hierarchy. It holds owner and name strings, any number of
' description strings, a single Class, and a list of subid strings. Hierarchy stores its nodes in
' a HierarchyItemCollection of these items. The two string lists start empty, while Owner, Name
' and Class start as Nothing.
Imports System.Xml.Schema
Imports System.Xml.Serialization

<Serializable(), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432"), Fi2Serializable("hieritem"), System.ComponentModel.DesignerCategory("code")> _
Public Class HierarchyItem
    Inherits ObjectBase

#Region "Properties"
    ''' <summary>
    ''' Owner is the only property here that passes a number (100) to Fi2Element; none of the
    ''' XmlElement mappings in this class set an Order.
    ''' </summary>
    <Fi2Element("owner", 100)> _
    <XmlElement("fi2hieritem_owner", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Owner() As String
        Get
            Return Me.fi2hieritem_ownerField
        End Get
        Set(ByVal value As String)
            Me.fi2hieritem_ownerField = value
        End Set
    End Property
    Private fi2hieritem_ownerField As String

    <XmlElement("fi2hieritem_name", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("name")> _
    Public Property Name() As String
        Get
            Return Me.fi2hieritem_nameField
        End Get
        Set(ByVal value As String)
            Me.fi2hieritem_nameField = value
        End Set
    End Property
    Private fi2hieritem_nameField As String

    ''' <summary>
    ''' Each description becomes its own fi2hieritem_descr element; an empty collection writes
    ''' none.
    ''' </summary>
    <Fi2Collection("", "descr")> _
    <XmlElement("fi2hieritem_descr", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Descriptions() As Collections.ObjectModel.Collection(Of String)
        Get
            Return Me.fi2hieritem_descrField
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of String))
            Me.fi2hieritem_descrField = value
        End Set
    End Property
    Private fi2hieritem_descrField As New Collections.ObjectModel.Collection(Of String)

    ''' <summary>
    ''' Class needs brackets because it is a reserved word. The property and its type share that
    ''' name.
    ''' </summary>
    <XmlElement("fi2hieritem_class", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("class")> _
    Public Property [Class]() As [Class]
        Get
            Return Me.fi2hieritem_classField
        End Get
        Set(ByVal value As [Class])
            Me.fi2hieritem_classField = value
        End Set
    End Property
    Private fi2hieritem_classField As [Class]

    ''' <summary>
    ''' Sub-ids are plain strings kept in insertion order. Nothing here checks that they are
    ''' unique or that they match any other item's id.
    ''' </summary>
    <Fi2Collection("", "subid")> _
    <XmlElement("fi2hieritem_subid", Form:=XmlSchemaForm.Unqualified)> _
    Public Property SubIds() As Collections.ObjectModel.Collection(Of String)
        Get
            Return Me.fi2hieritem_subidField
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of String))
            Me.fi2hieritem_subidField = value
        End Set
    End Property
    Private fi2hieritem_subidField As New Collections.ObjectModel.Collection(Of String)
#End Region
End Class

Public Class HierarchyItemCollection
    Inherits Fi2ObjectCollection(Of HierarchyItem)

End Class
