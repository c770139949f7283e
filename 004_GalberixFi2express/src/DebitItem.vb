' Describes one debit item of a debit group: identifiers, description, account, yearly amount,
' interval, validity period and index. Each value is mapped for XmlSerializer under the
' fi2leasedeb_ prefix and also as an Fi2 tag. No Order is set on any XmlSerializer attribute in
' this class.
Imports System.xml.serialization
Imports System.ComponentModel
''' <summary>Debittaxerad</summary>
<Serializable()> _
<DesignerCategoryAttribute("code")> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
<Fi2Serializable("leasedeb")> _
Public Class DebitItem : Inherits ObjectBase
    ''' <summary>
    ''' Ids and SysIds use the same wrapped-list layout as DebitGroup, with fi2leasedeb_ids and
    ''' fi2leasedeb_sysids as the containers.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute("fi2leasedeb_ids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("ids", "fi2_id", 100)> _
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2_id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Overloads Property Ids As New IdCollection
    <System.Xml.Serialization.XmlArrayAttribute("fi2leasedeb_sysids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2_sysid", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    <Fi2Collection("sysids", "fi2_sysid")> _
    Public Overloads Property SysIds As New SysIdCollection
    <System.Xml.Serialization.XmlElementAttribute("fi2leasedeb_descr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("descr")> Public Overloads Property Description As String
    <System.Xml.Serialization.XmlElementAttribute("fi2leasedeb_account", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("account")> Public Overloads Property Account As String
    ''' <summary>
    ''' The yearly amount is held as a CurrencyValue, not as a raw number.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2leasedeb_yearamount", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("yearamount")> Public Overloads Property YearAmount As CurrencyValue
    ''' <summary>
    ''' DataType integer makes XmlSerializer treat the text as an xs:integer. The property is
    ''' still a String, so any text can be assigned here without a numeric check.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2leasedeb_debitinterval", DataType:="integer", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("debitinterval")> Public Overloads Property DebitInterval As String
    ''' <summary>
    ''' Both dates are nullable, so either end of the period may be absent. DataType date writes
    ''' only the calendar day and drops any time of day.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2leasedeb_startdate", DataType:="date", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("startdate")> Public Overloads Property Startdate As System.Nullable(Of Date)
    <System.Xml.Serialization.XmlElementAttribute("fi2leasedeb_enddate", DataType:="date", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("enddate")> Public Overloads Property Enddate As System.Nullable(Of Date)
    <System.Xml.Serialization.XmlElementAttribute("fi2leasedeb_index", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("index")> Public Overloads Property Index As Index
End Class
Public Class DebitItemCollection : Inherits Fi2ObjectCollection(Of DebitItem)
End Class
