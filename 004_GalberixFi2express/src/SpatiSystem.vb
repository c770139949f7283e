' Describes a spatial system record: a name, a list of full names, a description, addresses,
' areas, shapes and optional start and end dates. The constructor creates all four lists. Name,
' FullName and Description carry only a Fi2 mapping, while the later members also carry XmlElement
' names whose Order values 130 to 170 match their Fi2 numbers. RelationalItem accepts this type
' under two element names, fi2floor and fi2spatisystem.
Imports System.Xml.Serialization

<Fi2Serializable("spsys")> _
Partial Public Class SpatiSystem
    Inherits StandardBase

    ''' <summary>
    ''' A LangString list holding the full name, created empty in the constructor.
    ''' </summary>
    Private fi2spsys_fullnameField As LangStringCollection
    Private fi2spsys_descrField As String
    Private fi2spsys_addressField As AddressCollection
    Private fi2spsys_areaField As AreaCollection
    Private fi2spsys_shapeField As ShapeCollection
    Private fi2spsys_startdateField As Date?
    Private fi2spsys_enddateField As Date?
    ''' <summary>
    ''' Backing fields for Name and Description. They are named differently from the fi2spsys
    ''' fields but work the same way.
    ''' </summary>
    Private mName As String
    Private mDescription As String

    Public Sub New()
        fi2spsys_fullnameField = New LangStringCollection
        fi2spsys_addressField = New AddressCollection
        fi2spsys_areaField = New AreaCollection
        fi2spsys_shapeField = New ShapeCollection

    End Sub

    ''' <summary>
    ''' Name, FullName and Description are numbered 80, 85 and 90, below the 130 where the
    ''' XML-mapped members begin.
    ''' </summary>
    <Fi2Element("name", 80)> _
    Public Property Name As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    <Fi2Collection("", "fullname", 85)> _
    Public Property [FullName] As LangStringCollection
        Get
            Return fi2spsys_fullnameField
        End Get
        Set(ByVal value As LangStringCollection)
            fi2spsys_fullnameField = value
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

    ''' <summary>
    ''' Each address is written as its own repeated fi2spsys_address element.
    ''' </summary>
    <XmlElement("fi2spsys_address", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=130)> _
    <Fi2Collection("", "address", 130)> _
    Public Property Addresses As AddressCollection
        Get
            Return fi2spsys_addressField
        End Get
        Set(ByVal value As AddressCollection)
            fi2spsys_addressField = value
        End Set
    End Property

    <XmlElement("fi2spsys_area", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=140)> _
   <Fi2Collection("", "area", 140)> _
    Public Property Areas As AreaCollection
        Get
            Return fi2spsys_areaField
        End Get
        Set(ByVal value As AreaCollection)
            fi2spsys_areaField = value
        End Set
    End Property

    <XmlElement("fi2spsys_shape", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=150)> _
    <Fi2Collection("", "shape", 150)> _
    Public Property Shapes As ShapeCollection
        Get
            Return fi2spsys_shapeField
        End Get
        Set(ByVal value As ShapeCollection)
            fi2spsys_shapeField = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so an unknown start date stays Nothing. DataType "date" drops any time of day
    ''' in the XML.
    ''' </summary>
    <XmlElement("fi2spsys_startdate", Form:=Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date", Order:=160)> _
    <Fi2Element("startdate", 160)> _
    Public Property StartDate As Date?
        Get
            Return fi2spsys_startdateField
        End Get
        Set(ByVal value As Date?)
            fi2spsys_startdateField = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing checks that the end date falls on or after the start date; both setters store
    ''' any value.
    ''' </summary>
    <XmlElement("fi2spsys_enddate", Form:=Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date", Order:=170)> _
    <Fi2Element("enddate", 170)> _
    Public Property EndDate As Date?
        Get
            Return fi2spsys_enddateField
        End Get
        Set(ByVal value As Date?)
            fi2spsys_enddateField = value
        End Set
    End Property


End Class

Public Class SpatiSystemCollection
    Inherits Fi2ObjectCollection(Of SpatiSystem)
End Class
