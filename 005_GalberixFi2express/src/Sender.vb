Imports System.Xml.Serialization
''' <summary>
''' Collections are created up front so callers can add to them without null checks.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class Sender

    Private fi2referenceField As ValueCollection = New ValueCollection()

    ''' <summary>
    ''' Stays Nothing until set, and fi2authid is omitted while it is Nothing.
    ''' </summary>
    Private fi2authidField As CryptString

    Private fi2useridentityField As UseridentityCollection = New UseridentityCollection()

    Private fi2systemidentityField As String = ""

    Private fi2senderdataField As SenderDataCollection = New SenderDataCollection()

    Private mDefaultReference As Value

    Public Sub New()
        MyBase.New
        ' Starts with one empty reference, so a new Sender writes an fi2reference unless that
        ' entry is removed or replaced; it gives way as soon as other references are added or
        ' read, so a loaded Sender holds just the references of its file.
        mDefaultReference = Me.fi2referenceField.Add("", "", Nothing, Nothing, Nothing)
    End Sub

    Public Overridable Sub WriteXml(ByVal writer As System.Xml.XmlWriter)
    End Sub

    ''' <summary>
    ''' Each item is written as its own fi2reference element, with no wrapper element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2reference")> _
    Public Property References As ValueCollection
        Get
            If Me.fi2referenceField.Count > 1 AndAlso Me.fi2referenceField.Contains(mDefaultReference) Then
                Me.fi2referenceField.Remove(mDefaultReference)
            End If
            Return Me.fi2referenceField
        End Get
        Set(value As ValueCollection)
            Me.fi2referenceField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2authid")>
    Public Property Authid() As CryptString
        Get
            Return Me.fi2authidField
        End Get
        Set(value As CryptString)
            Me.fi2authidField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2useridentity")>
    Public Property UserIdentities As UseridentityCollection
        Get
            Return Me.fi2useridentityField
        End Get
        Set(value As UseridentityCollection)
            Me.fi2useridentityField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2systemidentity")>
    Public Property SystemIdentity() As String
        Get
            Return Me.fi2systemidentityField
        End Get
        Set(value As String)
            Me.fi2systemidentityField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2senderdata")>
    Public Property Senderdata As SenderDataCollection
        Get
            Return Me.fi2senderdataField
        End Get
        Set(value As SenderDataCollection)
            Me.fi2senderdataField = value
        End Set
    End Property
End Class
