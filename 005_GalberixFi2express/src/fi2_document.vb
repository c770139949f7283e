Imports System.Xml.Serialization
Imports System.Collections.ObjectModel

<Fi2Serializable("document")> _
Public Class Document
    Inherits ObjectBase

    Private fi2document_classField As New ClassCollection

    Private fi2document_idsField As New IdCollection

    ''' <summary>
    ''' Descriptions are plain strings, not Descr objects.
    ''' </summary>
    Private fi2document_descrField As New Collection(Of String)

    Private fi2document_linkField As DocumentLink

    ''' <summary>
    ''' New documents default to the link choice.
    ''' </summary>
    Private fi2document_documenttype As DocumentChoiceType = DocumentChoiceType.fi2document_link

    Private fi2document_documentvalue As Object

    <Xml.Serialization.XmlElementAttribute("fi2document_class", Form:=Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "class", 100)> _
    Public Property Classes() As ClassCollection
        Get
            Return Me.fi2document_classField
        End Get
        Set(ByVal value As ClassCollection)
            Me.fi2document_classField = value
        End Set
    End Property

    <Xml.Serialization.XmlArrayAttribute("fi2document_ids", Form:=Xml.Schema.XmlSchemaForm.Unqualified), Xml.Serialization.XmlArrayItemAttribute("fi2_id", Form:=Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    <Fi2Collection("ids", "fi2_id")> _
    Public Property Ids() As IdCollection
        Get
            Return Me.fi2document_idsField
        End Get
        Set(ByVal value As IdCollection)
            Me.fi2document_idsField = value
        End Set
    End Property

    <Xml.Serialization.XmlElementAttribute("fi2document_descr", Form:=Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "descr")> _
    Public Property Descriptions() As Collection(Of String)
        Get
            Return Me.fi2document_descrField
        End Get
        Set(ByVal value As Collection(Of String))
            Me.fi2document_descrField = value
        End Set
    End Property

    ''' <summary>
    ''' For the document choice a non-String value reads back as Nothing, though it stays
    ''' stored; the link choice returns its value as stored, a String or a DocumentLink. Setting
    ''' the value does not change DocumentType.
    ''' </summary>
    <Fi2Choice("", 111, "DocumentType", Nothing)> _
    Public Property DocumentValue() As Object
        Get
            Select Case Me.fi2document_documenttype
                Case DocumentChoiceType.fi2document_document
                    Return TryCast(Me.fi2document_documentvalue, String)
                Case DocumentChoiceType.fi2document_link
                    Return Me.fi2document_documentvalue
                Case Else
                    Return Me.fi2document_documentvalue
            End Select
        End Get
        Set(ByVal value As Object)
            Me.fi2document_documentvalue = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer does not write the choice, only the value.
    ''' </summary>
    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property DocumentType() As DocumentChoiceType
        Get
            Return Me.fi2document_documenttype
        End Get
        Set(ByVal value As DocumentChoiceType)
            Me.fi2document_documenttype = value
        End Set
    End Property

End Class

Public Class DocumentCollection
    Inherits Fi2ObjectCollection(Of Document)

End Class
