' Describes one reference list a code list points to, by id, name and optional link, written as
' the fi2referencelist_item elements under List.ReferenceLists.
Public Class ReferenceList

    ''' <summary>
    ''' The id is this object's key in ReferenceListCollection, so it must be unique within one
    ''' list.
    ''' </summary>
    Private mId As String
    Private mName As String
    Private mLink As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal id As String, ByVal name As String)
        ' Leaves Link Nothing, so no link element is written.
        Me.New(id, name, Nothing)
    End Sub


    ''' <summary>
    ''' A Nothing id is accepted by ReferenceListCollection, but such an entry cannot be looked up
    ''' by key.
    ''' </summary>
    Public Sub New(ByVal id As String, ByVal name As String, ByVal link As String)
        mId = id
        mName = name
        mLink = link
    End Sub

    ''' <summary>
    ''' The unique id for the reference list
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("fi2reference_id")> _
    Public Property Id() As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

    ''' <summary>
    ''' Name of reference list
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("fi2reference_name")> _
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    ''' <summary>
    ''' Link to where the reference list can be found
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("fi2reference_link")> _
    Public Property Link() As String
        Get
            ' Plain text; nothing here checks that it is a valid address.
            Return mLink
        End Get
        Set(ByVal value As String)
            mLink = value
        End Set
    End Property
End Class
