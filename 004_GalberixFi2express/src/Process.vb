' Describes a management process with owners, a free-text description, an estimated cost and a
' status, on top of the members NamedStandardBase supplies. Each of the four properties sets an
' explicit XmlSerializer Order, 110 to 140 in steps of ten, which fixes the sequence of this
' class's elements. ProcessInstance holds the actual cost as the same CurrencyValue type that
' EstCost uses here.
<Serializable(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
Fi2Serializable("process")> _
Public Class Process
    Inherits Galberix.Fi2express.NamedStandardBase

    Private fi2process_ownerField As ObjectOwnerCollection = New ObjectOwnerCollection

    Private fi2process_descrField As String

    Private fi2process_estcostField As CurrencyValue

    Private fi2process_statusField As [Class]

    ''' <summary>
    ''' Owners are written as repeated fi2process_owner elements with no wrapper. Because the
    ''' collection exists from construction, an owner can be added without assigning a collection
    ''' first.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2process_owner", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=110), _
     Fi2Collection("", "owner", 100)> _
    Public Property Owners() As ObjectOwnerCollection
        Get
            Return Me.fi2process_ownerField
        End Get
        Set(ByVal value As ObjectOwnerCollection)
            Me.fi2process_ownerField = value
        End Set
    End Property

    <Fi2Element("descr"), _
     System.Xml.Serialization.XmlElementAttribute("fi2process_descr", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=120)> _
    Public Property Description() As String
        Get
            Return Me.fi2process_descrField
        End Get
        Set(ByVal value As String)
            Me.fi2process_descrField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2process_estcost", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=130), _
    Fi2Element("estcost")> _
    Public Property EstCost() As CurrencyValue
        Get
            Return Me.fi2process_estcostField
        End Get
        Set(ByVal value As CurrencyValue)
            Me.fi2process_estcostField = value
        End Set
    End Property

    ''' <summary>
    ''' Status is typed [Class], bracketed because Class is a VB keyword; PurchContract.NoticeStatus
    ''' uses the same type.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2process_status", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=140), _
    Fi2Element("status")> _
    Public Property Status() As [Class]
        Get
            Return Me.fi2process_statusField
        End Get
        Set(ByVal value As [Class])
            Me.fi2process_statusField = value
        End Set
    End Property
End Class

Public Class ProcessCollection
    Inherits Fi2ObjectCollection(Of Process)

End Class
