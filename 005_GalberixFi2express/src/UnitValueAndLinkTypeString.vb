Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Imports System.IO.Path
Imports System.Xml
Imports System.Xml.Schema

''' <summary>
''' A number with an optional unit. Unit is written as the "unit" attribute and Value as the
''' element text.
''' </summary>
Public Class UnitValue
    Inherits ObjectBase

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The Decimal argument is converted to Double when stored, and Value reads and writes that
    ''' Double.
    ''' </summary>
    Public Sub New(ByVal value As Decimal, Optional ByVal unit As String = Nothing)
        mValue = value
        mUnit = unit
    End Sub

    Private mValue As Double
    Private mUnit As String

    <Fi2Attribute("unit")> _
    Public Property Unit As String
        Get
            Return mUnit
        End Get
        Set(ByVal value As String)
            mUnit = value
        End Set
    End Property

    <Fi2Text()> _
    Public Property Value As Double
        Get
            Return mValue
        End Get
        Set(ByVal value As Double)
            mValue = value
        End Set
    End Property
End Class

''' <summary>
''' Each property carries both XmlSerializer and Fi2 attributes, so renaming one name means
''' renaming the other to keep both outputs alike.
''' </summary>
Public Class LinkTypeString
    Inherits ObjectBase
    Private mValue As String
    Private mLinkType As String

    <Xml.Serialization.XmlAttribute("linktype"), Fi2Attribute("linktype")> _
    Public Property LinkType As String
        Get
            Return mLinkType
        End Get
        Set(ByVal value As String)
            mLinkType = value
        End Set
    End Property

    <Xml.Serialization.XmlText(), Fi2Text()> _
    Public Property Value As String
        Get
            Return mValue
        End Get
        Set(ByVal value As String)
            mValue = value
        End Set
    End Property

End Class
