' Holds the body of a code list: repeated list-value and list-description strings, an optional
' definition, and the top-level list items. Items nest through their own Listitems, so the whole
' tree is reached from here.
''' <summary>
''' class representing validationlist
''' </summary>
''' <remarks></remarks>
Public Class Validationlist

    ''' <summary>
    ''' Field initializers run before any constructor body, so these collections exist even in the
    ''' three-argument constructor, which does not call New().
    ''' </summary>
    Private mValue As List(Of System.String) = New List(Of System.String)
    Private mDescription As List(Of System.String) = New List(Of System.String)
    Private mDefinition As String
    Private mListitems As ListitemCollection = New ListitemCollection

    Friend Sub New()
    End Sub

    Public Sub New(ByVal value As String, ByVal description As String)
        Me.New(value, description, Nothing)
    End Sub

    Public Sub New(ByVal value As String, ByVal description As String, ByVal definition As String)
        ' Each value/description constructor starts both lists with exactly one entry.
        mValue.Add(value)
        mDescription.Add(description)
        mDefinition = definition
    End Sub

    ''' <summary>
    ''' A List marked with XmlElement maps to repeated list-value elements with no wrapper, and the
    ''' entries are read back in order.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("list-value")> _
    Public Property Value() As List(Of System.String)
        Get
            Return mValue
        End Get
        Set(ByVal value As List(Of System.String))
            mValue = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("list-description")> _
    Public Property Description() As List(Of System.String)
        Get
            Return mDescription
        End Get
        Set(ByVal value As List(Of System.String))
            mDescription = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement("list-definition")> _
    Public Property Definition() As String
        Get
            Return mDefinition
        End Get
        Set(ByVal value As String)
            mDefinition = value
        End Set
    End Property

    ''' <summary>
    ''' Listitems
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("list-item")> _
    Public Property Listitems() As ListitemCollection
        Get
            Return mListitems
        End Get
        Set(ByVal value As ListitemCollection)
            Me.mListitems = value
        End Set
    End Property


End Class
