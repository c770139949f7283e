' Describes a sale contract: the parties as a list of actors, the sold object as text, a currency
' price, an optional payment date and an annulment note. Only the actor list is created by the
' constructor; every other value stays Nothing until assigned. The XML mappings carry no Order,
' and the Fi2 mapping numbers only Actors (100) and Object (110).
Imports System.Xml.Serialization

<Fi2Serializable("salecontract")> _
Partial Public Class SaleContract
    Inherits DescribedStandardBase

    ''' <summary>
    ''' The sold object is kept as plain text, not as a reference to another record.
    ''' </summary>
    Private fi2salecontract_objectField As String
    Private fi2salecontract_priceField As CurrencyValue
    Private fi2salecontract_paymentdateField As Date?
    Private fi2salecontract_annulmentField As String
    Private fi2salecontract_actorField As ActorCollection

    ''' <summary>
    ''' Creating the actor list here lets callers add parties to a new contract without first
    ''' assigning a list.
    ''' </summary>
    Public Sub New()
        fi2salecontract_actorField = New ActorCollection
    End Sub

    <XmlElement("fi2salecontract_actor", Form:=Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "actor", 100)> _
    Public Property Actors As ActorCollection
        Get
            Return fi2salecontract_actorField
        End Get
        Set(ByVal value As ActorCollection)
            fi2salecontract_actorField = value
        End Set
    End Property

    ''' <summary>
    ''' [Object] is bracketed because Object is a Visual Basic keyword.
    ''' </summary>
    <XmlElement("fi2salecontract_object", Form:=Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("object", 110)> _
    Public Property [Object] As String
        Get
            Return fi2salecontract_objectField
        End Get
        Set(ByVal value As String)
            fi2salecontract_objectField = value
        End Set
    End Property


    <XmlElement("fi2salecontract_price", Form:=Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("price")> _
    Public Property Price As CurrencyValue
        Get
            Return fi2salecontract_priceField
        End Get
        Set(ByVal value As CurrencyValue)
            fi2salecontract_priceField = value
        End Set
    End Property

    ''' <summary>
    ''' DataType "date" limits the XML form to the calendar date, so any time of day set here is
    ''' lost on a round trip.
    ''' </summary>
    <XmlElement("fi2salecontract_paymentdate", Form:=Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
    <Fi2Element("paymentdate")> _
    Public Property PaymentDate As Date?
        Get
            Return fi2salecontract_paymentdateField
        End Get
        Set(ByVal value As Date?)
            fi2salecontract_paymentdateField = value
        End Set
    End Property

    <XmlElement("fi2salecontract_annulment", Form:=Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("annulment")> _
    Public Property Annulment As String
        Get
            Return fi2salecontract_annulmentField
        End Get
        Set(ByVal value As String)
            fi2salecontract_annulmentField = value
        End Set
    End Property

End Class

Partial Public Class SaleContractCollection
    Inherits Fi2ObjectCollection(Of SaleContract)
End Class
