''' <summary>
''' Base for elements carrying the "id" and "guid" attributes.
''' </summary>
Public MustInherit Class ElementBase
    Inherits ObjectBase
    Implements ICloneable

    Private idField As String

    Private guidField As String
    Public Sub New()

    End Sub

    Public Sub New(ByVal idAttribute As String)
        Me.New(idAttribute, Nothing)

    End Sub

    ''' <summary>
    ''' Both values may be Nothing; the one-argument constructor leaves guid as Nothing.
    ''' </summary>
    Public Sub New(ByVal idAttribute As String, ByVal guidAttribute As String)
        Me.idField = idAttribute
        Me.guidField = guidAttribute
    End Sub

    <Fi2Attribute("id")> _
    Public Property IdAttribute() As String
        Get
            Return Me.idField
        End Get
        Set(ByVal value As String)
            Me.idField = value
        End Set
    End Property

    <Fi2Attribute("guid")> _
    Public Property GuidAttribute() As String
        Get
            Return Me.guidField
        End Get
        Set(ByVal value As String)
            Me.guidField = value
        End Set
    End Property

    ''' <summary>
    ''' MemberwiseClone is a shallow copy, so any collections in a subclass are shared between the
    ''' original and the clone.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function
End Class
