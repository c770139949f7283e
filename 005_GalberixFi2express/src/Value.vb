Imports System.Xml.Serialization

''' <summary>
''' A coded value with optional scheme, measured content and measurement details; Clone gives a copy
''' whose Scheme and content can be edited without touching the source.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.SerializableAttribute(), _
Fi2Serializable("value"), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class Value
    Inherits ObjectBase
    Implements ICloneable

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal code As String)
        ' Content stays Nothing and no Scheme is created.
        Me.New(code, Nothing)
    End Sub

    Public Sub New(ByVal code As String, ByVal value As String, _
     Optional ByVal schemeId As String = Nothing, Optional ByVal schemeName As String = Nothing, _
     Optional ByVal schemeUrl As String = Nothing)
        MyBase.New()
        Me.fi2value_codeField = code
        ' The field initializer runs right after MyBase.New, so the ValueValue already exists
        ' here.
        Me.fi2value_valueField.Content = value
        ' A Scheme is made when any one scheme argument is non-Nothing; an empty string counts as
        ' given. For example schemeName:="X" alone gives a Scheme with Id Nothing and Name "X".
        If (Not (schemeId Is Nothing)) Or _
            (Not (schemeName Is Nothing)) Or _
            (Not (schemeUrl Is Nothing)) Then
            fi2value_schemeField = New Scheme(schemeId, schemeName, schemeUrl)
        End If

    End Sub

    Private fi2value_codeField As String

    Private fi2value_schemeField As Scheme

    Private fi2value_valueField As New ValueValue

    Private fi2value_measuredbyField As String

    Private fi2value_measureddateField As Nullable(Of Date)

    Private fi2value_measuretypeField As String

    <System.Xml.Serialization.XmlElementAttribute("fi2value_code", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
    Fi2Element("code", 100)> _
    Public Property Code() As String
        Get
            Return Me.fi2value_codeField
        End Get
        Set(ByVal value As String)
            Me.fi2value_codeField = value
        End Set
    End Property

    <Fi2Element("scheme")> _
   <System.Xml.Serialization.XmlElementAttribute("fi2value_scheme", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Scheme() As Scheme
        Get
            Return Me.fi2value_schemeField
        End Get
        Set(ByVal value As Scheme)
            Me.fi2value_schemeField = value
        End Set
    End Property


    <System.Xml.Serialization.XmlElementAttribute("fi2value_value",
     Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), Fi2Element("value")> _
    Public Property ValueValue() As ValueValue
        Get
            Return Me.fi2value_valueField
        End Get
        Set(ByVal value As ValueValue)
            Me.fi2value_valueField = value
        End Set
    End Property

    <Fi2Element("measuredby")> _
   <System.Xml.Serialization.XmlElementAttribute("fi2value_measuredby", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property MeasuredBy() As String
        Get
            Return Me.fi2value_measuredbyField
        End Get
        Set(ByVal value As String)
            Me.fi2value_measuredbyField = value
        End Set
    End Property

    <Fi2Element("measureddate")> _
   <System.Xml.Serialization.XmlElementAttribute("fi2value_measureddate", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
    Public Property MeasuredDate() As Nullable(Of Date)
        Get
            Return Me.fi2value_measureddateField
        End Get
        Set(ByVal value As Nullable(Of Date))
            Me.fi2value_measureddateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2value_measuretype", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("measuretype")> _
    Public Property MeasureType() As String
        Get
            Return Me.fi2value_measuretypeField
        End Get
        Set(ByVal value As String)
            Me.fi2value_measuretypeField = value
        End Set
    End Property

#Region "  ICloneable Members "

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim v As Value = CType(MemberwiseClone(), Value)
        ' Need copies of sub-objects, otherwise applying this to a newly created version
        ' of the object will affect source
        If Me.Scheme IsNot Nothing Then
            v.Scheme = DirectCast(Me.Scheme.Clone(), Scheme)
        End If
        ' ValueValue must not be Nothing here; it starts as a new ValueValue, but setting it to Nothing
        ' makes Clone throw.
        v.ValueValue = DirectCast(ValueValue.Clone(), ValueValue)
        Return v
    End Function

#End Region

End Class
