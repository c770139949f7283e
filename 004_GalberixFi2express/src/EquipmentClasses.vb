' Equipment describes a piece of equipment on top of StandardBase. It holds free-text strings for
' name, description, popular name, comment, manufacture and type, plus a collection of shapes. The
' strings start as Nothing, while the shape collection starts empty, so code reading Shapes on a
' new object needs no null check. Most properties carry both an XmlSerializer mapping and a Fi2
' attribute with a short element name.
Imports System.Xml.Schema
Imports System.Xml.Serialization

<Serializable(), System.ComponentModel.DesignerCategory("code"), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432"), Fi2Serializable("equipment")> _
Public Class Equipment
    Inherits StandardBase

#Region "Properties"
    ''' <summary>
    ''' Name and Description have no XmlElement, so XmlSerializer uses the property names as
    ''' their element names. The Fi2Element numbers run 80, 90 and 100 through Name, Description
    ''' and PopularName, while the later string properties pass none.
    ''' </summary>
    <Fi2Element("name", 80)> _
    Public Property Name As String
        Get
            Return Me.mName
        End Get
        Set(ByVal value As String)
            Me.mName = value
        End Set
    End Property
    Private mName As String

    <Fi2Element("descr", 90)> _
    Public Property Description As String
        Get
            Return Me.mDescription
        End Get
        Set(ByVal value As String)
            Me.mDescription = value
        End Set
    End Property
    Private mDescription As String

    <XmlElement("fi2equipment_popularname", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("popularname", 100)> _
    Public Property PopularName() As String
        Get
            Return Me.fi2equipment_popularnameField
        End Get
        Set(ByVal value As String)
            Me.fi2equipment_popularnameField = value
        End Set
    End Property
    Private fi2equipment_popularnameField As String

    <Fi2Element("comment")> _
    <XmlElement("fi2equipment_comment", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Comment() As String
        Get
            Return Me.fi2equipment_commentField
        End Get
        Set(ByVal value As String)
            Me.fi2equipment_commentField = value
        End Set
    End Property
    Private fi2equipment_commentField As String

    <XmlElement("fi2equipment_manufacture", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("manufacture")> _
    Public Property Manufacture() As String
        Get
            Return Me.fi2equipment_manufactureField
        End Get
        Set(ByVal value As String)
            Me.fi2equipment_manufactureField = value
        End Set
    End Property
    Private fi2equipment_manufactureField As String

    <XmlElement("fi2equipment_type", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("type")> _
    Public Property Type() As String
        Get
            Return Me.fi2equipment_typeField
        End Get
        Set(ByVal value As String)
            Me.fi2equipment_typeField = value
        End Set
    End Property
    Private fi2equipment_typeField As String

    ''' <summary>
    ''' XmlElement on a collection makes XmlSerializer write each shape as a repeated
    ''' fi2equipment_shape element directly under the equipment, with no wrapper element. The
    ''' empty first Fi2Collection argument mirrors this.
    ''' </summary>
    <XmlElement("fi2equipment_shape", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "shape")> _
    Public Property Shapes() As ShapeCollection
        Get
            Return Me.fi2equipment_shapeField
        End Get
        Set(ByVal value As ShapeCollection)
            Me.fi2equipment_shapeField = value
        End Set
    End Property
    Private fi2equipment_shapeField As ShapeCollection = New ShapeCollection()
#End Region

End Class

Public Class EquipmentCollection
    Inherits Fi2ObjectCollection(Of Equipment)

End Class
