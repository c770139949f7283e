' Describes one component of a building element: construction unit, materials, dimensions, area,
' volume, object links, quantity, shapes and manufacturer. Each property is mapped twice, as an
' fi2elementcomp_ element for XmlSerializer and as an Fi2 tag. The XmlSerializer Order runs from
' 100 to 200 in steps of ten.
Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>Grundämneskomponent. En oberoende och avgränsad del av ett grundämne.</summary>
<Serializable()> _
<DesignerCategoryAttribute("code")> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
<Fi2Serializable("elementcomp")> _
Public Class ElementComponent : Inherits NamedAndDescribedStandardBase
    ''' <summary>
    ''' Only this property gives Fi2Element an explicit 100, the same value as its XmlSerializer
    ''' Order.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_construnit", Order:=100, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("construnit", 100)> _
    Public Property ConstructionUnit() As String
    ''' <summary>
    ''' A plain string collection, in which each material is written as its own repeated
    ''' fi2elementcomp_material element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_material", Order:=110, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "material")> _
    Public Property Materials() As New System.Collections.ObjectModel.Collection(Of String)
    ''' <summary>
    ''' Height, width, length, volume and quantity are UnitValue objects, not bare numbers.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_height", Order:=120, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("height")> _
    Public Property Height() As UnitValue
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_width", Order:=130, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("width")> _
    Public Property Width() As UnitValue
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_length", Order:=140, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("length")> _
    Public Property Length() As UnitValue
    ''' <summary>
    ''' Created empty with the instance, like the other collection properties in this class, so
    ''' items can be added straight away.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_area", Order:=150, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "area")> _
    Public Property Areas() As New AreaCollection
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_volume", Order:=160, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("volume")> _
    Public Property Volume As UnitValue
    ''' <summary>
    ''' The XmlSerializer name spells objektlink while the Fi2 tag is objectlink. Renaming one
    ''' mapping leaves the other unchanged.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_objektlink", Order:=170, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "objectlink")> _
    Public Property ObjectLinks() As New ObjectLinkCollection
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_quantity", Order:=180, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("quantity")> _
    Public Property Quantity() As UnitValue

    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_shape", Order:=190, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "shape")> _
    Public Property Shapes As New ShapeCollection

    ''' <summary>
    ''' Order 200 puts the manufacturer last among this class's own elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2elementcomp_manufacturer", Order:=200, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("manufacturer")> _
    Public Property Manufacturer As String
End Class
Public Class ElementComponentCollection : Inherits Fi2ObjectCollection(Of ElementComponent)
End Class
