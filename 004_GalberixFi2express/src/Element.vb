' Describes a building element as a named record holding its object links and shapes, both created
' empty with the instance.
Imports System.Xml.Serialization
Imports System.ComponentModel

''' <summary>Grundämne. Ett grundämne är ett slags byggdel eller en annan del av byggverket som utelämnats i förteckningen över byggdelar.</summary>
<Serializable()> _
<DesignerCategoryAttribute("code")> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
<Fi2Serializable("element")> _
Public Class Element : Inherits NamedStandardBase
    ''' <summary>
    ''' Only the Fi2 mapping is declared here. With no XmlElementAttribute, XmlSerializer names
    ''' these elements after the properties.
    ''' </summary>
    <Fi2Collection("", "objectlink", 75)> _
    Public Overloads Property ObjectLinks As New ObjectLinkCollection
    <Fi2Collection("", "shape", 120)> _
    Public Overloads Property Shapes As New ShapeCollection
End Class
Public Class ElementCollection : Inherits Fi2ObjectCollection(Of Element)
End Class
