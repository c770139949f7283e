' Defines Index, ObjectLink and OutcomeMeasure, with typed collections for the last two. Index
' pairs a list of ids with a compare month and a numeric factor. ObjectLink refers to other data
' through class entries, a guid string, ids, descriptions and a link value. OutcomeMeasure adds
' nothing to NamedAndDescribedStandardBase. Lists are created together with their owning object,
' while scalar references start as Nothing.
Imports System.Xml.Schema
Imports System.Xml.Serialization

<Serializable(), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432"), Fi2Serializable("index"), System.ComponentModel.DesignerCategory("code")> _
Public Class Index
    Inherits ObjectBase

#Region "Properties"
    ''' <summary>
    ''' XmlArray wraps the ids in a single fi2index_ids element with one fi2_id child per entry,
    ''' unlike the unwrapped lists elsewhere. The Fi2Collection pair ("ids", "fi2_id") carries
    ''' the same two names. IsNullable false means a Nothing entry is left out rather than
    ''' written as a nil element.
    ''' </summary>
    <XmlArray("fi2index_ids", Form:=XmlSchemaForm.Unqualified), XmlArrayItem("fi2_id", Form:=XmlSchemaForm.Unqualified, IsNullable:=false)> _
    <Fi2Collection("ids", "fi2_id")> _
    Public Property Ids() As IdCollection
        Get
            Return Me.fi2index_idsField
        End Get
        Set(ByVal value As IdCollection)
            Me.fi2index_idsField = value
        End Set
    End Property
    Private fi2index_idsField As IdCollection = New IdCollection()


    ''' <summary>
    ''' CompareMonth is a string because XmlSerializer maps xs:gYearMonth only to strings. The
    ''' text, in the form YYYY-MM, is written and read unchanged, and nothing here parses it or
    ''' checks its range.
    ''' </summary>
    <Fi2Element("comparemonth")> _
    <XmlElement("fi2index_comparemonth", DataType:="gYearMonth", Form:=XmlSchemaForm.Unqualified)> _
    Public Property CompareMonth() As String
        Get
            Return Me.fi2index_comparemonthField
        End Get
        Set(ByVal value As String)
            Me.fi2index_comparemonthField = value
        End Set
    End Property
    Private fi2index_comparemonthField As String

    ''' <summary>
    ''' IndexFactor is a Double, so a new Index reports 0 until a factor is set, and that 0
    ''' cannot be told apart from a factor that was never given.
    ''' </summary>
    <Fi2Element("indexfactor")> _
    <XmlElement("fi2index_indexfactor", Form:=XmlSchemaForm.Unqualified)> _
    Public Property IndexFactor() As Double
        Get
            Return Me.fi2index_indexfactorField
        End Get
        Set(ByVal value As Double)
            Me.fi2index_indexfactorField = value
        End Set
    End Property
    Private fi2index_indexfactorField As Double
#End Region
End Class

<Serializable(), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432"), Fi2Serializable("objectlink"), System.ComponentModel.DesignerCategory("code")> _
Public Class ObjectLink
    Inherits ObjectBase

#Region "Properties"
    ''' <summary>
    ''' Each class entry becomes a separate fi2objectlink_class element with no wrapper.
    ''' Fi2Collection passes 100 here but no number for the other lists in this class.
    ''' </summary>
    <XmlElement("fi2objectlink_class", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "class", 100)> _
    Public Property Classes() As ClassCollection
        Get
            Return Me.fi2objectlink_classField
        End Get
        Set(ByVal value As ClassCollection)
            Me.fi2objectlink_classField = value
        End Set
    End Property
    Private fi2objectlink_classField As ClassCollection = New ClassCollection()

    ''' <summary>
    ''' The guid is free text; nothing here checks that it parses as a GUID.
    ''' </summary>
    <Fi2Element("guid")> _
    <XmlElement("fi2objectlink_guid", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Guid() As String
        Get
            Return Me.fi2objectlink_giudField
        End Get
        Set(ByVal value As String)
            Me.fi2objectlink_giudField = value
        End Set
    End Property
    Private fi2objectlink_giudField As String

    ''' <summary>
    ''' Ids uses the same wrapped layout as Index.Ids: one fi2objectlink_ids element with an
    ''' fi2_id child per id, skipping Nothing entries.
    ''' </summary>
    <XmlArray("fi2objectlink_ids", Form:=XmlSchemaForm.Unqualified), XmlArrayItem("fi2_id", Form:=XmlSchemaForm.Unqualified, IsNullable:=false)> _
    <Fi2Collection("ids", "fi2_id")> _
    Public Property Ids() As IdCollection
        Get
            Return Me.fi2objectlink_idsField
        End Get
        Set(ByVal value As IdCollection)
            Me.fi2objectlink_idsField = value
        End Set
    End Property
    Private fi2objectlink_idsField As IdCollection = New IdCollection()

    ''' <summary>
    ''' Each string becomes its own fi2objectlink_descr element, in list order; an empty list
    ''' writes none.
    ''' </summary>
    <Fi2Collection("", "descr")> _
    <XmlElement("fi2objectlink_descr", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Descriptions() As Collections.ObjectModel.Collection(Of String)
        Get
            Return Me.fi2objectlink_descrField
        End Get
        Set(ByVal value As Collections.ObjectModel.Collection(Of String))
            Me.fi2objectlink_descrField = value
        End Set
    End Property
    Private fi2objectlink_descrField As New Collections.ObjectModel.Collection(Of String)

    ''' <summary>
    ''' Link starts as Nothing, because no LinkTypeString is created by default.
    ''' </summary>
    <Fi2Element("link")> _
    <XmlElement("fi2objectlink_link", Form:=XmlSchemaForm.Unqualified)> _
    Public Property Link() As LinkTypeString
        Get
            Return Me.fi2objectlink_linkField
        End Get
        Set(ByVal value As LinkTypeString)
            Me.fi2objectlink_linkField = value
        End Set
    End Property
    Private fi2objectlink_linkField As LinkTypeString
#End Region
End Class

Public Class ObjectLinkCollection
    Inherits Fi2ObjectCollection(Of ObjectLink)

End Class

<Serializable(), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432"), Fi2Serializable("outcomemeasure"), System.ComponentModel.DesignerCategory("code")> _
Public Class OutcomeMeasure
    Inherits NamedAndDescribedStandardBase
End Class

Public Class OutcomeMeasureCollection
    Inherits Fi2ObjectCollection(Of OutcomeMeasure)

End Class
