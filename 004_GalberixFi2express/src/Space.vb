' Describes a space record: a name and description, sharing classes, usage and status
' classifications, a three-state common flag, links to other objects, areas, shapes, height and
' perimeter. The constructor creates the four lists, while the single values stay Nothing until
' assigned. Fi2 numbers rise from 75 to 200 in declaration order, and from usage onward they equal
' the XmlElement Order values 130 to 200.
Imports System.Xml.Serialization

<Fi2Serializable("space")> _
Partial Public Class Space
    Inherits StandardBase

    Private fi2space_sharingclassField As ClassCollection
    Private fi2space_nameField As String
    Private fi2space_descrField As String
    ''' <summary>
    ''' Usage and Status hold a classification object rather than text, unlike Structure, which
    ''' keeps its usage as a String.
    ''' </summary>
    Private fi2space_usageField As [Class]
    ''' <summary>
    ''' Boolean? gives three states: True, False, or Nothing when the record does not say
    ''' whether the space is common.
    ''' </summary>
    Private fi2space_commonField As Boolean?
    Private fi2space_statusField As [Class]
    Private fi2space_objectlinkField As ObjectLinkCollection
    Private fi2space_areaField As AreaCollection
    Private fi2space_shapeField As ShapeCollection
    Private fi2space_heightField As UnitValue
    Private fi2space_perimeterField As UnitValue

    ''' <summary>
    ''' The setters accept Nothing, so a caller that replaces a list can undo the empty-list
    ''' guarantee made here.
    ''' </summary>
    Public Sub New()
        fi2space_sharingclassField = New ClassCollection
        fi2space_objectlinkField = New ObjectLinkCollection
        fi2space_areaField = New AreaCollection
        fi2space_shapeField = New ShapeCollection
    End Sub

    ''' <summary>
    ''' SharingClass, Name and Description carry only a Fi2 mapping. They are numbered 75, 80
    ''' and 90, below the 130 of the first XML-mapped member.
    ''' </summary>
    <Fi2Collection("", "sharingclass", 75)> _
    Public Property SharingClass As ClassCollection
        Get
            Return fi2space_sharingclassField
        End Get
        Set(ByVal value As ClassCollection)
            fi2space_sharingclassField = value
        End Set
    End Property
    <Fi2Element("name", 80)> _
    Public Property Name As String
        Get
            Return fi2space_nameField
        End Get
        Set(ByVal value As String)
            fi2space_nameField = value
        End Set
    End Property

    <Fi2Element("descr", 90)> _
    Public Property Description As String
        Get
            Return fi2space_descrField
        End Get
        Set(ByVal value As String)
            fi2space_descrField = value
        End Set
    End Property

    <XmlElement("fi2space_usage", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=130)> _
    <Fi2Element("usage", 130)> _
    Public Property Usage As [Class]
        Get
            Return fi2space_usageField
        End Get
        Set(ByVal value As [Class])
            fi2space_usageField = value
        End Set
    End Property

    ''' <summary>
    ''' Order 140 places this flag between usage and status in the written record.
    ''' </summary>
    <XmlElement("fi2space_common", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=140)> _
    <Fi2Element("common", 140)> _
    Public Property Common As Boolean?
        Get
            Return fi2space_commonField
        End Get
        Set(ByVal value As Boolean?)
            fi2space_commonField = value
        End Set
    End Property

    <XmlElement("fi2space_status", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=150)> _
    <Fi2Element("status", 150)> _
    Public Property Status As [Class]
        Get
            Return fi2space_statusField
        End Get
        Set(ByVal value As [Class])
            fi2space_statusField = value
        End Set
    End Property

    ''' <summary>
    ''' Each link is written as a repeated fi2space_objectlink element, so an empty list writes
    ''' no element.
    ''' </summary>
    <XmlElement("fi2space_objectlink", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=160)> _
    <Fi2Collection("", "objectlink", 160)> _
    Public Property ObjectLinks As ObjectLinkCollection
        Get
            Return fi2space_objectlinkField
        End Get
        Set(ByVal value As ObjectLinkCollection)
            fi2space_objectlinkField = value
        End Set
    End Property

    ''' <summary>
    ''' Areas and Shapes use the same repeated-element form, as fi2space_area and
    ''' fi2space_shape, at Order 170 and 180.
    ''' </summary>
    <XmlElement("fi2space_area", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=170)> _
    <Fi2Collection("", "area", 170)> _
    Public Property Areas As AreaCollection
        Get
            Return fi2space_areaField
        End Get
        Set(ByVal value As AreaCollection)
            fi2space_areaField = value
        End Set
    End Property

    <XmlElement("fi2space_shape", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=180)> _
    <Fi2Collection("", "shape", 180)> _
    Public Property Shapes As ShapeCollection
        Get
            Return fi2space_shapeField
        End Get
        Set(ByVal value As ShapeCollection)
            fi2space_shapeField = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor creates neither Height nor Perimeter, so each stays Nothing until set.
    ''' </summary>
    <XmlElement("fi2space_height", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=190)> _
    <Fi2Element("height", 190)> _
    Public Property Height As UnitValue
        Get
            Return fi2space_heightField
        End Get
        Set(ByVal value As UnitValue)
            fi2space_heightField = value
        End Set
    End Property

    <XmlElement("fi2space_perimeter", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=200)> _
    <Fi2Element("perimeter", 200)> _
    Public Property Perimeter As UnitValue
        Get
            Return fi2space_perimeterField
        End Get
        Set(ByVal value As UnitValue)
            fi2space_perimeterField = value
        End Set
    End Property

End Class

Partial Public Class SpaceCollection
    Inherits Fi2ObjectCollection(Of Space)
End Class
