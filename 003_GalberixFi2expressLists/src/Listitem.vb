' Represents one entry in a code list and, through its own Listitems, any entries nested under it
' to any depth. Value is both the code that List.CodeExistsInList compares and the key under which
' the item is stored in its parent ListitemCollection. Definitions and references repeat; the
' constructor chain ends in the four-argument one, which fills the fields.
''' <summary>
''' Class representing fi2validationlist-item
''' </summary>
''' <remarks></remarks>
Public Class Listitem

    Private mValue As String
    Private mDescription As String
    Private mDatatype As String
    ''' <summary>
    ''' Starts empty; every constructor except the parameterless one adds one entry, which is
    ''' Nothing when no definition is passed.
    ''' </summary>
    Private mDefinition As List(Of System.String) = New List(Of System.String)
    ''' <summary>
    ''' Created empty so every item, leaf or not, has a child collection to search and add to.
    ''' </summary>
    Private mListitems As ListitemCollection = New ListitemCollection
    Private mReferences As ReferenceCollection = New ReferenceCollection

    Public Sub New()
    End Sub

    Public Sub New(ByVal value As String)
        Me.New(value, Nothing, Nothing)
    End Sub

    Public Sub New(ByVal value As String, ByVal description As String)
        Me.New(value, description, Nothing)
    End Sub

    Public Sub New(ByVal value As String, ByVal description As String, ByVal datatype As String)
        Me.New(value, description, datatype, Nothing)
    End Sub

    Public Sub New(ByVal value As String, ByVal description As String, ByVal datatype As String, ByVal definition As String)
        mValue = value
        mDescription = description
        mDatatype = datatype
        ' Adding even a Nothing definition makes Definition.Count 1 for items built by any value
        ' constructor.
        mDefinition.Add(definition)
    End Sub

    ''' <summary>
    ''' The value for the list-item
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("item-value", IsNullable:=False)> _
    Public Property Value() As String
        Get
            ' IsNullable:=False means a Nothing Value is left out of the XML rather than written
            ' as a nil element.
            Return mValue
        End Get
        Set(ByVal value As String)
            ' Changing Value after the item is in a ListitemCollection does not update its key
            ' there, so lookups by the new value miss it.
            mValue = value
        End Set
    End Property

    ''' <summary>
    ''' Long description of the list-item
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("item-description", IsNullable:=False)> _
    Public Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal value As String)
            mDescription = value
        End Set
    End Property

    ''' <summary>
    ''' Datatype of list-item 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("item-datatype")> _
    Public Property Datatype() As String
        Get
            ' Optional; ListitemCollection.Add never sets it.
            Return mDatatype
        End Get
        Set(ByVal value As String)
            mDatatype = value
        End Set
    End Property

    ''' <summary>
    ''' Definition of the list-item
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("item-definition")> _
    Public Property Definition() As List(Of System.String)
        Get
            Return mDefinition
        End Get
        Set(ByVal value As List(Of System.String))
            mDefinition = value
        End Set
    End Property

    ''' <summary>
    ''' References
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlArray("item-referencelist"), System.Xml.Serialization.XmlArrayItem("item-referenceitem")> _
    Public Property References() As ReferenceCollection
        Get
            ' Written as an item-referencelist wrapper holding one item-referenceitem element per
            ' Reference.
            Return mReferences
        End Get
        Set(ByVal value As ReferenceCollection)
            mReferences = value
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
            ' Uses the same list-item element name as Validationlist, so nested items have the
            ' same XML shape as top-level ones.
            Return mListitems
        End Get
        Set(ByVal value As ListitemCollection)
            Me.mListitems = value
        End Set
    End Property

End Class
