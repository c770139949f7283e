' Describes a built structure: a number, name and description, height, usage and function text,
' coordinates, construction, reconstruction and assessment years, and lists of areas, addresses
' and shapes. The constructor creates the three lists, and every other member stays Nothing until
' assigned. Coordinates and years are kept as strings, so the class stores whatever text it is
' given without parsing or range checks. Fi2 numbers run from 75 to 230 in declaration order and,
' from height onward, equal the XmlElement Order values.
Imports System.Xml.Serialization

<Fi2Serializable("struct")> _
Partial Public Class [Structure]
    Inherits StandardBase

    ''' <summary>
    ''' Number, Name and Description carry only a Fi2 mapping (75, 80, 90) and have no
    ''' XmlElement name.
    ''' </summary>
    Private fi2struct_numberField As String
    ''' <summary>
    ''' Height is a UnitValue that the constructor does not create, so it stays Nothing until
    ''' set.
    ''' </summary>
    Private fi2struct_heightField As UnitValue
    ''' <summary>
    ''' Usage and Function are plain strings, unlike Space, whose usage is a classification
    ''' object.
    ''' </summary>
    Private fi2struct_usageField As String
    Private fi2struct_functionField As String
    ''' <summary>
    ''' Coordinates are text, so a value such as "60.17" is stored and written exactly as given,
    ''' with no numeric conversion or axis check.
    ''' </summary>
    Private fi2struct_xcoordField As String
    Private fi2struct_ycoordField As String
    ''' <summary>
    ''' Years are text as well: "1987" and a non-numeric note are stored alike, and nothing
    ''' compares the reconstruction year with the construction year.
    ''' </summary>
    Private fi2struct_constryearField As String
    Private fi2struct_reconstryearField As String
    Private fi2struct_assessyearField As String
    Private fi2struct_areaField As AreaCollection
    Private fi2struct_addressField As AddressCollection
    Private fi2struct_shapeField As ShapeCollection
    Private mName As String
    Private mDescription As String

    ''' <summary>
    ''' The setters accept Nothing, so the empty lists created here last only until a caller
    ''' replaces them.
    ''' </summary>
    Public Sub New()
        fi2struct_areaField = New AreaCollection
        fi2struct_addressField = New AddressCollection
        fi2struct_shapeField = New ShapeCollection
    End Sub

    <Fi2Element("number", 75)> _
    Public Property Number As String
        Get
            Return fi2struct_numberField
        End Get
        Set(ByVal value As String)
            fi2struct_numberField = value
        End Set
    End Property
    <Fi2Element("name", 80)> _
    Public Property Name As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    <Fi2Element("descr", 90)> _
    Public Property Description As String
        Get
            Return mDescription
        End Get
        Set(ByVal value As String)
            mDescription = value
        End Set
    End Property

    <XmlElement("fi2struct_height", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=130)> _
    <Fi2Element("height", 130)> _
    Public Property Height As UnitValue
        Get
            Return fi2struct_heightField
        End Get
        Set(ByVal value As UnitValue)
            fi2struct_heightField = value
        End Set
    End Property

    <XmlElement("fi2struct_usage", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=140)> _
    <Fi2Element("usage", 140)> _
    Public Property Usage As String
        Get
            Return fi2struct_usageField
        End Get
        Set(ByVal value As String)
            fi2struct_usageField = value
        End Set
    End Property

    ''' <summary>
    ''' [Function] is bracketed because Function is a Visual Basic keyword; the XML element is
    ''' fi2struct_function.
    ''' </summary>
    <XmlElement("fi2struct_function", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=150)> _
    <Fi2Element("function", 150)> _
    Public Property [Function] As String
        Get
            Return fi2struct_functionField
        End Get
        Set(ByVal value As String)
            fi2struct_functionField = value
        End Set
    End Property

    ''' <summary>
    ''' Orders 160 and 170 keep X before Y in the written record.
    ''' </summary>
    <XmlElement("fi2struct_xcoord", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=160)> _
    <Fi2Element("xcoord", 160)> _
    Public Property XCoord As String
        Get
            Return fi2struct_xcoordField
        End Get
        Set(ByVal value As String)
            fi2struct_xcoordField = value
        End Set
    End Property

    <XmlElement("fi2struct_ycoord", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=170)> _
    <Fi2Element("ycoord", 170)> _
    Public Property YCoord As String
        Get
            Return fi2struct_ycoordField
        End Get
        Set(ByVal value As String)
            fi2struct_ycoordField = value
        End Set
    End Property

    <XmlElement("fi2struct_constryear", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=180)> _
    <Fi2Element("constryear", 180)> _
    Public Property ConstrYear As String
        Get
            Return fi2struct_constryearField
        End Get
        Set(ByVal value As String)
            fi2struct_constryearField = value
        End Set
    End Property

    <XmlElement("fi2struct_reconstryear", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=190)> _
    <Fi2Element("reconstryear", 190)> _
    Public Property ReconstrYear As String
        Get
            Return fi2struct_reconstryearField
        End Get
        Set(ByVal value As String)
            fi2struct_reconstryearField = value
        End Set
    End Property

    ''' <summary>
    ''' The assessment year, last at Order 200 among the single values, is free text like the
    ''' other years.
    ''' </summary>
    <XmlElement("fi2struct_assessyear", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=200)> _
    <Fi2Element("assessyear", 200)> _
    Public Property AssessYear As String
        Get
            Return fi2struct_assessyearField
        End Get
        Set(ByVal value As String)
            fi2struct_assessyearField = value
        End Set
    End Property

    ''' <summary>
    ''' Areas, addresses and shapes are written as repeated fi2struct_area, fi2struct_address
    ''' and fi2struct_shape elements, at Order 210, 220 and 230.
    ''' </summary>
    <XmlElement("fi2struct_area", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=210)> _
    <Fi2Collection("", "area", 210)> _
    Public Property Areas As AreaCollection
        Get
            Return fi2struct_areaField
        End Get
        Set(ByVal value As AreaCollection)
            fi2struct_areaField = value
        End Set
    End Property

    <XmlElement("fi2struct_address", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=220)> _
    <Fi2Collection("", "address", 220)> _
    Public Property Addresses As AddressCollection
        Get
            Return fi2struct_addressField
        End Get
        Set(ByVal value As AddressCollection)
            fi2struct_addressField = value
        End Set
    End Property

    <Fi2Collection("", "shape", 230)> _
    <XmlElement("fi2struct_shape", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=230)> _
    Public Property Shapes As ShapeCollection
        Get
            Return fi2struct_shapeField
        End Get
        Set(ByVal value As ShapeCollection)
            fi2struct_shapeField = value
        End Set
    End Property

End Class

Partial Public Class StructureCollection
    Inherits Fi2ObjectCollection(Of [Structure])
End Class
