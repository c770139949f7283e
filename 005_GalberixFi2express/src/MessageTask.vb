Imports System.Xml.Serialization
''' <summary>
''' Verb and noun start as [Class] objects with empty text, so both elements are written even
''' when never set.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class MessageTask

    Private fi2verbField As New [Class]("", Nothing, Nothing)

    Private fi2nounField As New [Class]("", Nothing, Nothing)

    <System.Xml.Serialization.XmlElementAttribute("fi2verb")>
    Public Property Verb() As [Class]
        Get
            Return Me.fi2verbField
        End Get
        Set(value As [Class])
            Me.fi2verbField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2noun")>
    Public Property Noun() As [Class]
        Get
            Return Me.fi2nounField
        End Get
        Set(value As [Class])
            Me.fi2nounField = value
        End Set
    End Property
End Class
