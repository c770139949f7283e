' Actor ties one Partner to a list of role classes. Both constructors leave the partner and the
' role list as live objects rather than Nothing.
Imports System.Xml.Schema
Imports System.Xml.Serialization

<Serializable(), Fi2Serializable("actor")> _
Public Class Actor
    Inherits ElementBase

#Region "Properties"
    <XmlElement("fi2actor_partner")> _
    <Fi2Element("partner")> _
    Public Property ActorPartner As Partner
        Get
            Return Me.fi2actor_partnerField
        End Get
        Set(value As Partner)
            Me.fi2actor_partnerField = value
        End Set
    End Property
    Private fi2actor_partnerField As Partner

    <XmlElement("fi2actor_role", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "role")> _
    Public Property Roles As ClassCollection
        Get
            Return Me.fi2actor_roleField
        End Get
        Set(value As ClassCollection)
            Me.fi2actor_roleField = value
        End Set
    End Property
    Private fi2actor_roleField As ClassCollection
#End Region
    Public Sub New()
        Me.fi2actor_roleField = New ClassCollection()
        Me.fi2actor_partnerField = New Partner()

    End Sub

    Public Sub New(ByVal name As String)
        ' This call must come first because fi2actor_partnerField is Nothing until the parameterless
        ' constructor creates it. Setting FullName before it would throw a
        ' NullReferenceException.
        Me.New
        Me.fi2actor_partnerField.FullName = name
    End Sub
End Class
