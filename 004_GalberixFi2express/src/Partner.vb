' Describes a business partner as a set of contact strings, four collections (ids, system ids,
' classes, addresses) and one Contact, with each property paired to both a
' System.Xml.Serialization attribute and an Fi2 tag. The collection fields are created together
' with the object, so code that reads or builds a partner can add items straight away, while every
' string starts as Nothing. PartnerCollection and ActorCollection wrap their item types in
' Fi2ObjectCollection. PropertyOwner.Partner holds a Partner, and the Actors lists of
' PropertyContract and PurchContract use ActorCollection.

''' <summary>
''' Partner inherits ObjectBase and is tagged "part" by Fi2Serializable, the same stem as the
''' fi2part_ prefix on each of its XmlSerializer element names.
''' </summary>
<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
Fi2Serializable("part")> _
Public Class Partner
    Inherits Galberix.Fi2express.ObjectBase

    ''' <summary>
    ''' Created with the object, so Ids returns Nothing only if a caller has assigned Nothing
    ''' through the setter; the sysid, class and address collections below follow the same rule.
    ''' </summary>
    Private fi2part_idsField As IdCollection = New IdCollection

    Private fi2part_sysidsField As SysIdCollection = New SysIdCollection

    Private fi2part_classField As ClassCollection = New ClassCollection

    ''' <summary>
    ''' Strings start as Nothing. XmlSerializer writes no element for a Nothing string but writes an
    ''' empty element for an empty string, so the two cases stay distinct in the output.
    ''' </summary>
    Private fi2part_nameField As String

    Private fi2part_fullnameField As String

    Private fi2part_referenceField As String

    Private fi2part_orgidcodeField As String

    Private fi2part_telField As String

    Private fi2part_mobtelField As String

    Private fi2part_faxField As String

    Private fi2part_emailField As String

    Private fi2part_webField As String

    Private fi2part_addressField As AddressCollection = New AddressCollection

    ''' <summary>
    ''' This field has no initializer, unlike the collection fields above.
    ''' </summary>
    Private fi2part_contactField As Contact

    ''' <summary>
    ''' XmlArray plus XmlArrayItem write one fi2part_ids wrapper element containing one fi2_id
    ''' element per item, and IsNullable:=False means a Nothing item gets no xsi:nil marker. Only
    ''' the two wrapped collections, Ids and SysIds, pass a non-empty first argument to
    ''' Fi2Collection; the flat collections pass an empty string.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute("fi2part_ids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     System.Xml.Serialization.XmlArrayItemAttribute("fi2_id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False), _
     Fi2Collection("ids", "fi2_id", 100)> _
    Public Property Ids() As IdCollection
        Get
            Return Me.fi2part_idsField
        End Get
        Set(ByVal value As IdCollection)
            ' The setter stores the caller's reference without copying it, so later changes to the
            ' passed collection show through Ids, and assigning Nothing discards the default empty
            ' collection.
            Me.fi2part_idsField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayAttribute("fi2part_sysids", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2_sysid", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False), Fi2Collection("sysids", "fi2_sysid")> _
    Public Property SysIds() As SysIdCollection
        Get
            Return Me.fi2part_sysidsField
        End Get
        Set(ByVal value As SysIdCollection)
            Me.fi2part_sysidsField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlElement on a collection writes each item as its own fi2part_class sibling element with no
    ''' wrapper, so an empty collection adds nothing to the output.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2part_class", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Collection("", "class")> _
    Public Property Classes() As ClassCollection
        Get
            Return Me.fi2part_classField
        End Get
        Set(ByVal value As ClassCollection)
            Me.fi2part_classField = value
        End Set
    End Property

    <Fi2Element("name"), _
     System.Xml.Serialization.XmlElementAttribute("fi2part_name", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Name() As String
        Get
            Return Me.fi2part_nameField
        End Get
        Set(ByVal value As String)
            Me.fi2part_nameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2part_fullname", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Element("fullname")> _
    Public Property FullName() As String
        Get
            Return Me.fi2part_fullnameField
        End Get
        Set(ByVal value As String)
            Me.fi2part_fullnameField = value
        End Set
    End Property

    <Fi2Element("reference"), _
     System.Xml.Serialization.XmlElementAttribute("fi2part_reference", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Reference() As String
        Get
            Return Me.fi2part_referenceField
        End Get
        Set(ByVal value As String)
            Me.fi2part_referenceField = value
        End Set
    End Property

    ''' <summary>
    ''' OrgIdCode is kept as a String, so leading zeros and separators are stored exactly as given,
    ''' and no format is checked.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2part_orgidcode", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Element("orgidcode")> _
    Public Property OrgIdCode() As String
        Get
            Return Me.fi2part_orgidcodeField
        End Get
        Set(ByVal value As String)
            Me.fi2part_orgidcodeField = value
        End Set
    End Property

    ''' <summary>
    ''' Tel, MobTel, Fax, Email and Web are free strings; none of them is validated or normalised
    ''' here.
    ''' </summary>
    <Fi2Element("tel"), _
     System.Xml.Serialization.XmlElementAttribute("fi2part_tel", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Tel() As String
        Get
            Return Me.fi2part_telField
        End Get
        Set(ByVal value As String)
            Me.fi2part_telField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2part_mobtel", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Element("mobtel")> _
    Public Property MobTel() As String
        Get
            Return Me.fi2part_mobtelField
        End Get
        Set(ByVal value As String)
            Me.fi2part_mobtelField = value
        End Set
    End Property

    <Fi2Element("fax"), _
     System.Xml.Serialization.XmlElementAttribute("fi2part_fax", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Fax() As String
        Get
            Return Me.fi2part_faxField
        End Get
        Set(ByVal value As String)
            Me.fi2part_faxField = value
        End Set
    End Property

    <Fi2Element("email"), _
     System.Xml.Serialization.XmlElementAttribute("fi2part_email", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Email() As String
        Get
            Return Me.fi2part_emailField
        End Get
        Set(ByVal value As String)
            Me.fi2part_emailField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2part_web", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Element("web")> _
    Public Property Web() As String
        Get
            Return Me.fi2part_webField
        End Get
        Set(ByVal value As String)
            Me.fi2part_webField = value
        End Set
    End Property

    ''' <summary>
    ''' Written flat like Classes. Property.Addresses uses the same AddressCollection type with its
    ''' own fi2prop_address element name.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2part_address", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
     Fi2Collection("", "address")> _
    Public Property Addresses() As AddressCollection
        Get
            Return Me.fi2part_addressField
        End Get
        Set(ByVal value As AddressCollection)
            Me.fi2part_addressField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2part_contact", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Element("contact")> _
    Public Property Contact() As Contact
        Get
            Return Me.fi2part_contactField
        End Get
        Set(ByVal value As Contact)
            Me.fi2part_contactField = value
        End Set
    End Property
End Class

''' <summary>
''' PartnerCollection adds no members, so all list behaviour comes from Fi2ObjectCollection(Of
''' Partner).
''' </summary>
Public Class PartnerCollection
    Inherits Fi2ObjectCollection(Of Partner)

End Class

''' <summary>
''' ActorCollection is the type of the Actors property in both PropertyContract and PurchContract.
''' </summary>
Public Class ActorCollection
    Inherits Fi2ObjectCollection(Of Actor)

End Class
