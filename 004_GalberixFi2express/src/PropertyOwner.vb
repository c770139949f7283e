' Links a Partner to an ownership share on top of StandardBase. The share is written first, at
' Order 100, and the partner follows at Order 110.
<Fi2Serializable("propertyowner")> _
Public Class PropertyOwner
    Inherits StandardBase

    ''' <summary>
    ''' Share is a nullable Double with no range check, so it may be unset or hold any value, and
    ''' the code does not fix which scale the number uses.
    ''' </summary>
    Private fi2propowner_shareField As System.Nullable(Of Double)
    <Fi2Element("share", 100), _
     System.Xml.Serialization.XmlElement("fi2propowner_share", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=100)> _
    Public Property Share() As System.Nullable(Of Double)
        Get
            Return fi2propowner_shareField
        End Get
        Set(ByVal value As System.Nullable(Of Double))
            fi2propowner_shareField = value
        End Set
    End Property

    ''' <summary>
    ''' Holds a whole Partner object rather than an identifier, so the partner's own fields are
    ''' nested inside the owner's element.
    ''' </summary>
    Private fi2propowner_partnerField As Partner
    <Fi2Element("partner"), _
     System.Xml.Serialization.XmlElement("fi2propowner_partner", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=110)> _
    Public Property Partner() As Partner
        Get
            Return fi2propowner_partnerField
        End Get
        Set(ByVal value As Partner)
            fi2propowner_partnerField = value
        End Set
    End Property

End Class

Public Class PropertyOwnerCollection
    Inherits Galberix.Fi2express.Fi2ObjectCollection(Of PropertyOwner)

End Class
