' Organization pairs a named base with one Address, and OrgPartner wraps a single Partner. Both
' references start as Nothing, unlike Actor, which creates its Partner in its constructor. Each
' type has a typed collection.
Imports System.Xml.Serialization

<Serializable(), Fi2Serializable("organization")> _
Public Class Organization
    Inherits NamedStandardBase

#Region "Properties"
    ''' <summary>
    ''' XmlSerializer writes Address as a single fi2organization_address element holding the
    ''' Address members, and leaves it out when it is Nothing.
    ''' </summary>
    <XmlElement("fi2organization_address", Order:=100)> _
    <Fi2Element("address", 100)> _
    Public Property Address() As Address
        Get
            Return Me.mAddress
        End Get
        Set(ByVal value As Address)
            Me.mAddress = value
        End Set
    End Property
    Private mAddress As Address
#End Region

End Class

<Fi2Serializable("orgpartner")> _
Public Class OrgPartner
    Inherits StandardBase

#Region "Properties"
    ''' <summary>
    ''' Partner follows the same single-element pattern with Order 100, written as
    ''' fi2orgpartner_partner, and is absent from the output while it is Nothing.
    ''' </summary>
    <Fi2Element("partner", 100)> _
    <XmlElement("fi2orgpartner_partner", Order:=100)> _
    Public Property Partner() As Partner
        Get
            Return Me.mPartner
        End Get
        Set(ByVal value As Partner)
            Me.mPartner = value
        End Set
    End Property
    Private mPartner As Partner
#End Region

End Class

Public Class OrgPartnerCollection
    Inherits Fi2ObjectCollection(Of OrgPartner)

End Class

Public Class OrganizationCollection
    Inherits Fi2ObjectCollection(Of Organization)

End Class
