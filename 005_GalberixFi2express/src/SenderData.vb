Imports System.Xml.Serialization
''' <summary>
''' Only Usage is mapped. XmlSerializer reads and writes public members only, so private fields
''' are not serialized.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.SerializableAttribute(), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class SenderData

    Private any As Object

    Private usageField As String

    <System.Xml.Serialization.XmlAttributeAttribute("usage")> _
    Public Property Usage() As String
        Get
            Return Me.usageField
        End Get
        Set(value As String)
            Me.usageField = value
        End Set
    End Property
End Class
