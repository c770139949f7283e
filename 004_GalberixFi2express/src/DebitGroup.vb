' Describes a group of debit items with its identifiers, a description and the DebitItem records
' it contains, readable and writable by both XmlSerializer and the Fi2 mapping.
Imports System.xml.serialization
Imports System.ComponentModel
''' <summary>Debittaxegrupp</summary>
<Serializable()> _
<DesignerCategoryAttribute("code")> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
<Fi2Serializable("leasegrp")> _
Public Class DebitGroup : Inherits ObjectBase
    ''' <summary>
    ''' XmlArray and XmlArrayItem together wrap all ids in one fi2leasegrp_ids element with an
    ''' fi2_id child per entry. IsNullable False means a Nothing entry is left out instead of
    ''' being written as nil.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2_id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2leasegrp_ids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("ids", "fi2_id", 100)> _
    Public Overloads Property Ids As New IdCollection
    <Fi2Collection("sysids", "fi2_sysid")> _
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2_sysid", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2leasegrp_sysids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Overloads Property SysIds As New SysIdCollection
    <Fi2Element("descr")> _
    <System.Xml.Serialization.XmlElementAttribute("fi2leasegrp_descr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Overloads Property Description As String
    ''' <summary>
    ''' Uses XmlElementAttribute instead of XmlArray, so each debit item appears as a repeated
    ''' fi2leasegrp_item element directly inside the group.
    ''' </summary>
    <Fi2Collection("", "item")> _
    <System.Xml.Serialization.XmlElementAttribute("fi2leasegrp_item", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Overloads Property Item() As New DebitItemCollection
End Class
Public Class DebitGroupCollection : Inherits Fi2ObjectCollection(Of DebitGroup)
End Class
