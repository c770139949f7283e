' Method records a method of work with a description, an estimated cost, a status class and a list
' of owners. ObjectOwner, defined alongside it, is one owner entry and carries a single Class.
' Each type has a typed collection. In Method, only Owners starts as an object; the other members
' start as Nothing.
#Region "Imports"

Imports System.ComponentModel
Imports System.Xml.Schema
Imports System.Xml.Serialization

#End Region

<Serializable(), System.ComponentModel.DesignerCategory("code"), Fi2Serializable("method"), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432")> _
Public Class Method
    Inherits NamedStandardBase

#Region "Properties"
    ''' <summary>
    ''' The Order values 100, 110, 120 and 130 make XmlSerializer emit workdescr, estcost,
    ''' status and owner in that sequence. Because some members here set Order, XmlSerializer
    ''' rejects the type if any other serialized member in it lacks one. A new property
    ''' therefore needs its own Order value.
    ''' </summary>
    <Fi2Element("workdescr", 100)> _
    <XmlElement("fi2method_workdescr", Form:=XmlSchemaForm.Unqualified, Order:=100)> _
    Public Property WorkDescription() As String
        Get
            Return Me.fi2method_workdescrField
        End Get
        Set(ByVal value As String)
            Me.fi2method_workdescrField = value
        End Set
    End Property
    Private fi2method_workdescrField As String

    ''' <summary>
    ''' EstCost starts as Nothing; the CurrencyValue is only held here, and no cost is computed.
    ''' </summary>
    <Fi2Element("estcost")> _
    <XmlElement("fi2method_estcost", Form:=XmlSchemaForm.Unqualified, Order:=110)> _
    Public Property EstCost() As CurrencyValue
        Get
            Return Me.fi2method_estcostField
        End Get
        Set(ByVal value As CurrencyValue)
            Me.fi2method_estcostField = value
        End Set
    End Property
    Private fi2method_estcostField As CurrencyValue

    <Fi2Element("status")> _
    <XmlElement("fi2method_status", Form:=XmlSchemaForm.Unqualified, Order:=120)> _
    Public Property Status() As [Class]
        Get
            Return Me.fi2method_statusField
        End Get
        Set(ByVal value As [Class])
            Me.fi2method_statusField = value
        End Set
    End Property
    Private fi2method_statusField As [Class]

    ''' <summary>
    ''' Each owner becomes a repeated fi2method_owner element, and the list is created together
    ''' with the Method.
    ''' </summary>
    <XmlElement("fi2method_owner", Form:=XmlSchemaForm.Unqualified, Order:=130)> _
    <Fi2Collection("", "owner")> _
    Public Property Owners() As ObjectOwnerCollection
        Get
            Return Me.fi2method_ownerField
        End Get
        Set(ByVal value As ObjectOwnerCollection)
            Me.fi2method_ownerField = value
        End Set
    End Property
    Private fi2method_ownerField As ObjectOwnerCollection = New ObjectOwnerCollection()

#End Region


End Class

Public Class MethodCollection
    Inherits Fi2ObjectCollection(Of Method)

End Class

<Serializable(), Fi2Serializable("objowner"), System.ComponentModel.DesignerCategory("code"), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432")> _
Public Class ObjectOwner
    Inherits ObjectBase

#Region "Properties"
    ''' <summary>
    ''' Class needs brackets because it is a reserved word. This property is ObjectOwner's only
    ''' member of its own.
    ''' </summary>
    <Fi2Element("class")> _
    <XmlElement("fi2objowner_class", Form:=XmlSchemaForm.Unqualified)> _
    Public Property [Class]() As [Class]
        Get
            Return Me.fi2objowner_classField
        End Get
        Set(ByVal value As [Class])
            Me.fi2objowner_classField = value
        End Set
    End Property
    Private fi2objowner_classField As [Class]
#End Region

End Class

Public Class ObjectOwnerCollection
    Inherits Fi2ObjectCollection(Of ObjectOwner)

End Class
