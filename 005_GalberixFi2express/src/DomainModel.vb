Imports System.Xml.Serialization

''' <summary>
''' Standard object with ids, classes, values, documents and links. The Orders 10 to 70 and 500/510
''' fix the child sequence and leave room for names (80) and descriptions (90) in subclasses. Those
''' therefore fall between apparea and parentobject.
''' </summary>
Public Class StandardBase
    Inherits ElementBase
    Public Sub New()

    End Sub
#Region "Fields"
    Private mIds As IdCollection = New IdCollection
    Private mSysIds As SysIdCollection = New SysIdCollection
    Private mClasses As ClassCollection = New ClassCollection
    Private mValues As ComplexValueCollection = New ComplexValueCollection
    Private mDocuments As DocumentCollection = New DocumentCollection
    ''' <summary>
    ''' Process and Apparea start as Nothing, while every collection field starts empty.
    ''' </summary>
    Private mProcess() As Object
    Private mApparea() As Object
    Private mParentObjects As ParentObjectCollection = New ParentObjectCollection
    Private mChildObjects As ChildObjectCollection = New ChildObjectCollection

#End Region
#Region "Subelements"
    ''' <summary>
    ''' Ids and SysIds are written inside a wrapper element. The other collections have an empty
    ''' container name and are written as flat, prefixed elements.
    ''' </summary>
    <Fi2Collection("ids", "fi2_id", 10)> _
    Public Property Ids() As IdCollection
        Get
            Return mIds
        End Get
        Set(ByVal value As IdCollection)
            mIds = value
        End Set
    End Property

    <Fi2Collection("sysids", "fi2_sysid", 20)> _
    Public Property SysIds() As SysIdCollection
        Get
            Return mSysIds
        End Get
        Set(ByVal value As SysIdCollection)
            mSysIds = value
        End Set
    End Property

    <Fi2Collection("", "class", 30)> _
    Public Property Classes() As ClassCollection
        Get
            Return mClasses
        End Get
        Set(ByVal value As ClassCollection)
            mClasses = value
        End Set
    End Property

    <Fi2Collection("", "value", 40)> _
    Public Property Values() As ComplexValueCollection
        Get
            Return mValues
        End Get
        Set(ByVal value As ComplexValueCollection)
            mValues = value
        End Set
    End Property

    <Fi2Collection("", "documents", 50)> _
    Public Property Documents() As DocumentCollection
        Get
            Return mDocuments
        End Get
        Set(ByVal value As DocumentCollection)
            mDocuments = value
        End Set
    End Property

    <Fi2Collection("", "process", 60)> _
    Public Property Process() As Object()
        Get
            Return mProcess
        End Get
        Set(ByVal value As Object())
            mProcess = value
        End Set
    End Property

    <Fi2Collection("", "apparea", 70)> _
    Public Property Apparea() As Object()
        Get
            Return mApparea
        End Get
        Set(ByVal value As Object())
            mApparea = value
        End Set
    End Property

    <Fi2Collection("", "parentobject", 500)> _
    Public Property ParentObjects() As ParentObjectCollection
        Get
            Return mParentObjects
        End Get
        Set(ByVal value As ParentObjectCollection)
            mParentObjects = value
        End Set
    End Property

    <Fi2Collection("", "childobject", 510)> _
    Public Property ChildObjects() As ChildObjectCollection
        Get
            Return mChildObjects
        End Get
        Set(ByVal value As ChildObjectCollection)
            mChildObjects = value
        End Set
    End Property
#End Region
End Class

''' <summary>
''' Lighter variant with only ids, classes and plain values. Values uses ValueCollection rather than
''' ComplexValueCollection.
''' </summary>
Public MustInherit Class LightBase
    Inherits ElementBase
    Public Sub New()

    End Sub
#Region "Fields"
    Private mIds As IdCollection = New IdCollection
    Private mSysIds As SysIdCollection = New SysIdCollection
    Private mClasses As ClassCollection = New ClassCollection
    Private mValues As ValueCollection = New ValueCollection
#End Region
#Region "Subelements"
    <Fi2Collection("ids", "fi2_id", 10)> _
    Public Property Ids() As IdCollection
        Get
            Return mIds
        End Get
        Set(ByVal value As IdCollection)
            mIds = value
        End Set
    End Property

    <Fi2Collection("sysids", "fi2_sysid", 20)> _
    Public Property SysIds() As SysIdCollection
        Get
            Return mSysIds
        End Get
        Set(ByVal value As SysIdCollection)
            mSysIds = value
        End Set
    End Property

    <Fi2Collection("", "class", 30)> _
    Public Property Classes() As ClassCollection
        Get
            Return mClasses
        End Get
        Set(ByVal value As ClassCollection)
            mClasses = value
        End Set
    End Property

    <Fi2Collection("", "value", 40)> _
    Public Property Values() As ValueCollection
        Get
            Return mValues
        End Get
        Set(ByVal value As ValueCollection)
            mValues = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows, not Overrides: a call through ICloneable or ElementBase still reaches the shallow
    ''' ElementBase.Clone. Only a call typed as LightBase gets these new collections with cloned
    ''' items.
    ''' </summary>
    Public Shadows Function Clone() As LightBase
        Dim res As LightBase = MyBase.Clone()
        res.Ids = New IdCollection
        For Each idItem As Id In Ids
            res.Ids.Add(idItem.Clone())
        Next
        res.Classes = New ClassCollection
        For Each classItem As [Class] In Classes
            res.Classes.Add(classItem.Clone())
        Next
        res.SysIds = New SysIdCollection
        For Each sysIdItem As SysId In SysIds
            res.SysIds.Add(sysIdItem.Clone())
        Next
        res.Values = New ValueCollection
        For Each v As Value In Values
            res.Values.Add(v.Clone())
        Next
        Return res
    End Function

#End Region

End Class


''' <summary>
''' En bas-klass för de standardobjekt som har utökats med namn
''' </summary>
Public MustInherit Class NamedStandardBase
    Inherits StandardBase

    Public Sub New()

    End Sub
#Region "Fields"
    Private mNames As LangStringCollection = New LangStringCollection
#End Region
#Region "Subelements"
    <Fi2Collection("", "name", 80)> _
    Public Property Names() As LangStringCollection
        Get
            Return mNames
        End Get
        Set(ByVal value As LangStringCollection)
            mNames = value
        End Set
    End Property

#End Region
#Region "Methods"
    ''' <summary>
    ''' Builds XmlSerializer overrides that give each member the prefixed element name. For example,
    ''' elementName "building" gives "fi2building_ids". Ids and SysIds map to arrays with a wrapper,
    ''' the rest to repeated elements.
    ''' </summary>
    Public Shared Function GetOverrides(ByVal typ As Type, ByVal elementName As String) As XmlAttributeOverrides
        Dim res As New XmlAttributeOverrides
        Dim attrs As New XmlAttributes
        Dim attr As Attribute
        attr = New XmlArrayAttribute("fi2" + elementName + "_ids")
        attrs.XmlArray = attr
        res.Add(typ, "Ids", attrs)
        attrs = New XmlAttributes
        attr = New XmlArrayAttribute("fi2" + elementName + "_sysids")
        attrs.XmlArray = attr
        res.Add(typ, "SysIds", attrs)
        attrs = New XmlAttributes
        attr = New XmlElementAttribute("fi2" + elementName + "_class")
        attrs.XmlElements.Add(attr)
        res.Add(typ, "Classes", attrs)
        attrs = New XmlAttributes
        attr = New XmlElementAttribute("fi2" + elementName + "_value")
        attrs.XmlElements.Add(attr)
        res.Add(typ, "Values", attrs)
        attrs = New XmlAttributes
        attr = New XmlElementAttribute("fi2" + elementName + "_documents")
        attrs.XmlElements.Add(attr)
        res.Add(typ, "Documents", attrs)
        attrs = New XmlAttributes
        attr = New XmlElementAttribute("fi2" + elementName + "_process")
        attrs.XmlElements.Add(attr)
        res.Add(typ, "Process", attrs)
        attrs = New XmlAttributes
        attr = New XmlElementAttribute("fi2" + elementName + "_apparea")
        attrs.XmlElements.Add(attr)
        res.Add(typ, "Apparea", attrs)
        attrs = New XmlAttributes
        attr = New XmlElementAttribute("fi2" + elementName + "_name")
        attrs.XmlElements.Add(attr)
        res.Add(typ, "Names", attrs)
        attrs = New XmlAttributes
        attr = New XmlElementAttribute("fi2" + elementName + "_descr")
        attrs.XmlElements.Add(attr)
        res.Add(typ, "Descriptions", attrs)
        attrs = New XmlAttributes
        attr = New XmlElementAttribute("fi2" + elementName + "_parentobject")
        attrs.XmlElements.Add(attr)
        res.Add(typ, "ParentObjects", attrs)
        attrs = New XmlAttributes
        attr = New XmlElementAttribute("fi2" + elementName + "_childobject")
        attrs.XmlElements.Add(attr)
        res.Add(typ, "ChildObjects", attrs)
        Return res
    End Function
#End Region
End Class

''' <summary>
''' En bas-klass för de standardobjekt som har utökats med beskrivning
''' </summary>
Public MustInherit Class DescribedStandardBase
    Inherits StandardBase

    Public Sub New()

    End Sub
#Region "Fields"
    Private mDescriptions As LangStringCollection = New LangStringCollection
#End Region
#Region "Subelements"

    <Fi2Collection("", "descr", 90)> _
    Public Property Descriptions() As LangStringCollection
        Get
            Return mDescriptions
        End Get
        Set(ByVal value As LangStringCollection)
            mDescriptions = value
        End Set
    End Property

#End Region
End Class

''' <summary>
''' En bas-klass för de standardobjekt som har utökats med namn och beskrivning
''' </summary>
Public MustInherit Class NamedAndDescribedStandardBase
    Inherits StandardBase

    Public Sub New()

    End Sub
#Region "Fields"
    Private mNames As LangStringCollection = New LangStringCollection
    Private mDescriptions As LangStringCollection = New LangStringCollection
#End Region
#Region "Subelements"
    <Fi2Collection("", "name", 80)> _
    Public Property Names() As LangStringCollection
        Get
            Return mNames
        End Get
        Set(ByVal value As LangStringCollection)
            mNames = value
        End Set
    End Property

    <Fi2Collection("", "descr", 90)> _
    Public Property Descriptions() As LangStringCollection
        Get
            Return mDescriptions
        End Get
        Set(ByVal value As LangStringCollection)
            mDescriptions = value
        End Set
    End Property

#End Region
End Class


Public MustInherit Class Fi2ObjectCollection(Of T As {ObjectBase, New})
    Inherits ObjectModel.Collection(Of T)
    <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Always)> _
    Public Overloads Function Add() As T
        Dim obj As New T()
        MyBase.Add(obj)
        Return obj
    End Function
    Public Shadows ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property
End Class

Public Class Fi2ObjectCollection
    Inherits ObjectModel.Collection(Of StandardBase)

End Class

''' <summary>
''' Monetary amount: the currency is written as the "currency" attribute and the amount as the
''' element's text, read back as Decimal.
''' </summary>
Public Class CurrencyValue
    Inherits ObjectBase

    Private mValue As Decimal
    Private mCurrency As String

    <Fi2Attribute("currency")> _
    <XmlAttribute("currency")> _
    Public Property Currency() As String
        Get
            Return mCurrency
        End Get
        Set(ByVal value As String)
            mCurrency = value
        End Set
    End Property

    <Fi2Text()> _
    <XmlText()> _
    Public Property Value() As Decimal
        Get
            Return mValue
        End Get
        Set(ByVal value As Decimal)
            mValue = value
        End Set
    End Property
End Class

Public Class Fi2StringCollection
    Inherits Fi2ObjectCollection(Of Fi2String)
    ''' <summary>
    ''' Wraps the string in a new Fi2String, appends it and returns the new item.
    ''' </summary>
    Public Overloads Function Add(ByVal str As String) As Fi2String
        Dim obj As New Fi2String(str)
        MyBase.Add(obj)
        Return obj
    End Function
End Class

Public Class Fi2String
    Inherits ObjectBase
#Region "Constructors"
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Creates a new Fi2String object.
    ''' </summary>
    Public Sub New(ByVal name As String)
        Me.New(name, Nothing)
    End Sub

    ''' <summary>
    ''' Creates a new Fi2String object.
    ''' </summary>
    ''' <param name="name">The name to be created.</param>
    ''' <param name="lang">The language of the name.</param>
    Public Sub New(ByVal name As String, ByVal lang As String)
        MyBase.New()
        mValue = name
    End Sub
#End Region
#Region "Properties"
    Private mValue As String
    <Fi2Text()> _
    Public Property Text() As String
        Get
            Return mValue
        End Get
        Set(ByVal value As String)
            mValue = value
        End Set
    End Property
#End Region

End Class

''' <summary>
''' Text with an optional "lang" attribute. Lang is Nothing when constructed with text only.
''' </summary>
Public Class LangString
    Inherits ObjectBase
#Region "Constructors"
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Creates a new LangString object.
    ''' </summary>
    Public Sub New(ByVal name As String)
        Me.New(name, Nothing)
    End Sub

    ''' <summary>
    ''' Creates a new LangString object.
    ''' </summary>
    ''' <param name="name">The name to be created.</param>
    ''' <param name="lang">The language of the name.</param>
    Public Sub New(ByVal name As String, ByVal lang As String)
        MyBase.New()
        mValue = name
        mLang = lang
    End Sub
#End Region
#Region "Properties"
    Private mLang As String
    Private mValue As String
    <Fi2Attribute("lang")> _
    Public Property Lang() As String
        Get
            Return mLang
        End Get
        Set(ByVal value As String)
            mLang = value
        End Set
    End Property

    <Fi2Text()> _
    Public Property Text() As String
        Get
            Return mValue
        End Get
        Set(ByVal value As String)
            mValue = value
        End Set
    End Property
#End Region

End Class
