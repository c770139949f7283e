' Holds plain geometry records: a Point with optional X, Y and Z coordinates plus identity, guid,
' unit and value strings, and a Polygon built from a vertex collection and an interference
' collection. Point's members carry only Fi2 tags and no System.Xml.Serialization attributes,
' while both Polygon collections carry both kinds. Point has no Inherits clause, so
' PointCollection is a plain Collection(Of Point). Polygon inherits ObjectBase, and its list is an
' Fi2ObjectCollection.
<Serializable(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class Point
    ''' <summary>
    ''' Identity and Guid are kept as strings, so no GUID format is parsed or checked.
    ''' </summary>
    Private identityField As String

    Private guidField As String

    Private unitField As String

    ''' <summary>
    ''' The coordinates are nullable so that a missing coordinate is distinct from 0.0. A point may
    ''' have X and Y without Z, and nothing requires the three to be set together.
    ''' </summary>
    Private xField As System.Nullable(Of Double)

    Private yField As System.Nullable(Of Double)

    Private zField As System.Nullable(Of Double)

    Private valueField As String

    <Fi2Attribute("identity")> _
    Public Property Identity() As String
        Get
            Return Me.identityField
        End Get
        Set(ByVal value As String)
            Me.identityField = value
        End Set
    End Property

    <Fi2Attribute("guid")> _
    Public Property Guid() As String
        Get
            Return Me.guidField
        End Get
        Set(ByVal value As String)
            Me.guidField = value
        End Set
    End Property

    ''' <summary>
    ''' Unit is a separate string and is never applied to X, Y or Z; no conversion happens here.
    ''' </summary>
    <Fi2Attribute("unit")> _
    Public Property Unit() As String
        Get
            Return Me.unitField
        End Get
        Set(ByVal value As String)
            Me.unitField = value
        End Set
    End Property

    <Fi2Attribute("x")> _
    Public Property X() As System.Nullable(Of Double)
        Get
            Return Me.xField
        End Get
        Set(ByVal value As System.Nullable(Of Double))
            Me.xField = value
        End Set
    End Property

    <Fi2Attribute("y")> _
    Public Property Y() As System.Nullable(Of Double)
        Get
            Return Me.yField
        End Get
        Set(ByVal value As System.Nullable(Of Double))
            Me.yField = value
        End Set
    End Property

    <Fi2Attribute("z")> _
    Public Property Z() As System.Nullable(Of Double)
        Get
            Return Me.zField
        End Get
        Set(ByVal value As System.Nullable(Of Double))
            Me.zField = value
        End Set
    End Property

    ''' <summary>
    ''' Value is the only Point member tagged Fi2Text; every other member uses Fi2Attribute.
    ''' </summary>
    <Fi2Text()> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property
End Class

Public Class PointCollection
    Inherits System.Collections.ObjectModel.Collection(Of Point)

End Class

<Serializable(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class Polygon
    Inherits ObjectBase

    ''' <summary>
    ''' Both collections are created with the Polygon, so a new polygon has zero vertices rather
    ''' than Nothing. Nothing checks how many vertices it has.
    ''' </summary>
    Private fi2vertexField As VertexCollection = New VertexCollection

    Private fi2interferenceField As InterferenceCollection = New InterferenceCollection

    <System.Xml.Serialization.XmlElementAttribute("fi2vertex", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Collection("", "fi2vertex")> _
    Public Property Vertices() As VertexCollection
        Get
            Return Me.fi2vertexField
        End Get
        Set(ByVal value As VertexCollection)
            Me.fi2vertexField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2interference", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Collection("", "fi2interference")> _
    Public Property Interferences() As InterferenceCollection
        Get
            Return Me.fi2interferenceField
        End Get
        Set(ByVal value As InterferenceCollection)
            Me.fi2interferenceField = value
        End Set
    End Property
End Class

Public Class PolygonCollection
    Inherits Fi2ObjectCollection(Of Polygon)

End Class
