Imports System.Xml.Serialization

''' <summary>
''' Measured content with optional unit and valuetype attributes; Content is the element text.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
 System.SerializableAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class ValueValue
    Inherits ObjectBase
    Implements ICloneable

    Private unitField As String

    Private valuetypeField As String

    Private mContent As Object

    <System.Xml.Serialization.XmlAttributeAttribute("unit")> _
    <Fi2Attribute("unit")> _
    Public Property Unit() As String
        Get
            Return Me.unitField
        End Get
        Set(ByVal Value As String)
            Me.unitField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute("valuetype")> _
    <Fi2Attribute("valuetype")> _
    Public Property Valuetype() As String
        Get
            Return Me.valuetypeField
        End Get
        Set(ByVal Value As String)
            Me.valuetypeField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlTextAttribute()> _
   <Fi2Text()> _
    Public Property Content() As Object
        Get
            Return Me.mContent
        End Get
        Set(ByVal Value As Object)
            Me.mContent = Value
        End Set
    End Property

#Region "  ICloneable Members "

    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' Built fresh rather than by MemberwiseClone; unit and valuetype are strings and are
        ' copied as they are.
        Dim v As New ValueValue
        v.Unit = Unit
        v.Valuetype = Valuetype
        Try
            ' Late-bound call. If Content is Nothing or has no Clone member, such as a boxed
            ' number or date, the copy shares the same Content.
            v.Content = Content.clone
        Catch ex As Exception
            v.Content = Content

        End Try
        Return v
    End Function

#End Region

End Class
