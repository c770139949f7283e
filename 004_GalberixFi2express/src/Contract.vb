' Describes a contract with its signing date, contract date and partners, mapped for XmlSerializer
' under fi2contr_ names and for the Fi2 tags.
Imports System.xml.serialization

''' <summary>Avtal</summary>
<Fi2Serializable("contr")> _
Public Class Contract : Inherits ObjectBase

    ''' <summary>
    ''' Both dates are nullable, and because of DataType date they are written without a time of
    ''' day.
    ''' </summary>
    <Fi2Element("signdate", 100)> _
    <System.Xml.Serialization.XmlElementAttribute("fi2contr_signdate", DataType:="date", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property SignDate() As System.Nullable(Of System.DateTime)
    <Fi2Element("date")> _
    <System.Xml.Serialization.XmlElementAttribute("fi2contr_date", DataType:="date", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property ContractDate() As System.Nullable(Of System.DateTime)
    ''' <summary>
    ''' Created empty with the contract. Each partner is written as a repeated fi2contr_partner
    ''' element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2contr_partner", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "partner")> Public Property Partners As New PartnerCollection
End Class
Public Class ContractCollection : Inherits Fi2ObjectCollection(Of Contract)
End Class
