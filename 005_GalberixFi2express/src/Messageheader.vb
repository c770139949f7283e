Imports System.Xml.Serialization
''' <summary>
''' Header of every message. Its version is fixed and Confirmation is written only once it is
''' set.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
 System.SerializableAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class Messageheader

    Private fi2senderField As New Sender

    ''' <summary>
    ''' The only accepted version, compared in the Version setter.
    ''' </summary>
    Private fi2versionField As String = "1.3"

    ''' <summary>
    ''' Empty strings rather than Nothing, so these elements are written empty instead of
    ''' omitted.
    ''' </summary>
    Private fi2messageversionField As String = ""

    Private fi2messageidField As String = ""

    ''' <summary>
    ''' A Date has no Specified flag, so it is always written, as DateTime.MinValue if never
    ''' set.
    ''' </summary>
    Private fi2messagedateField As Date

    Private fi2sessionidentityField As String = ""

    Private fi2messagecountField As Integer

    Private fi2messagetaskField As New MessageTask

    Private fi2confirmationField As Boolean

    Private fi2confirmationFieldSpecified As Boolean

    Private userdataField As Object

    Private mName As String

    <System.Xml.Serialization.XmlElementAttribute("fi2sender")>
    Public Property Sender() As Sender
        Get
            Return Me.fi2senderField
        End Get
        Set(value As Sender)
            Me.fi2senderField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2version")>
    Public Property Version() As String
        Get
            Return Me.fi2versionField
        End Get
        Set(value As String)
            ' Any other fi2version throws during deserialization and aborts the whole load.
            ' Setting "1.3" changes nothing.
            If value <> fi2versionField Then
                Throw New Exception("Only 1.3 messages are supported")
            End If
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2messageversion")>
    Public Property Messageversion() As String
        Get
            Return Me.fi2messageversionField
        End Get
        Set(value As String)
            Me.fi2messageversionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2messageid")>
    Public Property Messageid() As String
        Get
            Return Me.fi2messageidField
        End Get
        Set(value As String)
            Me.fi2messageidField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2messagedate")>
    Public Property Messagedate() As Date
        Get
            Return Me.fi2messagedateField
        End Get
        Set(value As Date)
            Me.fi2messagedateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2sessionidentity")>
    Public Property Sessionidentity() As String
        Get
            Return Me.fi2sessionidentityField
        End Get
        Set(value As String)
            Me.fi2sessionidentityField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2messagecount")>
    Public Property Messagecount() As Integer
        Get
            Return Me.fi2messagecountField
        End Get
        Set(value As Integer)
            Me.fi2messagecountField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2messagetask")>
    Public Property Messagetask() As MessageTask
        Get
            Return Me.fi2messagetaskField
        End Get
        Set(value As MessageTask)
            Me.fi2messagetaskField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2confirmation")>
    Public Property Confirmation() As Boolean
        Get
            Return Me.fi2confirmationField
        End Get
        Set(value As Boolean)
            Me.fi2confirmationField = value
            ' Any assigned value, even False, marks it specified so the element is written.
            Me.ConfirmationSpecified = True
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer finds this flag by name. While it is False, fi2confirmation is left out.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property ConfirmationSpecified() As Boolean
        Get
            Return Me.fi2confirmationFieldSpecified
        End Get
        Set(value As Boolean)
            Me.fi2confirmationFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object, so only types the serializer knows can be assigned. Others make Save
    ''' throw.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("userdata")>
    Public Property Userdata() As Object
        Get
            Return Me.userdataField
        End Get
        Set(value As Object)
            Me.userdataField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as a "name" attribute on the header element.
    ''' </summary>
    <XmlAttribute("name")>
    Public Property Name As String
        Get
            Return mName
        End Get
        Set(value As String)
            mName = value
        End Set
    End Property
End Class
