''' <summary>
''' Maps to the same "value" element as Value, but its payload is a choice: one ValueValue or a
''' collection of field values, held in Item and tagged by ItemElementName.
''' </summary>
<Fi2Serializable("value")> _
Public Class ComplexValue
    Inherits ObjectBase


    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal code As String)
        Me.New(code, Nothing)
    End Sub

    Public Sub New(ByVal code As String, ByVal value As String, _
    Optional ByVal schemeId As String = Nothing, _
    Optional ByVal schemeName As String = Nothing, _
    Optional ByVal schemeUrl As String = Nothing)
        MyBase.New()
        Me.fi2value_codeField = code
        Me.fi2value_valueField.Content = value
        ' ItemElementName defaults to fi2value_value, so this content is what Value returns. With
        ' the parameterless constructor Item stays Nothing and Value returns Nothing.
        Me.Item = Me.fi2value_valueField
        If (Not (schemeId Is Nothing)) Or _
                   (Not (schemeName Is Nothing)) Or _
                   (Not (schemeUrl Is Nothing)) Then
            Me.fi2value_schemeField = New Scheme(schemeId, schemeName, schemeUrl)
        End If

    End Sub
    Private fi2value_codeField As String

    Private fi2value_schemeField As Scheme

    Private itemField As Object

    Private itemElementNameField As ComplexValueChoiceType



    Private fi2value_valueField As New ValueValue

    Private fi2value_valueCollection As ValueCollection

    Private fi2value_measuredbyField As String

    Private fi2value_measureddateField As Nullable(Of Date)

    Private fi2value_measuretypeField As String

    <Fi2Element("code")> _
    <System.Xml.Serialization.XmlElementAttribute("fi2value_code", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Code() As String
        Get
            Return Me.fi2value_codeField
        End Get
        Set(ByVal value As String)
            Me.fi2value_codeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2value_scheme", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("scheme")> _
    Public Property Scheme() As Scheme
        Get
            Return Me.fi2value_schemeField
        End Get
        Set(ByVal Value As Scheme)
            Me.fi2value_schemeField = Value
        End Set
    End Property


    ''' <summary>
    ''' Must hold the type ItemElementName names; otherwise the typed getters throw an invalid cast.
    ''' </summary>
    Public Property Item() As Object
        Get
            Return Me.itemField
        End Get
        Set(ByVal Value As Object)
            Me.itemField = Value
        End Set
    End Property

    <Fi2Element("value")> _
      Public Property Value() As ValueValue
        Get
            If Me.ItemElementName = ComplexValueChoiceType.fi2value_value Then
                Return CType(Me.Item, ValueValue)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As ValueValue)
            ' Setting Value switches the choice and replaces whatever Item held, including a
            ' field-values collection.
            Me.fi2value_valueField = value
            Me.Item = Me.fi2value_valueField
            Me.ItemElementName = ComplexValueChoiceType.fi2value_value
        End Set
    End Property

    <Fi2Collection("", "fieldvalues", 100)> _
         Public Property FieldValues() As ValueCollection
        Get
            ' On the field-values choice an empty collection is created on first read and kept in
            ' Item, so callers can add to it straight away.
            If Me.ItemElementName = ComplexValueChoiceType.fi2value_fieldvalues Then
                If Me.Item Is Nothing Then
                    Me.Item = New ValueCollection
                Else
                    Return CType(Me.Item, ValueCollection)
                End If
                Return CType(Me.Item, ValueCollection)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As ValueCollection)
            Me.fi2value_valueCollection = value
            Me.Item = Me.fi2value_valueCollection
            Me.ItemElementName = ComplexValueChoiceType.fi2value_fieldvalues
        End Set
    End Property

    ''' <summary>
    ''' Clears Item; afterwards Value returns Nothing, while FieldValues hands out a new empty
    ''' collection.
    ''' </summary>
    Sub ChangeValueType(ByVal choiceType As ComplexValueChoiceType)
        Me.ItemElementName = choiceType
        Me.Item = Nothing
    End Sub

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
      Public Property ItemElementName() As ComplexValueChoiceType
        Get
            Return Me.itemElementNameField
        End Get
        Set(ByVal Value As ComplexValueChoiceType)
            Me.itemElementNameField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
      Public ReadOnly Property ItemElementType() As System.Type
        Get
            ' Any value outside the two enum members gives Nothing.
            Select Case Me.ItemElementName
                Case ComplexValueChoiceType.fi2value_value
                    Return GetType(ValueValue)
                Case ComplexValueChoiceType.fi2value_fieldvalues
                    Return GetType(ValueCollection)
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2value_measuredby", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("measuredby")> _
    Public Property MeasuredBy() As String
        Get
            Return Me.fi2value_measuredbyField
        End Get
        Set(ByVal Value As String)
            Me.fi2value_measuredbyField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2value_measureddate",
     Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
    <Fi2Element("measureddate")> _
    Public Property MeasuredDate() As Nullable(Of Date)
        Get
            Return Me.fi2value_measureddateField
        End Get
        Set(ByVal Value As Nullable(Of Date))
            Me.fi2value_measureddateField = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2value_measuretype",
     Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("measuretype")> _
    Public Property MeasureType() As String
        Get
            Return Me.fi2value_measuretypeField
        End Get
        Set(ByVal Value As String)
            Me.fi2value_measuretypeField = Value
        End Set
    End Property


End Class

Public Class ComplexValueCollection
    Inherits System.Collections.Generic.List(Of ComplexValue)

    ''' <summary>
    ''' Builds the item through the ComplexValue constructor, so it starts on the single-value
    ''' choice.
    ''' </summary>
    Public Overloads Function Add(ByVal code As String, Optional ByVal value As String = Nothing, _
                            Optional ByVal schemeId As String = Nothing, _
                            Optional ByVal schemeName As String = Nothing, _
                            Optional ByVal schemeUrl As String = Nothing) As ComplexValue
        Dim v As New ComplexValue(code, value, schemeId, schemeName, schemeUrl)
        MyBase.Add(v)
        Return v
    End Function
End Class
