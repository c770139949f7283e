' Describes an employment contract: actors, date, form, place, salary, benefit, agreement,
' condition, payment date, revision date, and vacation and working-hour terms. Each value carries
' an fi2emplcontract_ element name for XmlSerializer and an Fi2 tag. The numeric and date values
' are nullable, so a missing value is kept apart from zero or a default date.
Imports System.xml.serialization
Imports System.ComponentModel

''' <summary>Anställningsavtal</summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
<DesignerCategoryAttribute("code")> _
<Fi2Serializable("employmentcontract")> Public Class EmploymentContract : Inherits StandardBase
    ''' <summary>
    ''' Created empty with the contract, and actors are written as repeated
    ''' fi2emplcontract_actor elements. The 100 here is the only explicit Fi2 number in this
    ''' class.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_actor", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "actor", 100)> _
    Public Overloads Property Actors() As New ActorCollection
    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_date", DataType:="date", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("date")> Public Overloads Property ContractDate() As System.Nullable(Of System.DateTime)
    ''' <summary>
    ''' Form and place are free text, and nothing checks their content.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_form", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("form")> Public Overloads Property Form As String
    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_place", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("place")> Public Overloads Property Place As String
    ''' <summary>
    ''' The XmlSerializer name is spelled salery while the Fi2 tag is salary, so the two formats
    ''' use different element names for the same value.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_salery", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("salary")> Public Property Salary As System.Nullable(Of Double)
    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_benefit", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("benefit")> Public Property Benefit As String
    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_agreement", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("agreement")> Public Property Agreement As String
    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_condition", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("condition")> Public Property Condition As String
    ''' <summary>
    ''' Unlike the contract and revision dates, this property has no DataType, so XmlSerializer
    ''' writes a full date and time rather than a date only.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_paymentdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("paymentdate")> Public Property PaymentDate() As System.Nullable(Of System.DateTime)
    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_revdate", DataType:="date", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("revdate")> Public Overloads Property RevDate() As System.Nullable(Of System.DateTime)
    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_vacationterm", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("vacationterm")> Public Property VacationTerm As String
    ''' <summary>
    ''' Working hours are a Double, so fractional values such as 37.5 can be stored.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2emplcontract_workhourterm", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("workhourterm")> Public Property WorkhourTerm As System.Nullable(Of Double)
End Class
Public Class EmploymentContractCollection : Inherits Fi2ObjectCollection(Of EmploymentContract)
End Class
