Imports System.CodeDom.Compiler, System.SerializableAttribute, System.ComponentModel.DesignerCategoryAttribute, System.Xml.Serialization.XmlTypeAttribute
Imports System.Xml.Serialization

''' <summary>
''' Text is written as element content. CryptId becomes the fi2cryptid attribute and is omitted
''' while it is Nothing.
''' </summary>
Public Class CryptString
    Private mText As String
    Private mCryptId As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets only the text, and CryptId stays Nothing.
    ''' </summary>
    Public Sub New(ByVal text As String)
        Me.New(Nothing, text)
    End Sub

    Public Sub New(ByVal cryptId As String, ByVal text As String)
        Me.CryptId = cryptId
        Me.Text = text
    End Sub

    <XmlText()> _
    Public Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = value
        End Set
    End Property

    <XmlAttribute("fi2cryptid")> _
    Public Property CryptId() As String
        Get
            Return mCryptId
        End Get
        Set(ByVal value As String)
            mCryptId = value
        End Set
    End Property
End Class
