Imports System.Xml.Serialization
''' <summary>
''' One fi2useridentity entry. Both credentials are CryptString so each can carry its own
''' fi2cryptid. Members left Nothing are omitted on save, and systemid is an attribute.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.SerializableAttribute(), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class UserIdentity
    Private fi2useridField As CryptString

    Private fi2userpswField As CryptString

    Private systemidField As String

    <System.Xml.Serialization.XmlElementAttribute("fi2userid")> _
    Public Property UserId() As CryptString
        Get
            Return Me.fi2useridField
        End Get
        Set(value As CryptString)
            Me.fi2useridField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2userpsw")> _
    Public Property UserPsw() As CryptString
        Get
            Return Me.fi2userpswField
        End Get
        Set(value As CryptString)
            Me.fi2userpswField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute("systemid")> _
    Public Property SystemId() As String
        Get
            Return Me.systemidField
        End Get
        Set(value As String)
            Me.systemidField = value
        End Set
    End Property

End Class
