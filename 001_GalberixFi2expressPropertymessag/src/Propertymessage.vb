Imports System.Xml.Serialization

''' <summary>
''' The property message: a header, the views that order the items, and the DataList that holds
''' them.
''' </summary>
<XmlRootAttribute("fi2propertymessage", Namespace:="http://www.fi2.se/schemas/1.3")> _
Public Class Propertymessage
    Inherits Galberix.Fi2express.Messagebase

    Private mMessageData As New PropertymessageData()

    Public Sub New()
        MyBase.New("http://www.fi2.se/schemas/1.3 http://www.fi2.se/schemas/1.3/fi2propertymessage.xsd")
    End Sub

    Public Sub New(ByVal schemaLocation As String)
        MyBase.New(schemaLocation)
    End Sub

    <XmlElementAttribute("fi2messagedata")> _
    Public Property Messagedata() As PropertymessageData
        Get
            Return mMessageData
        End Get
        Set(ByVal value As PropertymessageData)
            mMessageData = value
        End Set
    End Property

    Public Shared Shadows Function Load(ByVal filename As String) As Propertymessage
        Return CType(Messagebase.Load(filename, GetType(Propertymessage)), Propertymessage)
    End Function
End Class

Public Class PropertymessageData

    Private mViewList As New List(Of View)
    Private mDataList As New DataList

    <XmlArray("fi2viewlist"), XmlArrayItem("fi2view", GetType(PropertyView006))> _
    Public Property ViewList() As List(Of View)
        Get
            Return mViewList
        End Get
        Set(ByVal value As List(Of View))
            mViewList = value
        End Set
    End Property

    <XmlElement("fi2datalist")> _
    Public Property DataList() As DataList
        Get
            Return mDataList
        End Get
        Set(ByVal value As DataList)
            mDataList = value
        End Set
    End Property
End Class

''' <summary>
''' A view: a tree of items, each naming an item of the DataList by its id.
''' </summary>
Public Class View

    Private mViewId As String
    Private mViewItems As New ViewItemCollection

    <XmlAttribute("viewid")> _
    Public Property ViewId() As String
        Get
            Return mViewId
        End Get
        Set(ByVal value As String)
            mViewId = value
        End Set
    End Property

    <XmlElement("fi2viewitem")> _
    Public Property ViewItems() As ViewItemCollection
        Get
            Return mViewItems
        End Get
        Set(ByVal value As ViewItemCollection)
            mViewItems = value
        End Set
    End Property
End Class

''' <summary>
''' View 006: property, structure, floor, space.
''' </summary>
Public Class PropertyView006
    Inherits View

    Public Sub New()
        ViewId = "006"
    End Sub
End Class

Public Class ViewItem

    Private mRef As String
    Private mItemType As String
    Private mViewItems As New ViewItemCollection

    <XmlAttribute("ref")> _
    Public Property Ref() As String
        Get
            Return mRef
        End Get
        Set(ByVal value As String)
            mRef = value
        End Set
    End Property

    <XmlAttribute("type")> _
    Public Property ItemType() As String
        Get
            Return mItemType
        End Get
        Set(ByVal value As String)
            mItemType = value
        End Set
    End Property

    <XmlElement("fi2viewitem")> _
    Public Property ViewItems() As ViewItemCollection
        Get
            Return mViewItems
        End Get
        Set(ByVal value As ViewItemCollection)
            mViewItems = value
        End Set
    End Property
End Class

Public Class ViewItemCollection
    Inherits List(Of ViewItem)

    ''' <summary>
    ''' Adds an item that names the element by its id and its Fi2 element name.
    ''' </summary>
    Public Overloads Function Add(ByVal item As ElementBase) As ViewItem
        Dim attrs() As Object = item.GetType.GetCustomAttributes(GetType(Fi2SerializableAttribute), True)
        Dim vi As New ViewItem
        vi.Ref = item.IdAttribute
        vi.ItemType = If(attrs.Length > 0, DirectCast(attrs(0), Fi2SerializableAttribute).Name, item.GetType.Name.ToLower())
        Add(vi)
        Return vi
    End Function
End Class
