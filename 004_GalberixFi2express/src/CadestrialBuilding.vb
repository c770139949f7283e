' Holds the data of a building on a cadastral property as one record that two serializers can read
' and write. XmlSerializer uses the XmlElementAttribute on each property, and the library's own
' Fi2 mapping uses Fi2Element and Fi2Collection. The XmlSerializer names all carry the
' fi2cadestrialbuild_ prefix, while the Fi2 tags are the bare suffixes. The Order values rise in
' steps of ten, so elements are written in a fixed sequence. CadestrialBuildingCollection gives
' lists of these records the shared Fi2ObjectCollection behavior.
Imports System.ComponentModel
Imports System.Xml.Serialization
''' <summary>
''' Fastighetsbyggnad
''' </summary>
<Fi2Serializable("cadestrialbuild")> _
<Serializable()> _
<DesignerCategoryAttribute("code")> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
Public Class CadestrialBuilding : Inherits StandardBase


    ''' <summary>
    ''' Created with the object, so a new instance starts with an empty list rather than
    ''' Nothing. Because XmlElementAttribute sits on a collection, each address is written as
    ''' its own repeated element with no wrapper.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_address", Order:=100, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "address", 100)> _
    Public Property Addresses() As AddressCollection = New AddressCollection


    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_number", Order:=110, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("number")> _
    Public Property Number() As String


    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_use", Order:=120, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("use")> _
    Public Property Use() As String

    ''' <summary>
    ''' The coordinates and the year fields below are kept as plain text, so nothing here parses
    ''' or range-checks them.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_xcoord", Order:=130, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("xcoord")> _
    Public Property XCoord() As String

    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_ycoord", Order:=140, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("ycoord")> _
    Public Property YCoord() As String

    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_constryear", Order:=150, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("constryear")> _
    Public Property ConstrYear() As String

    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_reconstryear", Order:=160, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("reconstryear")> _
    Public Property ReconstrYear() As String

    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_valueyear", Order:=170, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("valueyear")> _
    Public Property ValueYear() As String

    ''' <summary>
    ''' Areas gives Fi2Collection no third argument, unlike Addresses, which passes 100.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuild_area", Order:=180, Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "area")> _
    Public Property Areas() As AreaCollection = New AreaCollection

End Class
Public Class CadestrialBuildingCollection : Inherits Fi2ObjectCollection(Of CadestrialBuilding)
End Class
