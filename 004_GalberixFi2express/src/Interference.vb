' Interference is an ObjectBase that carries a list of vertices, written as repeated fi2vertex
' elements with no wrapper. The list starts empty. Every other non-collection class here has a
' Fi2Serializable attribute, but this one does not.
#Region "Imports"

Imports System.ComponentModel
Imports System.Xml.Schema
Imports System.Xml.Serialization

#End Region

<Serializable(), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432"), System.ComponentModel.DesignerCategory("code")> _
Public Class Interference
    Inherits ObjectBase

#Region "Properties"
    ''' <summary>
    ''' Here Fi2Collection's item name repeats the full fi2vertex element name, whereas other
    ''' classes pass a short name without the fi2 prefix.
    ''' </summary>
    <XmlElement("fi2vertex", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "fi2vertex", 100)> _
    Public Property Vertices() As VertexCollection
        Get
            Return Me.fi2vertexField
        End Get
        Set(ByVal value As VertexCollection)
            Me.fi2vertexField = value
        End Set
    End Property
    Private fi2vertexField As VertexCollection = New VertexCollection()
#End Region

End Class
