' Describes a purchase contract on top of StandardBase: its parties; its initial, closing and
' follow-up dates; notice and extension terms with a notice status; and several descriptive
' strings, including index_descr, warranty_descr and del_descr, alongside a plain description and
' payment term. Only the actor list has an initializer, and every other field starts empty. No
' XmlElementAttribute here sets an Order, and only Actors and InitialDate pass a number to their
' Fi2 tag, both 100.
<Fi2Serializable("purchcontract")> _
Public Class PurchContract
    Inherits Galberix.Fi2express.StandardBase

    ''' <summary>
    ''' Created with the contract, so parties can be added at once. Actors are written as repeated
    ''' fi2purchcontract_actor elements with no wrapper.
    ''' </summary>
    Private fi2purchcontract_actorField As ActorCollection = New ActorCollection

    ''' <summary>
    ''' All three dates are nullable and are written date-only through DataType:="date". Nothing
    ''' here checks whether the initial, closing and follow-up dates come in any particular order.
    ''' </summary>
    Private fi2purchcontract_initialdateField As System.Nullable(Of Date)

    Private fi2purchcontract_closingdateField As System.Nullable(Of Date)

    ''' <summary>
    ''' Notice and Extension are free text, so any period or term they state is not parsed.
    ''' </summary>
    Private fi2purchcontract_noticeField As String

    Private fi2purchcontract_extensionField As String

    ''' <summary>
    ''' NoticeStatus uses the [Class] type, bracketed because Class is a VB keyword, as
    ''' Process.Status does.
    ''' </summary>
    Private fi2purchcontract_noticestatusField As [Class]

    ''' <summary>
    ''' IndexDescription, WarrantyDescription and DelDescription are independent strings kept
    ''' alongside the general Description; setting one never fills in another.
    ''' </summary>
    Private fi2purchcontract_index_descrField As String

    Private fi2purchcontract_followupdateField As System.Nullable(Of Date)

    Private fi2purchcontract_descrField As String

    Private fi2purchcontract_commonnameField As String

    Private fi2purchcontract_warranty_descrField As String

    Private fi2purchcontract_del_descrField As String

    ''' <summary>
    ''' PaymentTerm is a free-text string, so no number of days or due date is derived from it.
    ''' </summary>
    Private fi2purchcontract_paymenttermField As String

    <System.Xml.Serialization.XmlElementAttribute("fi2purchcontract_actor", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Collection("", "actor", 100)> _
    Public Property Actors() As ActorCollection
        Get
            Return Me.fi2purchcontract_actorField
        End Get
        Set(ByVal value As ActorCollection)
            Me.fi2purchcontract_actorField = value
        End Set
    End Property

    <Fi2Element("initialdate", 100), _
     System.Xml.Serialization.XmlElementAttribute("fi2purchcontract_initialdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
    Public Property InitialDate() As System.Nullable(Of Date)
        Get
            Return Me.fi2purchcontract_initialdateField
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Me.fi2purchcontract_initialdateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2purchcontract_closingdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
        Fi2Element("closingdate")> _
    Public Property ClosingDate() As System.Nullable(Of Date)
        Get
            Return Me.fi2purchcontract_closingdateField
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Me.fi2purchcontract_closingdateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2purchcontract_notice", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Element("notice")> _
    Public Property Notice() As String
        Get
            Return Me.fi2purchcontract_noticeField
        End Get
        Set(ByVal value As String)
            Me.fi2purchcontract_noticeField = value
        End Set
    End Property

    <Fi2Element("extension"), _
     System.Xml.Serialization.XmlElementAttribute("fi2purchcontract_extension", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Extension() As String
        Get
            Return Me.fi2purchcontract_extensionField
        End Get
        Set(ByVal value As String)
            Me.fi2purchcontract_extensionField = value
        End Set
    End Property

    <Fi2Element("noticestatus"), _
     System.Xml.Serialization.XmlElementAttribute("fi2purchcontract_noticestatus", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property NoticeStatus() As [Class]
        Get
            Return Me.fi2purchcontract_noticestatusField
        End Get
        Set(ByVal value As [Class])
            Me.fi2purchcontract_noticestatusField = value
        End Set
    End Property

    <Fi2Element("index_descr"), _
     System.Xml.Serialization.XmlElementAttribute("fi2purchcontract_index_descr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property IndexDescription() As String
        Get
            Return Me.fi2purchcontract_index_descrField
        End Get
        Set(ByVal value As String)
            Me.fi2purchcontract_index_descrField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2purchcontract_followupdate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date"), _
    Fi2Element("followupdate")> _
    Public Property FollowupDate() As System.Nullable(Of Date)
        Get
            Return Me.fi2purchcontract_followupdateField
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Me.fi2purchcontract_followupdateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2purchcontract_descr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Element("descr")> _
    Public Property Description() As String
        Get
            Return Me.fi2purchcontract_descrField
        End Get
        Set(ByVal value As String)
            Me.fi2purchcontract_descrField = value
        End Set
    End Property

    <Fi2Element("commonname"), _
     System.Xml.Serialization.XmlElementAttribute("fi2purchcontract_commonname", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property CommonName() As String
        Get
            Return Me.fi2purchcontract_commonnameField
        End Get
        Set(ByVal value As String)
            Me.fi2purchcontract_commonnameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2purchcontract_warranty_descr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Element("warranty_descr")> _
    Public Property WarrantyDescription() As String
        Get
            Return Me.fi2purchcontract_warranty_descrField
        End Get
        Set(ByVal value As String)
            Me.fi2purchcontract_warranty_descrField = value
        End Set
    End Property

    <Fi2Element("del_descr"), _
     System.Xml.Serialization.XmlElementAttribute("fi2purchcontract_del_descr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DelDescription() As String
        Get
            Return Me.fi2purchcontract_del_descrField
        End Get
        Set(ByVal value As String)
            Me.fi2purchcontract_del_descrField = value
        End Set
    End Property

    <Fi2Element("paymentterm"), _
     System.Xml.Serialization.XmlElementAttribute("fi2purchcontract_paymentterm", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property PaymentTerm() As String
        Get
            Return Me.fi2purchcontract_paymenttermField
        End Get
        Set(ByVal value As String)
            Me.fi2purchcontract_paymenttermField = value
        End Set
    End Property
End Class

''' <summary>
''' PurchContractCollection adds no members of its own beyond Fi2ObjectCollection(Of PurchContract).
''' </summary>
Public Class PurchContractCollection
    Inherits Fi2ObjectCollection(Of PurchContract)

End Class
