' Holds the descriptive header of a code list under the metadata element: identity, description,
' version, date text, author and any number of reference strings. The serializer fills it through
' the parameterless constructor and the setters, while other code uses the six-argument
' constructor. The Author getter creates an empty Author on demand, and ShouldSerializeAuthor
' keeps the author element out of the XML when neither name nor company is set.
''' <summary>
''' metadata class for fi2validationlist
''' </summary>
''' <remarks></remarks>
Public Class Metadata

    Private mIdentity As String
    Private mDescription As String
    Private mVersion As String
    ''' <summary>
    ''' Kept as free text; nothing here parses or checks a date format.
    ''' </summary>
    Private mDate As String
    Private mAuthor As Author
    ''' <summary>
    ''' Created in the parameterless constructor, which the other constructor runs first, so it is
    ''' Nothing only if a caller sets it so.
    ''' </summary>
    Private mReferences As List(Of System.String)

    ''' <summary>
    ''' Empty constructor necessary for serialization
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New()
        Me.mReferences = New List(Of System.String)
    End Sub

    ''' <summary>
    ''' Work constructor
    ''' </summary>
    ''' <param name="identity">Identity/List-ID</param>
    ''' <param name="description">Long description of validation list</param>
    ''' <param name="version">List version</param>
    ''' <param name="date">Date of last modification</param>
    ''' <param name="authorName">Name of list author</param>
    ''' <param name="authorCompany">Company of list author</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal identity As String, ByVal description As String, ByVal version As String, ByVal [date] As String, ByVal authorName As String, ByVal authorCompany As String)
        Me.New()
        Me.mIdentity = identity
        Me.mDescription = description
        Me.mVersion = version
        Me.mDate = [date]
        ' An Author is always created, even with both arguments Nothing; such an author is then
        ' left out on write.
        Me.mAuthor = New Author(authorName, authorCompany)
    End Sub

    ''' <summary>
    ''' Identity of list
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("identity")> _
    Public Property Identity() As String
        Get
            Return Me.mIdentity
        End Get
        Set(ByVal value As String)
            Me.mIdentity = value
        End Set
    End Property

    ''' <summary>
    ''' Long description of validation list
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("description")> _
    Public Property Description() As String
        Get
            Return Me.mDescription
        End Get
        Set(ByVal value As String)
            Me.mDescription = value
        End Set
    End Property

    ''' <summary>
    ''' Version
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("version")> _
    Public Property Version() As String
        Get
            Return Me.mVersion
        End Get
        Set(ByVal value As String)
            Me.mVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Date of last modification
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("date")> _
    Public Property [Date]() As String
        Get
            Return Me.mDate
        End Get
        Set(ByVal value As String)
            Me.mDate = value
        End Set
    End Property

    ''' <summary>
    ''' The Author of the list
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("author")> _
    Public Property Author() As Author
        Get
            ' Reading Author never gives Nothing: an empty Author is created and kept on first
            ' access.
            If Me.mAuthor Is Nothing Then
                Me.mAuthor = New Author
            End If
            Return Me.mAuthor
        End Get
        Set(ByVal value As Author)

            Me.mAuthor = value
        End Set
    End Property

    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Function ShouldSerializeAuthor() As Boolean
        ' XmlSerializer consults this ShouldSerialize method before writing Author; it reads the
        ' field, so the getter does not create an Author as a side effect. Example:
        ' Author(Nothing, Nothing) gives False and no author element, Author(name, Nothing) gives
        ' True.
        If Me.mAuthor Is Nothing Then
            Return False
        End If
        If Me.mAuthor.Company Is Nothing And Me.mAuthor.Name Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' List of references to additional documentation
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("reference", GetType(System.String), DataType:="string")> _
    Public Property References() As List(Of System.String)
        Get
            ' Each string is written as its own repeated 'reference' element, with no wrapper
            ' element.
            Return Me.mReferences
        End Get
        Set(ByVal value As List(Of System.String))
            Me.mReferences = value
        End Set
    End Property

End Class
