' A user record links to one Partner object, which starts as Nothing, carries only a Fi2 mapping
' numbered 100 and has no XmlElement name.
Imports System.Xml.Serialization


<Fi2Serializable("user")> _
Partial Public Class User
    Inherits StandardBase

    Private mPartner As Partner

    <Fi2Element("partner", 100)> _
    Public Property Partner As Partner
        Get
            Return mPartner
        End Get
        Set(ByVal value As Partner)
            mPartner = value
        End Set
    End Property

End Class

Partial Public Class UserCollection
    Inherits Fi2ObjectCollection(Of User)
End Class
