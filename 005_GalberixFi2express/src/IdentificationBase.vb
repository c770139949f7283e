''' <summary>
''' Shared shape of Id and SysId: the identifier is the element text, with usage, owner and origin
''' as attributes.
''' </summary>
Public Class IdentificationBase
    Inherits ObjectBase
    Implements ICloneable

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal id As String)
        Me.New(id, Nothing, Nothing, Nothing)
    End Sub

    Public Sub New(ByVal id As String, ByVal usage As String, ByVal owner As String, ByVal origin As String)
        MyBase.New()
        usageField = usage
        ownerField = owner
        originField = origin
        ' id goes into the text field read back through the Id property.
        valueField = id
    End Sub

    ''' <summary>
    ''' Lower-cased type name with a prefix, e.g. SysId gives "fi2_sysid".
    ''' </summary>
    Private Function GetFi2Name() As String
        Return "fi2_" & Me.GetType.Name.ToLower
    End Function

    Private usageField As String

    Private ownerField As String

    Private originField As String

    Private valueField As String

    <Fi2Attribute("usage")> _
    Public Property Usage() As String
        Get
            Return Me.usageField
        End Get
        Set(ByVal value As String)
            Me.usageField = value
        End Set
    End Property


    <Fi2Attribute("owner")> _
    Public Property Owner() As String
        Get
            Return Me.ownerField
        End Get
        Set(ByVal value As String)
            Me.ownerField = value
        End Set
    End Property

    <Fi2Attribute("origin")> _
    Public Property Origin() As String
        Get
            Return Me.originField
        End Get
        Set(ByVal value As String)
            Me.originField = value
        End Set
    End Property

    <Fi2Text()> _
    <System.Xml.Serialization.XmlTextAttribute()> _
    Public Property Id() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Shallow copy; every field declared here is a string, so copies share no mutable state
    ''' through them.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
