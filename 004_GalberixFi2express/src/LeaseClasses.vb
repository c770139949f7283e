' LeaseContract records a lease. It holds descriptions, the actors involved, a set of lifecycle
' dates, classification values for notice status and termination reason, a notice time and debit
' groups. The three lists start empty, while the classification values and the nullable dates
' start as Nothing, meaning no value is recorded. InitialDate is the only plain Date, so it always
' holds a value, which is Date's default until it is set.
#Region "Imports"

Imports System.ComponentModel
Imports System.Xml.Schema
Imports System.Xml.Serialization

#End Region

<Serializable(), System.ComponentModel.DesignerCategory("code"), Fi2Serializable("lease"), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432")> _
Public Class LeaseContract
    Inherits StandardBase

#Region "Properties"
    ''' <summary>
    ''' Each string becomes its own fi2lease_descr element, in list order. The field and the
    ''' property name the same System.Collections.ObjectModel.Collection(Of String) type.
    ''' </summary>
    <XmlElement("fi2lease_descr", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "descr")> _
    Public Property Descriptions() As Global.System.Collections.ObjectModel.Collection(Of String)
        Get
            Return Me.fi2lease_descrField
        End Get
        Set(ByVal value As Global.System.Collections.ObjectModel.Collection(Of String))
            Me.fi2lease_descrField = value
        End Set
    End Property
    Private fi2lease_descrField As New Collections.ObjectModel.Collection(Of String)

    ''' <summary>
    ''' Each Actor becomes a repeated fi2lease_actor element. Fi2Collection passes 100 here,
    ''' while the other lists in this class pass no number.
    ''' </summary>
    <XmlElement("fi2lease_actor", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "actor", 100)> _
    Public Property Actors() As ActorCollection
        Get
            Return Me.fi2lease_actorField
        End Get
        Set(ByVal value As ActorCollection)
            Me.fi2lease_actorField = value
        End Set
    End Property
    Private fi2lease_actorField As ActorCollection = New ActorCollection()

    ''' <summary>
    ''' Unlike the other dates here, InitialDate sets no DataType, so XmlSerializer writes it as
    ''' a full xs:dateTime that includes a time part.
    ''' </summary>
    <Fi2Element("initialdate")> _
    <XmlElement("fi2lease_initialdate", Form:=XmlSchemaForm.Unqualified)> _
    Public Property InitialDate() As Date
        Get
            Return Me.fi2lease_initialdateField
        End Get
        Set(ByVal value As Date)
            Me.fi2lease_initialdateField = value
        End Set
    End Property
    Private fi2lease_initialdateField As Date

    ''' <summary>
    ''' DataType "date" makes XmlSerializer write only the calendar date of EndingDate and drop
    ''' any time of day.
    ''' </summary>
    <Fi2Element("endingdate")> _
    <XmlElement("fi2lease_endingdate", DataType:="date", Form:=XmlSchemaForm.Unqualified)> _
    Public Property EndingDate() As Date?
        Get
            Return Me.fi2lease_endingdateField
        End Get
        Set(ByVal value As Date?)
            Me.fi2lease_endingdateField = value
        End Set
    End Property
    Private fi2lease_endingdateField As Date?

    ''' <summary>
    ''' CurrEndDate is set independently of EndingDate; nothing here relates the two or keeps
    ''' them ordered.
    ''' </summary>
    <Fi2Element("currenddate")> _
    <XmlElement("fi2lease_currenddate", DataType:="date", Form:=XmlSchemaForm.Unqualified)> _
    Public Property CurrEndDate() As Date?
        Get
            Return Me.fi2lease_currenddateField
        End Get
        Set(ByVal value As Date?)
            Me.fi2lease_currenddateField = value
        End Set
    End Property
    Private fi2lease_currenddateField As Date?

    ''' <summary>
    ''' The notice, terminated and renewal dates follow the same pattern: date-only, and Nothing
    ''' when no value is recorded. No check orders them against InitialDate or against each
    ''' other.
    ''' </summary>
    <XmlElement("fi2lease_noticedate", DataType:="date", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("noticedate")> _
    Public Property NoticeDate() As Date?
        Get
            Return Me.fi2lease_noticedateField
        End Get
        Set(ByVal value As Date?)
            Me.fi2lease_noticedateField = value
        End Set
    End Property
    Private fi2lease_noticedateField As Date?

    <XmlElement("fi2lease_terminateddate", DataType:="date", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Element("terminateddate")> _
    Public Property TerminatedDate() As Date?
        Get
            Return Me.fi2lease_terminateddateField
        End Get
        Set(ByVal value As Date?)
            Me.fi2lease_terminateddateField = value
        End Set
    End Property
    Private fi2lease_terminateddateField As Date?

    ''' <summary>
    ''' NoticeStatus is a Class value rather than text. It starts as Nothing explicitly, just as
    ''' TermReason does implicitly.
    ''' </summary>
    <Fi2Element("noticestatus")> _
    <XmlElement("fi2lease_noticetatus", Form:=XmlSchemaForm.Unqualified)> _
    Public Property NoticeStatus() As [Class]
        Get
            Return Me.fi2lease_noticetatusField
        End Get
        Set(ByVal value As [Class])
            Me.fi2lease_noticetatusField = value
        End Set
    End Property
    Private fi2lease_noticetatusField As [Class] = Nothing

    <Fi2Element("renewaldate")> _
    <XmlElement("fi2lease_renewaldate", DataType:="date", Form:=XmlSchemaForm.Unqualified)> _
    Public Property RenewalDate() As Date?
        Get
            Return Me.fi2lease_renewaldateField
        End Get
        Set(ByVal value As Date?)
            Me.fi2lease_renewaldateField = value
        End Set
    End Property
    Private fi2lease_renewaldateField As Date?

    <Fi2Element("termreason")> _
    <XmlElement("fi2lease_termreason", Form:=XmlSchemaForm.Unqualified)> _
    Public Property TermReason() As [Class]
        Get
            Return Me.fi2lease_termreasonField
        End Get
        Set(ByVal value As [Class])
            Me.fi2lease_termreasonField = value
        End Set
    End Property
    Private fi2lease_termreasonField As [Class]

    ''' <summary>
    ''' NoticeTime is a String because XmlSerializer accepts the unbounded xs:integer type only
    ''' on strings. The digits pass through unchanged, with no numeric parsing or range check
    ''' here.
    ''' </summary>
    <Fi2Element("noticetime")> _
    <XmlElement("fi2lease_noticetime", DataType:="integer", Form:=XmlSchemaForm.Unqualified)> _
    Public Property NoticeTime() As String
        Get
            Return Me.fi2lease_noticetimeField
        End Get
        Set(ByVal value As String)
            Me.fi2lease_noticetimeField = value
        End Set
    End Property
    Private fi2lease_noticetimeField As String

    ''' <summary>
    ''' Debit groups are written as repeated fi2lease_debitgroup elements, and the list starts
    ''' as an empty collection.
    ''' </summary>
    <XmlElement("fi2lease_debitgroup", Form:=XmlSchemaForm.Unqualified)> _
    <Fi2Collection("", "debitgroup")> _
    Public Property DebitGroups() As DebitGroupCollection
        Get
            Return Me.fi2lease_debitgroupField
        End Get
        Set(ByVal value As DebitGroupCollection)
            Me.fi2lease_debitgroupField = value
        End Set
    End Property
    Private fi2lease_debitgroupField As DebitGroupCollection = New DebitGroupCollection()
#End Region
End Class

Public Class LeaseContractCollection
    Inherits Fi2ObjectCollection(Of LeaseContract)

End Class
