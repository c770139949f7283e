''' <summary>
''' Link to a document: Linktype is written as an attribute and Value as the element text.
''' </summary>
Public Class DocumentLink
    Inherits ObjectBase

    Private linktypeField As String

    Private valueField As String

    <Fi2Attribute("linktype")> _
    Public Property Linktype() As String
        Get
            Return Me.linktypeField
        End Get
        Set(ByVal value As String)
            Me.linktypeField = value
        End Set
    End Property

    <Fi2Text()> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property
End Class
