' A value unit record holds a number, a factor and a base value in currency. Each has both an
' XmlElement name (Order 100 to 120) and a Fi2 name.
Imports System.Xml.Serialization

<Fi2Serializable("valueunit")> _
Partial Public Class ValueUnit
    Inherits StandardBase

    ''' <summary>
    ''' These XML element names lack the fi2 prefix used elsewhere in the document, so readers
    ''' and writers must use valueunit_number and the others exactly as written.
    ''' </summary>
    Private valueunit_numberField As String
    ''' <summary>
    ''' The factor is kept as text, so a value such as "1.25" is not parsed or validated here.
    ''' </summary>
    Private valueunit_factorField As String
    ''' <summary>
    ''' No constructor creates BaseValue, so it stays Nothing until assigned.
    ''' </summary>
    Private valueunit_basevalueField As CurrencyValue

    <XmlElement("valueunit_number", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=100)> _
    <Fi2Element("number")> _
    Public Property Number As String
        Get
            Return valueunit_numberField
        End Get
        Set(ByVal value As String)
            valueunit_numberField = value
        End Set
    End Property

    <XmlElement("valueunit_factor", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=110)> _
    <Fi2Element("factor")> _
    Public Property Factor As String
        Get
            Return valueunit_factorField
        End Get
        Set(ByVal value As String)
            valueunit_factorField = value
        End Set
    End Property

    <XmlElement("valueunit_basevalue", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=120)> _
    <Fi2Element("basevalue")> _
    Public Property BaseValue As CurrencyValue
        Get
            Return valueunit_basevalueField
        End Get
        Set(ByVal value As CurrencyValue)
            valueunit_basevalueField = value
        End Set
    End Property


End Class

Partial Public Class ValueUnitCollection
    Inherits Fi2ObjectCollection(Of ValueUnit)

End Class
