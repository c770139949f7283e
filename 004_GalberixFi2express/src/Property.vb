' Describes a real estate property, on top of StandardBase: language-tagged names, a description,
' administrative location strings, a function string, a VAT share, and collections of areas,
' addresses and shapes. Most properties pair an XmlElement that has an Order from 85 to 210 with
' an Fi2 tag. Wherever an Fi2 tag is given a number and an Order is also set, the two numbers are
' equal. Names and Description carry only Fi2 tags and are backed by m-prefixed fields. Every
' collection is created with the object.

''' <summary>
''' The class name is bracketed because Property is a VB keyword, and every reference to the type,
''' including PropertyCollection, must use the same brackets.
''' </summary>
<Serializable(),
Fi2Serializable("prop"), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class [Property]
    Inherits Galberix.Fi2express.StandardBase

    ''' <summary>
    ''' fi2prop_name2Field and mNames are two separate LangStringCollections, so changing one never
    ''' affects the other.
    ''' </summary>
    Private fi2prop_name2Field As LangStringCollection = New LangStringCollection

    Private fi2prop_countyField As String

    Private fi2prop_municipalField As String

    Private fi2prop_parishField As String

    Private fi2prop_regionField As String

    Private fi2prop_functionField As String

    ''' <summary>
    ''' VatShare stays Nothing until it is set, which keeps "no VAT share given" distinct from 0.
    ''' The setter accepts any Double, including negative values or NaN, because no range is
    ''' enforced.
    ''' </summary>
    Private fi2prop_vatshareField As System.Nullable(Of Double)

    Private fi2prop_areaField As AreaCollection = New AreaCollection

    Private fi2prop_addressField As AddressCollection = New AddressCollection

    Private fi2prop_shapeField As ShapeCollection = New ShapeCollection

    ''' <summary>
    ''' Backs Names, which has only an Fi2Collection tag at position 80 and no XmlElementAttribute,
    ''' unlike the fi2prop_ members around it.
    ''' </summary>
    Private mNames As LangStringCollection = New LangStringCollection

    ''' <summary>
    ''' Description is a single LangString here, whereas the descriptions on Process,
    ''' PropertyContract and PurchContract are plain Strings.
    ''' </summary>
    Private mDescription As LangString

    <Fi2Collection("", "name", 80)> _
    Public Property Names() As LangStringCollection
        Get
            Return mNames
        End Get
        Set(ByVal value As LangStringCollection)
            mNames = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2prop_name2", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=85), _
     Fi2Collection("", "name2", 85)> _
    Public Property Names2() As LangStringCollection
        Get
            Return Me.fi2prop_name2Field
        End Get
        Set(ByVal value As LangStringCollection)
            Me.fi2prop_name2Field = value
        End Set
    End Property

    <Fi2Element("descr", 90)> _
    Public Property Description() As LangString
        Get
            Return mDescription
        End Get
        Set(ByVal value As LangString)
            mDescription = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2prop_county", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=130), _
    Fi2Element("county", 130)> _
    Public Property County() As String
        Get
            Return Me.fi2prop_countyField
        End Get
        Set(ByVal value As String)
            Me.fi2prop_countyField = value
        End Set
    End Property

    <Fi2Element("municipal", 140), _
     System.Xml.Serialization.XmlElementAttribute("fi2prop_municipal", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=140)> _
    Public Property Municipality() As String
        Get
            Return Me.fi2prop_municipalField
        End Get
        Set(ByVal value As String)
            Me.fi2prop_municipalField = value
        End Set
    End Property

    <Fi2Element("parish", 150), _
     System.Xml.Serialization.XmlElementAttribute("fi2prop_parish", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=150)> _
    Public Property Parish() As String
        Get
            Return Me.fi2prop_parishField
        End Get
        Set(ByVal value As String)
            Me.fi2prop_parishField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2prop_region", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=160), _
    Fi2Element("region")> _
    Public Property Region() As String
        Get
            Return Me.fi2prop_regionField
        End Get
        Set(ByVal value As String)
            Me.fi2prop_regionField = value
        End Set
    End Property

    ''' <summary>
    ''' [Function] is bracketed because Function is a VB keyword; its element name is still
    ''' fi2prop_function.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2prop_function", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=170), _
    Fi2Element("function")> _
    Public Property [Function]() As String
        Get
            Return Me.fi2prop_functionField
        End Get
        Set(ByVal value As String)
            Me.fi2prop_functionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2prop_vatshare", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=180), _
    Fi2Element("vatshare")> _
    Public Property VatShare() As System.Nullable(Of Double)
        Get
            Return Me.fi2prop_vatshareField
        End Get
        Set(ByVal value As System.Nullable(Of Double))
            Me.fi2prop_vatshareField = value
        End Set
    End Property

    ''' <summary>
    ''' Areas, Addresses and Shapes are written flat, as repeated fi2prop_area, fi2prop_address and
    ''' fi2prop_shape elements. Orders 190, 200 and 210 place them in that sequence after the scalar
    ''' members.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2prop_area", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=190), _
     Fi2Collection("", "area")> _
    Public Property Areas() As AreaCollection
        Get
            Return Me.fi2prop_areaField
        End Get
        Set(ByVal value As AreaCollection)
            Me.fi2prop_areaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2prop_address", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=200), _
     Fi2Collection("", "address")> _
    Public Property Addresses() As AddressCollection
        Get
            Return Me.fi2prop_addressField
        End Get
        Set(ByVal value As AddressCollection)
            Me.fi2prop_addressField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("fi2prop_shape", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=210), _
     Fi2Collection("", "shape")> _
    Public Property Shapes() As ShapeCollection
        Get
            Return Me.fi2prop_shapeField
        End Get
        Set(ByVal value As ShapeCollection)
            Me.fi2prop_shapeField = value
        End Set
    End Property
End Class

''' <summary>
''' The generic argument keeps the brackets because [Property] names the class here, not the
''' keyword.
''' </summary>
Public Class PropertyCollection
    Inherits Fi2ObjectCollection(Of [Property])

End Class
