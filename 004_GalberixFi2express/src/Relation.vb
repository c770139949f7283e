' Defines Qualification, a record with start and closing dates, a specialty and a certificate id,
' and RelationalItem, which holds one object of any of many record types. Each property stores its
' value in a private backing field and carries an XmlElement attribute for
' System.Xml.Serialization; Qualification's properties also carry a Fi2Element mapping.
' RelationalItem keeps the object in Item and the element name it is written under in
' ItemTypeName. The serializer reads ItemTypeName through XmlChoiceIdentifier, so both must be set
' together before writing.
Imports System.Xml.Serialization

<Fi2Serializable("qualification")> _
Partial Public Class Qualification
    Inherits DescribedStandardBase

    ''' <summary>
    ''' Both dates are nullable, so an unknown date stays Nothing instead of becoming the
    ''' default Date value.
    ''' </summary>
    Private fi2qualification_initialdateField As Date?
    Private fi2qualification_closingdateField As Date?
    Private fi2qualification_specialtyField As String
    Private fi2qualification_certificateidField As String

    ''' <summary>
    ''' DataType "date" makes XmlSerializer write and read only the calendar date as yyyy-MM-dd,
    ''' so any time of day is dropped. Orders 110 to 140 fix the sequence in which the four
    ''' elements are written. Only this first Fi2 mapping gives a number; the three after it
    ''' give a name alone.
    ''' </summary>
    <XmlElement("fi2qualification_initialdate", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=110, DataType:="date")> _
    <Fi2Element("initialdate", 100)> _
    Public Property InitialDate As Date?
        Get
            Return fi2qualification_initialdateField
        End Get
        Set(ByVal value As Date?)
            fi2qualification_initialdateField = value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores any value, so nothing checks that the closing date falls on or after
    ''' the initial date.
    ''' </summary>
    <XmlElement("fi2qualification_closingdate", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=120, DataType:="date")> _
    <Fi2Element("closingdate")> _
    Public Property ClosingDate As Date?
        Get
            Return fi2qualification_closingdateField
        End Get
        Set(ByVal value As Date?)
            fi2qualification_closingdateField = value
        End Set
    End Property
    ''' <summary>
    ''' Specialty and CertificateId are free text, and the setters store any string, including
    ''' Nothing, unchanged.
    ''' </summary>
    <XmlElement("fi2qualification_specialty", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=130)> _
    <Fi2Element("specialty")> _
    Public Property Specialty As String
        Get
            Return fi2qualification_specialtyField
        End Get
        Set(ByVal value As String)
            fi2qualification_specialtyField = value
        End Set
    End Property
    <XmlElement("fi2qualification_certificateid", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=140)> _
    <Fi2Element("certificateid")> _
    Public Property CertificateId As String
        Get
            Return fi2qualification_certificateidField
        End Get
        Set(ByVal value As String)
            fi2qualification_certificateidField = value
        End Set
    End Property

End Class

Partial Public Class QualificationCollection
    Inherits Fi2ObjectCollection(Of Qualification)
End Class

<Serializable(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432")> _
Partial Public Class RelationalItem

    ''' <summary>
    ''' Holds the single related record. Its runtime type must be one of the types listed on
    ''' Item, or XmlSerializer rejects it as an unexpected type.
    ''' </summary>
    Private itemField As Object

    ''' <summary>
    ''' The element name for itemField. It must match the object stored there, because the
    ''' serializer writes the name this value selects.
    ''' </summary>
    Private itemElementNameField As ItemTypeChoice

    ''' <summary>
    ''' Each XmlElementAttribute maps an element name to the type read into Item, so on read the
    ''' element name alone decides the object's type: an fi2task element becomes a Task.
    ''' SpatiSystem is listed under both fi2floor and fi2spatisystem, so on write the type
    ''' cannot choose the name. XmlChoiceIdentifier makes the serializer take the name from
    ''' ItemTypeName instead, and on read it sets ItemTypeName to the name that was found.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2activity", GetType(Activity)), _
     System.Xml.Serialization.XmlElementAttribute("fi2activityarea", GetType(ActivityArea)), _
     System.Xml.Serialization.XmlElementAttribute("fi2activityevent", GetType(ActivityEvent)), _
     System.Xml.Serialization.XmlElementAttribute("fi2activityperf", GetType(ActivityPerf)), _
     System.Xml.Serialization.XmlElementAttribute("fi2activityplan", GetType(ActivityPlan)), _
     System.Xml.Serialization.XmlElementAttribute("fi2activityspace", GetType(ActivitySpace)), _
     System.Xml.Serialization.XmlElementAttribute("fi2assessmentunit", GetType(AssessmentUnit)), _
     System.Xml.Serialization.XmlElementAttribute("fi2businessidea", GetType(BusinessIdea)), _
     System.Xml.Serialization.XmlElementAttribute("fi2qualification", GetType(Qualification)), _
     System.Xml.Serialization.XmlElementAttribute("fi2constructcomplex", GetType(ConstructComplex)), _
     System.Xml.Serialization.XmlElementAttribute("fi2descr", GetType(Descr)), _
     System.Xml.Serialization.XmlElementAttribute("fi2element", GetType(Element)), _
     System.Xml.Serialization.XmlElementAttribute("fi2elementcomponent", GetType(ElementComponent)), _
     System.Xml.Serialization.XmlElementAttribute("fi2employmentcontract", GetType(EmploymentContract)), _
     System.Xml.Serialization.XmlElementAttribute("fi2equipment", GetType(Equipment)), _
     System.Xml.Serialization.XmlElementAttribute("fi2floor", GetType(SpatiSystem)), _
     System.Xml.Serialization.XmlElementAttribute("fi2function", GetType([Function])), _
     System.Xml.Serialization.XmlElementAttribute("fi2goal", GetType(Goal)), _
     System.Xml.Serialization.XmlElementAttribute("fi2hierarchy", GetType(Hierarchy)), _
     System.Xml.Serialization.XmlElementAttribute("fi2indicator", GetType(Indicator)), _
     System.Xml.Serialization.XmlElementAttribute("fi2indicatorclass", GetType(IndicatorClass)), _
     System.Xml.Serialization.XmlElementAttribute("fi2indicatortype", GetType(IndicatorType)), _
     System.Xml.Serialization.XmlElementAttribute("fi2leasecontract", GetType(LeaseContract)), _
     System.Xml.Serialization.XmlElementAttribute("fi2method", GetType(Method)), _
     System.Xml.Serialization.XmlElementAttribute("fi2missiondescr", GetType(MissionDescr)), _
     System.Xml.Serialization.XmlElementAttribute("fi2organization", GetType(Organization)), _
     System.Xml.Serialization.XmlElementAttribute("fi2orgpartner", GetType(OrgPartner)), _
     System.Xml.Serialization.XmlElementAttribute("fi2outcomemeasure", GetType(OutcomeMeasure)), _
     System.Xml.Serialization.XmlElementAttribute("fi2process", GetType(Process)), _
     System.Xml.Serialization.XmlElementAttribute("fi2property", GetType([Property])), _
     System.Xml.Serialization.XmlElementAttribute("fi2propertycontract", GetType(PropertyContract)), _
     System.Xml.Serialization.XmlElementAttribute("fi2propertyowner", GetType(PropertyOwner)), _
     System.Xml.Serialization.XmlElementAttribute("fi2purchcontract", GetType(PurchContract)), _
     System.Xml.Serialization.XmlElementAttribute("fi23dpropertyspace", GetType(ThreeDPropertySpace)), _
     System.Xml.Serialization.XmlElementAttribute("fi2resourcerecipe", GetType(ResourceRecipe)), _
     System.Xml.Serialization.XmlElementAttribute("fi2resuserate", GetType(ResUseRate)), _
     System.Xml.Serialization.XmlElementAttribute("fi2salecontract", GetType(SaleContract)), _
     System.Xml.Serialization.XmlElementAttribute("fi2space", GetType(Space)), _
     System.Xml.Serialization.XmlElementAttribute("fi2spatisystem", GetType(SpatiSystem)), _
     System.Xml.Serialization.XmlElementAttribute("fi2strategy", GetType(Strategy)), _
     System.Xml.Serialization.XmlElementAttribute("fi2structure", GetType([Structure])), _
     System.Xml.Serialization.XmlElementAttribute("fi2task", GetType(Task)), _
     System.Xml.Serialization.XmlElementAttribute("fi2user", GetType(User)), _
     System.Xml.Serialization.XmlElementAttribute("fi2valueunit", GetType(ValueUnit)), _
     System.Xml.Serialization.XmlElementAttribute("fi2vision", GetType(Vision)), _
     System.Xml.Serialization.XmlElementAttribute("fi2facilityuse", GetType(FacilityUse)), _
     System.Xml.Serialization.XmlElementAttribute("fi2cadestrialbuilding", GetType(CadestrialBuilding)), _
     System.Xml.Serialization.XmlElementAttribute("fi2processinstance", GetType(ProcessInstance)), _
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemTypeName")> _
    Public Property Item() As Object
        Get
            Return Me.itemField
        End Get
        Set(ByVal value As Object)
            Me.itemField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore stops this selector from being written as an element of its own; it only
    ''' steers which element name Item gets.
    ''' </summary>
    <XmlIgnore> _
    Public Property ItemTypeName() As ItemTypeChoice
        Get
            Return Me.itemElementNameField
        End Get
        Set(ByVal value As ItemTypeChoice)
            Me.itemElementNameField = value
        End Set
    End Property

End Class

''' <summary>
''' A plain list of RelationalItem built on the framework Collection type, not on
''' Fi2ObjectCollection like the other record lists here. It adds no members of its own.
''' </summary>
Public Class RelationalItemCollection
    Inherits Collections.ObjectModel.Collection(Of RelationalItem)

End Class
