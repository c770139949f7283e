<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.SerializableAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
Fi2Serializable("scheme")> _
Public Class Scheme
    Inherits ObjectBase
    Implements ICloneable

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Any of the three may be Nothing; the Value constructors rely on that when only some scheme
    ''' parts are given.
    ''' </summary>
    Public Sub New(ByVal id As String, Optional ByVal name As String = Nothing, Optional ByVal url As String = Nothing)
        Me.New()
        Me.fi2scheme_idField = id
        Me.fi2scheme_nameField = name
        Me.fi2scheme_urlField = url

    End Sub

    Private fi2scheme_idField As String

    Private fi2scheme_nameField As String

    Private fi2scheme_urlField As String

    ''' <summary>
    ''' The XmlSerializer name (fi2scheme_id) and the Fi2 name (id) differ; change both together.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2scheme_id", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
    Fi2Element("id")> _
    Public Property Id() As String
        Get
            Return Me.fi2scheme_idField
        End Get
        Set(ByVal value As String)
            Me.fi2scheme_idField = value
        End Set
    End Property

    <Fi2Element("name")> _
   <System.Xml.Serialization.XmlElementAttribute("fi2scheme_name", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Name() As String
        Get
            Return Me.fi2scheme_nameField
        End Get
        Set(ByVal value As String)
            Me.fi2scheme_nameField = value
        End Set
    End Property


    <System.Xml.Serialization.XmlElementAttribute("fi2scheme_url", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
     Fi2Element("url")> _
    Public Property Url() As String
        Get
            Return Me.fi2scheme_urlField
        End Get
        Set(ByVal value As String)
            Me.fi2scheme_urlField = value
        End Set
    End Property


#Region "  ICloneable Members "

    ''' <summary>
    ''' A shallow copy is enough for the fields declared here, since they are all immutable strings.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

#End Region

End Class

Public Class SchemeCollection
    Inherits Fi2ObjectCollection(Of Scheme)

End Class
