Imports System.Xml.Serialization

''' <summary>
''' A parent link: an item type attribute, classification codes, ids, system ids and an optional
''' item.
''' </summary>
<Fi2Serializable("parent")> _
Public Class ParentObject
    Inherits ObjectBase

    Private fi2parent_classField As New ClassCollection
    Private fi2parent_idsField As New IdCollection
    Private fi2parent_sysidsField As New SysIdCollection
    Private fi2parent_itemField As ElementBase

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal itemType As String, ByVal id As String)
        Me.New(itemType, id, Nothing, Nothing)
    End Sub
    Public Sub New(ByVal itemType As String, ByVal id As String, ByVal code As String)
        Me.New(itemType, id, code, Nothing)
    End Sub
    ''' <summary>
    ''' A Nothing code adds no class entry. A given classlist replaces the scheme built for that
    ''' code. The id is always added, even when Nothing.
    ''' </summary>
    Public Sub New(ByVal itemType As String, ByVal id As String, ByVal code As String, ByVal classlist As String)
        MyBase.New()
        mItemType = itemType
        If Not code Is Nothing Then
            If Not classlist Is Nothing Then
                ' The Class constructor first builds a scheme from a Nothing id, and that
                ' scheme is then replaced here.
                fi2parent_classField.Add(code, , , New Scheme(classlist))
            Else
                fi2parent_classField.Add(code)
            End If
        End If
        fi2parent_idsField.Add(id)
    End Sub


    ''' <summary>
    ''' Dim at class level makes this field Private.
    ''' </summary>
    Dim mItemType As String
    <Fi2Attribute("fi2item")> _
    Public Property ItemType() As String
        Get
            Return mItemType
        End Get
        Set(ByVal value As String)
            mItemType = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer writes each class as a repeated fi2parent_class element with no wrapper,
    ''' while ids and sysids get wrapped arrays.
    ''' </summary>
    <Xml.Serialization.XmlElementAttribute("fi2parent_class", Form:=Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "class", 100)> _
    Public Property Classes() As ClassCollection
        Get
            Return Me.fi2parent_classField
        End Get
        Set(ByVal value As ClassCollection)
            Me.fi2parent_classField = value
        End Set
    End Property

    ''' <summary>
    ''' IsNullable False makes XmlSerializer skip Nothing items instead of writing nil elements.
    ''' </summary>
    <Fi2Collection("ids", "fi2_id")> _
    <Xml.Serialization.XmlArrayAttribute("fi2parent_ids", Form:=Xml.Schema.XmlSchemaForm.Unqualified), Xml.Serialization.XmlArrayItemAttribute("fi2_id", GetType(Id), Form:=Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property Ids() As IdCollection
        Get
            Return Me.fi2parent_idsField
        End Get
        Set(ByVal value As IdCollection)
            Me.fi2parent_idsField = value
        End Set
    End Property

    <Xml.Serialization.XmlArrayAttribute("fi2parent_sysids", Form:=Xml.Schema.XmlSchemaForm.Unqualified), Xml.Serialization.XmlArrayItemAttribute("fi2_sysid", GetType(SysId), Form:=Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    <Fi2Collection("sysids", "fi2_sysid")> _
    Public Property SysIds() As SysIdCollection
        Get
            Return Me.fi2parent_sysidsField
        End Get
        Set(ByVal value As SysIdCollection)
            Me.fi2parent_sysidsField = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing unless set.
    ''' </summary>
    <Xml.Serialization.XmlElementAttribute("fi2parent_item", Form:=Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("item")> _
    Public Property ParentItem() As ElementBase
        Get
            Return Me.fi2parent_itemField
        End Get
        Set(ByVal value As ElementBase)
            Me.fi2parent_itemField = value
        End Set
    End Property

End Class

Public Class ParentObjectCollection
    Inherits Fi2ObjectCollection(Of ParentObject)

    ''' <summary>
    ''' Returns the new object so callers can add classes or further ids.
    ''' </summary>
    Public Overloads Function Add(ByVal itemType As String, ByVal id As String) As ParentObject
        Dim newParent As New ParentObject(itemType, id)
        MyBase.Add(newParent)
        Return newParent
    End Function

End Class

''' <summary>
''' Mirrors ParentObject with fi2child_ names. Keep the two classes in step.
''' </summary>
<Fi2Serializable("child")> _
Public Class ChildObject
    Inherits ObjectBase

    Private fi2child_classField As New ClassCollection
    Private fi2child_idsField As New IdCollection
    Private fi2child_sysidsField As New SysIdCollection
    Private fi2child_itemField As ElementBase

    ''' <summary>
    ''' Creates an empty child object
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal itemType As String, ByVal id As String)
        Me.New(itemType, id, Nothing, Nothing)
    End Sub
    Public Sub New(ByVal itemType As String, ByVal id As String, ByVal code As String)
        Me.New(itemType, id, code, Nothing)
    End Sub
    ''' <summary>
    ''' Same rules as the ParentObject constructor: no class without a code, and the id is
    ''' always added.
    ''' </summary>
    Public Sub New(ByVal itemType As String, ByVal id As String, ByVal code As String, ByVal classlist As String)
        MyBase.New()
        mItemType = itemType
        If Not code Is Nothing Then
            If Not classlist Is Nothing Then
                fi2child_classField.Add(code, , , New Scheme(classlist))
            Else
                fi2child_classField.Add(code)
            End If
        End If
        fi2child_idsField.Add(id)
    End Sub

    Dim mItemType As String
    <Fi2Attribute("fi2item")> _
    Public Property ItemType() As String
        Get
            Return mItemType
        End Get
        Set(ByVal value As String)
            mItemType = value
        End Set
    End Property

    <Xml.Serialization.XmlElementAttribute("fi2child_class", Form:=Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "class", 100)> _
    Public Property Classes() As ClassCollection
        Get
            Return Me.fi2child_classField
        End Get
        Set(ByVal value As ClassCollection)
            Me.fi2child_classField = value
        End Set
    End Property

    <Fi2Collection("ids", "fi2_id")> _
    <Xml.Serialization.XmlArrayAttribute("fi2child_ids", Form:=Xml.Schema.XmlSchemaForm.Unqualified), Xml.Serialization.XmlArrayItemAttribute("fi2_id", GetType(Id), Form:=Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property Ids() As IdCollection
        Get
            Return Me.fi2child_idsField
        End Get
        Set(ByVal value As IdCollection)
            Me.fi2child_idsField = value
        End Set
    End Property

    <Xml.Serialization.XmlArrayAttribute("fi2child_sysids", Form:=Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("sysids", "fi2_sysid")> _
    <Xml.Serialization.XmlArrayItemAttribute("fi2_sysid", GetType(SysId), Form:=Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property Sysids() As SysIdCollection
        Get
            Return Me.fi2child_sysidsField
        End Get
        Set(ByVal value As SysIdCollection)
            Me.fi2child_sysidsField = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing unless set.
    ''' </summary>
    <Xml.Serialization.XmlElementAttribute("fi2child_item", Form:=Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("item")> _
    Public Property ChildItem() As ElementBase
        Get
            Return Me.fi2child_itemField
        End Get
        Set(ByVal value As ElementBase)
            Me.fi2child_itemField = value
        End Set
    End Property
End Class

Public Class ChildObjectCollection
    Inherits Fi2ObjectCollection(Of ChildObject)

    ''' <summary>
    ''' Returns the new object so callers can add classes or further ids.
    ''' </summary>
    Public Overloads Function Add(ByVal itemType As String, ByVal id As String) As ChildObject
        Dim newChild As New Galberix.Fi2express.ChildObject(itemType, id)
        MyBase.Add(newChild)
        Return newChild
    End Function


End Class
