' Holds an author's name and company for a list's metadata, each written as its own element.
''' <summary>
''' Class holding Author metadata for classlists
''' </summary>
''' <remarks></remarks>
Public Class Author

    ''' <summary>
    ''' Name and Company both Nothing is the case Metadata treats as having no author.
    ''' </summary>
    Private mName As String
    Private mCompany As String

    ''' <summary>
    ''' Lets XmlSerializer and Metadata's Author getter create an empty author.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Either argument may be Nothing; Metadata skips the author only when both are.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal company As String)
        mName = name
        mCompany = company
    End Sub
    ''' <summary>
    ''' Name of list author
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("name")> _
    Public Property Name() As String
        Get
            Return Me.mName
        End Get
        Set(ByVal value As String)
            Me.mName = value
        End Set
    End Property

    ''' <summary>
    ''' Company of list author
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("company")> _
    Public Property Company() As String
        Get
            Return Me.mCompany
        End Get
        Set(ByVal value As String)
            Me.mCompany = value
        End Set
    End Property

End Class
