' Describes a property contract on top of StandardBase: its parties as an ActorCollection, the
' properties it covers and its conditions as string lists, a price, possession and payment dates,
' and free-text clauses for liability, rights, security, adjustment, fire, stamp duty and
' annulment. No XmlElementAttribute here sets an Order, and only the actor list gives its Fi2 tag
' a number. The three list fields are created with the object, and the dates are nullable, so an
' unknown date never looks like a real one.
<Fi2Serializable("propcontr")> _
Public Class PropertyContract
    Inherits Galberix.Fi2express.StandardBase


    Private fi2propcontr_descrField As String

    ''' <summary>
    ''' The parties use the same ActorCollection type as PurchContract.Actors, and the list starts
    ''' empty.
    ''' </summary>
    Private fi2propcontr_actorField As ActorCollection = New ActorCollection

    ''' <summary>
    ''' Holds plain strings, not [Property] objects, so each entry is whatever text the caller
    ''' stores, and nothing checks it against a PropertyCollection.
    ''' </summary>
    Private fi2propcontr_propertyField As System.Collections.ObjectModel.Collection(Of String) = New System.Collections.ObjectModel.Collection(Of String)

    ''' <summary>
    ''' Price is a CurrencyValue, the same type as Process.EstCost; the field has no initializer.
    ''' </summary>
    Private fi2propcontr_priceField As CurrencyValue

    ''' <summary>
    ''' Nullable so that a contract without a possession date is distinct from Date's default value.
    ''' </summary>
    Private fi2propcontr_possdateField As System.Nullable(Of Date)

    ''' <summary>
    ''' Each condition is one string item, written as its own fi2propcontr_cond element in the same
    ''' order as the items in the collection.
    ''' </summary>
    Private fi2propcontr_condField As System.Collections.ObjectModel.Collection(Of String) = New System.Collections.ObjectModel.Collection(Of String)

    Private fi2propcontr_liabilityField As String

    Private fi2propcontr_rightsField As String

    Private fi2propcontr_paymentdateField As System.Nullable(Of Date)

    Private fi2propcontr_securityField As String

    Private fi2propcontr_adjustmentField As String

    Private fi2propcontr_fireField As String

    Private fi2propcontr_stampdutyField As String

    Private fi2propcontr_annulmentField As String

    <System.Xml.Serialization.XmlElementAttribute("fi2propcontr_descr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Element("descr")> _
    Public Property Description() As String
        Get
            Return Me.fi2propcontr_descrField
        End Get
        Set(ByVal value As String)
            Me.fi2propcontr_descrField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2propcontr_actor", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Collection("", "actor", 100)> _
    Public Property Actors() As ActorCollection
        Get
            Return Me.fi2propcontr_actorField
        End Get
        Set(ByVal value As ActorCollection)
            Me.fi2propcontr_actorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2propcontr_property", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Collection("", "property")> _
    Public Property Properties() As System.Collections.ObjectModel.Collection(Of String)
        Get
            Return Me.fi2propcontr_propertyField
        End Get
        Set(ByVal value As System.Collections.ObjectModel.Collection(Of String))
            Me.fi2propcontr_propertyField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2propcontr_price", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Element("price")> _
    Public Property Price() As CurrencyValue
        Get
            Return Me.fi2propcontr_priceField
        End Get
        Set(ByVal value As CurrencyValue)
            Me.fi2propcontr_priceField = value
        End Set
    End Property

    ''' <summary>
    ''' DataType:="date" makes XmlSerializer write only the calendar part in xs:date form, so any
    ''' time of day on the value is dropped from the output.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2propcontr_possdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
    Fi2Element("possdate")> _
    Public Property PossDate() As System.Nullable(Of Date)
        Get
            Return Me.fi2propcontr_possdateField
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Me.fi2propcontr_possdateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2propcontr_cond", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Collection("", "cond")> _
    Public Property Conditions() As System.Collections.ObjectModel.Collection(Of String)
        Get
            Return Me.fi2propcontr_condField
        End Get
        Set(ByVal value As System.Collections.ObjectModel.Collection(Of String))
            Me.fi2propcontr_condField = value
        End Set
    End Property

    ''' <summary>
    ''' Liability, Rights, Security, Adjustment, Fire, StampDuty and Annulment are each a single
    ''' free-text string; no structure is imposed on them.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2propcontr_liability", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Element("liability")> _
    Public Property Liability() As String
        Get
            Return Me.fi2propcontr_liabilityField
        End Get
        Set(ByVal value As String)
            Me.fi2propcontr_liabilityField = value
        End Set
    End Property

    <Fi2Element("rights"), _
     System.Xml.Serialization.XmlElementAttribute("fi2propcontr_rights", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Rights() As String
        Get
            Return Me.fi2propcontr_rightsField
        End Get
        Set(ByVal value As String)
            Me.fi2propcontr_rightsField = value
        End Set
    End Property

    ''' <summary>
    ''' PaymentDate is written in the same date-only form as PossDate, and nothing checks how the
    ''' two dates relate.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2propcontr_paymentdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
    Fi2Element("paymentdate")> _
    Public Property PaymentDate() As System.Nullable(Of Date)
        Get
            Return Me.fi2propcontr_paymentdateField
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Me.fi2propcontr_paymentdateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2propcontr_security", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Element("security")> _
    Public Property Security() As String
        Get
            Return Me.fi2propcontr_securityField
        End Get
        Set(ByVal value As String)
            Me.fi2propcontr_securityField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2propcontr_adjustment", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Element("adjustment")> _
    Public Property Adjustment() As String
        Get
            Return Me.fi2propcontr_adjustmentField
        End Get
        Set(ByVal value As String)
            Me.fi2propcontr_adjustmentField = value
        End Set
    End Property

    <Fi2Element("fire"), _
     System.Xml.Serialization.XmlElementAttribute("fi2propcontr_fire", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Fire() As String
        Get
            Return Me.fi2propcontr_fireField
        End Get
        Set(ByVal value As String)
            Me.fi2propcontr_fireField = value
        End Set
    End Property

    <Fi2Element("stampduty"), _
     System.Xml.Serialization.XmlElementAttribute("fi2propcontr_stampduty", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property StampDuty() As String
        Get
            Return Me.fi2propcontr_stampdutyField
        End Get
        Set(ByVal value As String)
            Me.fi2propcontr_stampdutyField = value
        End Set
    End Property

    <Fi2Element("annulment"), _
     System.Xml.Serialization.XmlElementAttribute("fi2propcontr_annulment", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Annulment() As String
        Get
            Return Me.fi2propcontr_annulmentField
        End Get
        Set(ByVal value As String)
            Me.fi2propcontr_annulmentField = value
        End Set
    End Property
End Class

''' <summary>
''' PropertyContractCollection adds no members of its own beyond Fi2ObjectCollection(Of
''' PropertyContract).
''' </summary>
Public Class PropertyContractCollection
    Inherits Fi2ObjectCollection(Of PropertyContract)

End Class
