' A shape holds a list of polygons and a list of points, both created empty by the constructor.
' Each list is written to XML as repeated fi2polygon or fi2point elements.
Imports System.Xml.Serialization

<Serializable(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
Partial Public Class Shape
    Inherits ObjectBase

    Private fi2polygonField As PolygonCollection
    Private fi2pointField As PointCollection

    Public Sub New()
        fi2polygonField = New PolygonCollection
        fi2pointField = New PointCollection
    End Sub

    ''' <summary>
    ''' Unlike most Fi2 mappings in this document, this collection name keeps the fi2 prefix,
    ''' and neither list carries a Fi2 number.
    ''' </summary>
    <XmlElement("fi2polygon", Form:=Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "fi2polygon")> _
    Public Property Polygons As PolygonCollection
        Get
            Return fi2polygonField
        End Get
        Set(ByVal value As PolygonCollection)
            fi2polygonField = value
        End Set
    End Property

    <XmlElement("fi2point", Form:=Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "fi2point")> _
    Public Property Points As PointCollection
        Get
            Return fi2pointField
        End Get
        Set(ByVal value As PointCollection)
            fi2pointField = value
        End Set
    End Property

End Class

''' <summary>
''' A list wrapper with no members of its own, used by Space, SpatiSystem and Structure.
''' </summary>
Public Class ShapeCollection
    Inherits Fi2ObjectCollection(Of Shape)
End Class
