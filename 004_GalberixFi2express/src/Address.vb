' A postal address, as Organization, Partner, Contact, Property, Structure, SpatiSystem and
' CadestrialBuilding carry it: street lines, postal code, city and country as plain strings.
<Serializable(), Fi2Serializable("address"), System.ComponentModel.DesignerCategory("code")> _
Public Class Address
    Inherits ObjectBase

    <Fi2Element("street", 100)> Public Property Street As String
    <Fi2Element("postalcode", 110)> Public Property PostalCode As String
    <Fi2Element("city", 120)> Public Property City As String
    <Fi2Element("country", 130)> Public Property Country As String
End Class

Public Class AddressCollection
    Inherits Fi2ObjectCollection(Of Address)
End Class
