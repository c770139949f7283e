' Describes a contact person: identifiers, a class value, name parts, telephone, fax, email and
' addresses. Each value is mapped as an fi2cont_ element for XmlSerializer and as an Fi2 tag.
Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>Kontaktpersonumgång</summary>
<Serializable()> _
<DesignerCategoryAttribute("code")> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
<Fi2Serializable("cont")> _
Public Class Contact : Inherits ObjectBase
    ''' <summary>
    ''' Ids and SysIds are written as wrapped lists, fi2cont_ids and fi2cont_sysids, with one
    ''' fi2_id or fi2_sysid child per entry and Nothing entries skipped.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute("fi2cont_ids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("ids", "fi2_id", 100)> _
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2_id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Overloads Property Ids As New IdCollection
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2_sysid", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    <Fi2Collection("sysids", "fi2_sysid")> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2cont_sysids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Overloads Property SysIds As New SysIdCollection
    ''' <summary>
    ''' Class is a Visual Basic keyword, so the name needs brackets. The XML and Fi2 names are
    ''' unaffected.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2cont_class", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("class")> Public Overloads Property [Class] As String
    <System.Xml.Serialization.XmlElementAttribute("fi2cont_fname", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("fname")> Public Overloads Property FName As String
    <System.Xml.Serialization.XmlElementAttribute("fi2cont_mname", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("mname")> Public Overloads Property MName As String
    <System.Xml.Serialization.XmlElementAttribute("fi2cont_lname", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("lname")> Public Overloads Property LName As String
    ''' <summary>
    ''' FullName is stored on its own and is not built from FName, MName and LName, so the parts
    ''' and the full name can disagree.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2cont_fullname", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("fullname")> Public Overloads Property FullName As String
    <System.Xml.Serialization.XmlElementAttribute("fi2cont_tel", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("tel")> Public Overloads Property Tel As String
    <System.Xml.Serialization.XmlElementAttribute("fi2cont_fax", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("fax")> Public Overloads Property Fax As String
    <System.Xml.Serialization.XmlElementAttribute("fi2cont_email", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("email")> Public Overloads Property Email As String
    ''' <summary>
    ''' Unlike most collection properties in these files, Addresses has no initializer and is
    ''' Nothing on a new contact. It must be assigned before any addresses are added.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2cont_address", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "address")> Public Overloads Property Addresses As AddressCollection

End Class
''' <summary>
''' Derives from the framework Collection(Of Contact) instead of Fi2ObjectCollection, so it has
''' only the standard collection behavior.
''' </summary>
Public Class ContactCollection : Inherits System.Collections.ObjectModel.Collection(Of Contact)
End Class
