' Holds a message payload as 47 typed collections, each created empty with the object and exposed
' through a read/write property that XmlSerializer writes as a named wrapper element holding one
' named item element per entry. Each property has a public ShouldSerialize partner that the
' serializer finds by name and calls before writing it, so an empty list leaves no element in the
' output. Callers fill lists through the getters or swap whole collections through the setters,
' and every property must hold a collection when serialization runs, since each check reads Count.
' Reading XML that lacks a wrapper leaves that list empty.
Imports System.Linq
Imports System.ComponentModel


''' <summary>
''' GeneratedCode marks the class as produced by the xsd tool, Serializable lets runtime
''' formatters copy every private field below, and DesignerCategory code makes Visual Studio
''' open the file in the code editor instead of a designer. None of these three change what
''' XmlSerializer writes.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
 System.SerializableAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class DataList
#Region "Definition of inherited propertys"
    ''' <summary>
    ''' Backing fields are private and carry no XML attributes, so the serializer ignores them
    ''' and works only through the public properties below; each is created here so the getters
    ''' and ShouldSerialize checks can read Count on a new instance without a Nothing check.
    ''' </summary>
    Private fi2leasecontractlistField As New LeaseContractCollection
    Private fi2propertycontractlistField As New PropertyContractCollection
    Private fi2salecontractlistField As New SaleContractCollection
    Private fi2purchcontractlistField As New PurchContractCollection
    Private fi2employmentcontractlistField As New EmploymentContractCollection
    Private fi2visionlistField As New VisionCollection
    Private fi2businessidealistField As New BusinessIdeaCollection
    Private fi2strategylistField As New StrategyCollection
    Private fi2outcomemeasurelistField As New OutcomeMeasureCollection
    Private fi2goallistField As New GoalCollection
    Private fi2activityplanlistField As New ActivityPlanCollection
    Private fi2indicatorlistField As New IndicatorCollection
    Private fi2indicatortypelistField As New IndicatorTypeCollection
    Private fi2indicatorclasslistField As New IndicatorClassCollection
    Private fi2organizationlistField As New OrganizationCollection
    Private fi2orgpartnerlistField As New OrgPartnerCollection
    Private fi2tasklistField As New TaskCollection
    Private fi2functionlistField As New FunctionCollection
    Private fi2qualificationlistField As New QualificationCollection
    Private fi2activityeventlistField As New ActivityEventCollection
    Private fi2processinstancelistField As New ProcessInstanceCollection
    Private fi2processlistField As New ProcessCollection
    Private fi2resuseratelistField As New ResUseRateCollection
    Private fi2activityarealistField As New ActivityAreaCollection
    Private fi2activityperflistField As New ActivityPerfCollection
    Private fi2methodlistField As New MethodCollection
    Private fi2resourcerecipelistField As New ResourceRecipeCollection
    Private fi2constructcomplexlistField As New ConstructComplexCollection
    Private fi2propertylistField As New PropertyCollection
    Private fi2equipmentlistField As New EquipmentCollection
    Private fi2cadestrialbuildinglistField As New CadestrialBuildingCollection
    Private fi2structurelistField As New StructureCollection
    Private fi2spacelistField As New SpaceCollection
    Private fi2spatisystemlistField As New SpatiSystemCollection
    Private fi2floorlistField As New FloorCollection
    Private fi2elementlistField As New ElementCollection
    Private fi2elementcomponentlistField As New ElementComponentCollection
    Private fi2userlistField As New UserCollection
    ''' <summary>
    ''' The name begins with fi23d and is used as it stands; its property is
    ''' ThreeDPropertySpaces, while the XML names keep the fi23d form.
    ''' </summary>
    Private fi23dpropertyspacelistField As New ThreeDPropertySpaceCollection
    Private fi2propertyownerlistField As New PropertyOwnerCollection
    Private fi2valueunitlistField As New ValueUnitCollection
    Private fi2assessmentunitlistField As New AssessmentUnitCollection
    Private fi2facilityuselistField As New FacilityUseCollection
    Private fi2activitylistField As New ActivityCollection
    Private fi2activityspacelistField As New ActivitySpaceCollection
    Private fi2descrlistField As New DescrCollection
    ''' <summary>
    ''' Every field in this region is written only by its own property setter, and each property
    ''' below returns exactly one of them.
    ''' </summary>
    Private fi2missiondescrlistField As New MissionDescrCollection
#End Region



    'fi2leasecontractlist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2leasecontract", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2leasecontractlist")> _
    Public Property LeaseContracts() As LeaseContractCollection
        Get
            ' Returns whatever the field holds, including Nothing if a caller has assigned
            ' that, so the value seen here is what the serializer and
            ' ShouldSerializeLeaseContracts will see.
            Return Me.fi2leasecontractlistField
        End Get
        Set(ByVal value As LeaseContractCollection)
            ' Accepts any value, Nothing included, and replaces the list outright; assigning
            ' an empty collection has the same effect on output as clearing, since
            ' ShouldSerializeLeaseContracts then returns False.
            Me.fi2leasecontractlistField = value
        End Set

    End Property
    ''' <summary>
    ''' XmlSerializer calls a public method named ShouldSerialize plus the exact property name
    ''' before writing that property; EditorBrowsable Never only hides the method from
    ''' IntelliSense in other projects, and it must stay public for the serializer to find it.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
   Public Function ShouldSerializeLeaseContracts() As Boolean
        ' Example: with two lease contracts Count is 2, so fi2leasecontractlist is written
        ' with two fi2leasecontract children; with none the result is False and the wrapper is
        ' left out instead of written empty. Count is read with no Nothing check, so
        ' LeaseContracts must not be Nothing when the object is serialized.
        Return Me.LeaseContracts.Count > 0
    End Function


    ''' <summary>
    ''' Placing XmlArrayItem and XmlArray in separate brackets, as here, or in one bracket list,
    ''' as on SaleContracts, makes no difference to the serializer; XmlArray names the outer
    ''' element and XmlArrayItem names each child.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2propertycontract", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2propertycontractlist")> _
    Public Property PropertyContracts() As PropertyContractCollection
        Get
            Return Me.fi2propertycontractlistField
        End Get
        Set(ByVal value As PropertyContractCollection)
            Me.fi2propertycontractlistField = value
        End Set

    End Property
    <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializePropertyContracts() As Boolean
        ' The method name must match PropertyContracts exactly; if the property is renamed and
        ' this is not, the serializer stops calling it and an empty list is written as an
        ' empty fi2propertycontractlist element.
        Return Me.PropertyContracts.Count > 0
    End Function

    ''' <summary>
    ''' IsNullable False means an entry that is Nothing inside the collection is skipped rather
    ''' than written as an fi2salecontract element marked xsi:nil.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute("fi2salecontractlist"), System.Xml.Serialization.XmlArrayItemAttribute("fi2salecontract", IsNullable:=False)> _
    Public Property SaleContracts() As SaleContractCollection
        Get
            Return Me.fi2salecontractlistField
        End Get
        Set(ByVal value As SaleContractCollection)
            Me.fi2salecontractlistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeSaleContracts() As Boolean
        ' Edge case: a collection holding a single Nothing entry has Count 1, so this returns
        ' True and fi2salecontractlist is written, but with no children because of IsNullable
        ' False on the item.
        Return Me.SaleContracts.Count > 0
    End Function

    ''' <summary>
    ''' The property is named PurchaseContracts while the XML names use the purch form; the
    ''' attribute strings alone decide the element names, so the property can be renamed without
    ''' changing the XML as long as ShouldSerializePurchaseContracts is renamed with it.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2purchcontract", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2purchcontractlist")> _
    Public Property PurchaseContracts() As PurchContractCollection
        Get
            Return Me.fi2purchcontractlistField
        End Get
        Set(ByVal value As PurchContractCollection)
            Me.fi2purchcontractlistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializePurchaseContracts() As Boolean
        ' Same zero test as every other list: three purchase contracts give one
        ' fi2purchcontractlist element with three fi2purchcontract children.
        Return Me.PurchaseContracts.Count > 0
    End Function

    ''' <summary>
    ''' Both attributes share one bracket list here; no Order is given on any member, so where
    ''' each wrapper appears among its siblings follows the order in which the serializer
    ''' enumerates the public properties.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute("fi2employmentcontractlist"), System.Xml.Serialization.XmlArrayItemAttribute("fi2employmentcontract", IsNullable:=False)> _
     Public Property EmploymentContracts() As EmploymentContractCollection
        Get
            Return Me.fi2employmentcontractlistField
        End Get
        Set(ByVal value As EmploymentContractCollection)
            Me.fi2employmentcontractlistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeEmploymentContracts() As Boolean
        ' Reads through the property rather than the field, so it checks the same collection
        ' the serializer is about to write.
        Return Me.EmploymentContracts.Count > 0
    End Function

    'fi2visionlist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2vision", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2visionlist")> _
    Public Property Visions() As VisionCollection
        Get
            Return Me.fi2visionlistField
        End Get
        Set(ByVal value As VisionCollection)
            ' The setter does no checking; the assigned collection becomes the one written
            ' under fi2visionlist, entry for entry.
            Me.fi2visionlistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeVisions() As Boolean
        ' Returns False for zero visions and True for one or more, so fi2visionlist appears
        ' only with at least one entry, and has fi2vision children unless every entry is
        ' Nothing.
        Return Me.Visions.Count > 0
    End Function

    'fi2businessidealist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2businessidea", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2businessidealist")> _
    Public Property BusinessIdeas() As BusinessIdeaCollection
        Get
            Return Me.fi2businessidealistField
        End Get
        Set(ByVal value As BusinessIdeaCollection)
            ' Assigning another BusinessIdeaCollection swaps the whole list; the previous one
            ' is no longer referenced by this DataList.
            Me.fi2businessidealistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeBusinessIdeas() As Boolean
        ' Two business ideas give Count 2 and one fi2businessidealist wrapper holding two
        ' fi2businessidea elements; an empty list writes nothing.
        Return Me.BusinessIdeas.Count > 0
    End Function


    'fi2strategylist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2strategy", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2strategylist")> _
    Public Property Strategies() As StrategyCollection
        Get
            Return Me.fi2strategylistField
        End Get
        Set(ByVal value As StrategyCollection)
            Me.fi2strategylistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeStrategies() As Boolean
        ' Strategies follows the same pairing: the property and this method must keep matching
        ' names, or empty strategy lists start appearing as bare fi2strategylist elements.
        Return Me.Strategies.Count > 0
    End Function


    'fi2outcomemeasurelist
    <System.Xml.Serialization.XmlArrayAttribute("fi2outcomemeasurelist"), _
System.Xml.Serialization.XmlArrayItemAttribute("fi2outcomemeasure", _
IsNullable:=False)> _
    Public Property OutcomeMeasures() As OutcomeMeasureCollection
        Get
            Return Me.fi2outcomemeasurelistField
        End Get
        Set(ByVal value As OutcomeMeasureCollection)
            Me.fi2outcomemeasurelistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeOutcomeMeasures() As Boolean
        ' ShouldSerialize only affects writing; reading XML never calls it, so an incoming
        ' message may still supply an empty fi2outcomemeasurelist wrapper.
        Return Me.OutcomeMeasures.Count > 0
    End Function

    'fi2goallist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2goal", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2goallist")> _
    Public Property Goals() As GoalCollection
        Get
            Return Me.fi2goallistField
        End Get
        Set(ByVal value As GoalCollection)
            ' Goals can be set to Nothing here, but it must be given a collection again before
            ' serialization, because ShouldSerializeGoals reads Count.
            Me.fi2goallistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeGoals() As Boolean
        ' Goals is written only when Count is above zero; one goal gives fi2goallist with a
        ' single fi2goal child.
        Return Me.Goals.Count > 0
    End Function

    'fi2activityplanlist
    <System.Xml.Serialization.XmlArrayAttribute("fi2activityplanlist"), _
      System.Xml.Serialization.XmlArrayItemAttribute("fi2activityplan", IsNullable:=False)> _
      Public Property ActivityPlans() As ActivityPlanCollection
        Get
            Return Me.fi2activityplanlistField
        End Get
        Set(ByVal value As ActivityPlanCollection)
            Me.fi2activityplanlistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Function ShouldSerializeActivityPlans() As Boolean
        ' Each ShouldSerialize method is checked on its own, so whether ActivityPlans is empty
        ' has no bearing on whether any other list is written.
        Return Me.ActivityPlans.Count > 0
    End Function

    'fi2indicatorlist
    <System.Xml.Serialization.XmlArrayAttribute("fi2indicatorlist"), _
      System.Xml.Serialization.XmlArrayItemAttribute("fi2indicator", _
      IsNullable:=False)> _
      Public Property Indicators() As IndicatorCollection
        Get
            Return Me.fi2indicatorlistField
        End Get
        Set(ByVal value As IndicatorCollection)
            Me.fi2indicatorlistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeIndicators() As Boolean
        ' Indicators, IndicatorTypes and IndicatorClasses are three separate collections with
        ' separate wrappers; filling one does not fill the others.
        Return Me.Indicators.Count > 0
    End Function


    'fi2indicatortypelist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2indicatortype", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2indicatortypelist")> _
    Public Property IndicatorTypes() As IndicatorTypeCollection
        Get
            Return Me.fi2indicatortypelistField
        End Get
        Set(ByVal value As IndicatorTypeCollection)
            Me.fi2indicatortypelistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeIndicatorTypes() As Boolean
        ' A Count above zero keeps fi2indicatortypelist; an IndicatorTypes collection emptied
        ' by the caller drops out of the next serialization with no further call needed.
        Return Me.IndicatorTypes.Count > 0
    End Function


    'fi2indicatorclasslist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2indicatorclass", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2indicatorclasslist")> _
    Public Property IndicatorClasses() As IndicatorClassCollection
        Get
            Return Me.fi2indicatorclasslistField
        End Get
        Set(ByVal value As IndicatorClassCollection)
            Me.fi2indicatorclasslistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Function ShouldSerializeIndicatorClasses() As Boolean
        ' Setting IndicatorClasses to a new empty IndicatorClassCollection removes
        ' fi2indicatorclasslist from the next output.
        Return Me.IndicatorClasses.Count > 0
    End Function


    'fi2organizationlist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2organization", _
IsNullable:=False)> _
  <System.Xml.Serialization.XmlArrayAttribute("fi2organizationlist")> _
  Public Property Organizations() As OrganizationCollection
        Get
            Return Me.fi2organizationlistField
        End Get
        Set(ByVal value As OrganizationCollection)
            Me.fi2organizationlistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeOrganizations() As Boolean
        Return Me.Organizations.Count > 0
    End Function

    'fi2orgpartnerlist
    <System.Xml.Serialization.XmlArrayAttribute("fi2orgpartnerlist"), _
            System.Xml.Serialization.XmlArrayItemAttribute("fi2orgpartner", _
            IsNullable:=False)> _
            Public Property OrgPartners() As OrgPartnerCollection
                Get
                    Return Me.fi2orgpartnerlistField
                End Get
                Set(ByVal value As OrgPartnerCollection)
                    Me.fi2orgpartnerlistField = value
                End Set
            End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeOrgPartners() As Boolean
        ' Organizations and OrgPartners are independent lists; each appears only when its own
        ' Count is positive.
        Return Me.OrgPartners.Count > 0
    End Function

    'fi2tasklist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2task", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2tasklist")> _
    Public Property Tasks() As TaskCollection
        Get
            Return Me.fi2tasklistField
        End Get
        Set(ByVal value As TaskCollection)
            Me.fi2tasklistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeTasks() As Boolean
        ' With zero tasks the fi2tasklist wrapper is left out; with four it holds four fi2task
        ' elements.
        Return Me.Tasks.Count > 0
    End Function


    'fi2functionlist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2function", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2functionlist")> _
    Public Property Functions() As FunctionCollection
        Get
            Return Me.fi2functionlistField
        End Get
        Set(ByVal value As FunctionCollection)
            Me.fi2functionlistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeFunctions() As Boolean
        Return Me.Functions.Count > 0
    End Function


    'fi2qualificationlist
    <System.Xml.Serialization.XmlArrayAttribute("fi2qualificationlist"), System.Xml.Serialization.XmlArrayItemAttribute("fi2qualification", IsNullable:=False)> _
    Public Property Qualifications() As QualificationCollection
        Get
            Return Me.fi2qualificationlistField
        End Get
        Set(ByVal value As QualificationCollection)
            Me.fi2qualificationlistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeQualifications() As Boolean
        ' Qualifications sets both attributes in one bracket list; the names
        ' fi2qualificationlist and fi2qualification are fixed by those strings, not by the
        ' QualificationCollection type.
        Return Me.Qualifications.Count > 0
    End Function

    'fi2activityeventlist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2activityevent", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2activityeventlist")> _
    Public Property ActivityEvents() As ActivityEventCollection
        Get
            Return Me.fi2activityeventlistField
        End Get
        Set(ByVal value As ActivityEventCollection)
            Me.fi2activityeventlistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeActivityEvents() As Boolean
        Return Me.ActivityEvents.Count > 0
    End Function

    'fi2processinstancelist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2processinstance", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2processinstancelist")> _
    Public Property ProcessInstances() As ProcessInstanceCollection
        Get
            Return Me.fi2processinstancelistField
        End Get
        Set(ByVal value As ProcessInstanceCollection)
            Me.fi2processinstancelistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeProcessInstances() As Boolean
        ' Without this method an empty ProcessInstances would still be written as a bare
        ' fi2processinstancelist element, since the field starts as an empty collection rather
        ' than Nothing.
        Return Me.ProcessInstances.Count > 0
    End Function


    'fi2processlist
    <System.Xml.Serialization.XmlArrayAttribute("fi2processlist"), System.Xml.Serialization.XmlArrayItemAttribute("fi2process", IsNullable:=False)> _
    Public Property Processes() As ProcessCollection
        Get
            Return Me.fi2processlistField
        End Get
        Set(ByVal value As ProcessCollection)
            Me.fi2processlistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeProcesses() As Boolean
        ' This test decides for fi2processlist alone and ignores ProcessInstances, even though
        ' the two lists sit next to each other.
        Return Me.Processes.Count > 0
    End Function

    'fi2resuseratelist
    <System.Xml.Serialization.XmlArrayAttribute("fi2resuseratelist"), System.Xml.Serialization.XmlArrayItemAttribute("fi2resuserate", IsNullable:=False)> _
    Public Property ResUseRates() As ResUseRateCollection
        Get
            Return Me.fi2resuseratelistField
        End Get
        Set(ByVal value As ResUseRateCollection)
            Me.fi2resuseratelistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeResUseRates() As Boolean
        ' The ResUseRates property and the fi2resuserate names are used as they stand; a
        ' non-empty list writes one fi2resuserate element per non-Nothing entry.
        Return Me.ResUseRates.Count > 0
    End Function

    'fi2activityarealist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2activityarea", IsNullable:=False)> _
   <System.Xml.Serialization.XmlArrayAttribute("fi2activityarealist")> _
    Public Property ActivityAreas() As ActivityAreaCollection
        Get
            Return Me.fi2activityarealistField
        End Get
        Set(ByVal value As ActivityAreaCollection)
            Me.fi2activityarealistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeActivityAreas() As Boolean
        Return Me.ActivityAreas.Count > 0
    End Function


    'fi2activityperflist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2activityperf", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2activityperflist")> _
    Public Property ActivityPerformances() As ActivityPerfCollection
        Get
            Return Me.fi2activityperflistField
        End Get
        Set(ByVal value As ActivityPerfCollection)
            Me.fi2activityperflistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeActivityPerformances() As Boolean
        ' The property is named ActivityPerformances while the XML uses fi2activityperflist;
        ' keep this method named after the property, not the element, or the empty-list check
        ' stops being applied.
        Return Me.ActivityPerformances.Count > 0
    End Function


    'fi2methodlist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2method", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2methodlist")> _
    Public Property Methods() As MethodCollection
        Get
            Return Me.fi2methodlistField
        End Get
        Set(ByVal value As MethodCollection)
            Me.fi2methodlistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeMethods() As Boolean
        ' Methods is only a property name; the serializer finds this check by the text
        ' ShouldSerialize followed by Methods.
        Return Me.Methods.Count > 0
    End Function


    'fi2resourcerecipelist
    <System.Xml.Serialization.XmlArrayAttribute("fi2resourcerecipelist"), System.Xml.Serialization.XmlArrayItemAttribute("fi2resourcerecipe", IsNullable:=False)> _
    Public Property ResourceRecipes() As ResourceRecipeCollection
        Get
            Return Me.fi2resourcerecipelistField
        End Get
        Set(ByVal value As ResourceRecipeCollection)
            Me.fi2resourcerecipelistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeResourceRecipes() As Boolean
        ' Five resource recipes give Count 5 and five fi2resourcerecipe children under
        ' fi2resourcerecipelist.
        Return Me.ResourceRecipes.Count > 0
    End Function

    'fi2constructcomplexlist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2constructcomplex", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2constructcomplexlist")> _
    Public Property ConstructComplexes() As ConstructComplexCollection
        Get
            Return Me.fi2constructcomplexlistField
        End Get
        Set(ByVal value As ConstructComplexCollection)
            Me.fi2constructcomplexlistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeConstructComplexes() As Boolean
        ' ConstructComplexes is left out at Count 0 and written at Count 1 or more, the same
        ' threshold used by every list in the class.
        Return Me.ConstructComplexes.Count > 0
    End Function


    'fi2propertylist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2property", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2propertylist")> _
    Public Property Properties() As PropertyCollection
        Get
            Return Me.fi2propertylistField
        End Get
        Set(ByVal value As PropertyCollection)
            Me.fi2propertylistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
  Public Function ShouldSerializeProperties() As Boolean
        ' Properties is an ordinary collection property despite its name; the serializer pairs
        ' it with this method through the name ShouldSerializeProperties.
        Return Me.Properties.Count > 0
    End Function


    'fi2equipmentlist
    <System.Xml.Serialization.XmlArrayAttribute("fi2equipmentlist"), _
        System.Xml.Serialization.XmlArrayItemAttribute("fi2equipment", _
        IsNullable:=False)> _
        Public Property Equipments() As EquipmentCollection
        Get
            Return Me.fi2equipmentlistField
        End Get
        Set(ByVal value As EquipmentCollection)
            Me.fi2equipmentlistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeEquipments() As Boolean
        ' The attribute layout over continuation lines above has no effect on this check;
        ' Equipments is tested like the rest.
        Return Me.Equipments.Count > 0
    End Function

    'fi2cadestrialbuildinglist
    <System.Xml.Serialization.XmlArrayAttribute("fi2cadestrialbuildinglist"), _
            System.Xml.Serialization.XmlArrayItemAttribute("fi2cadestrialbuilding", _
            IsNullable:=False)> _
            Public Property CadestrialBuildings() As CadestrialBuildingCollection
        Get
            Return Me.fi2cadestrialbuildinglistField
        End Get
        Set(ByVal value As CadestrialBuildingCollection)
            Me.fi2cadestrialbuildinglistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeCadestrialBuildings() As Boolean
        ' CadestrialBuildings and its XML names are used as they stand; changing the XmlArray
        ' or XmlArrayItem strings changes the message format, while renaming the property only
        ' requires renaming this method to match.
        Return Me.CadestrialBuildings.Count > 0
    End Function

    'fi2structurelist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2structure", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2structurelist")> _
    Public Property Structures() As StructureCollection
        Get
            Return Me.fi2structurelistField
        End Get
        Set(ByVal value As StructureCollection)
            Me.fi2structurelistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeStructures() As Boolean
        ' Entries that are Nothing still count toward Count here but produce no fi2structure
        ' element under fi2structurelist.
        Return Me.Structures.Count > 0
    End Function


    'fi2spacelist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2space", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2spacelist")> _
    Public Property Spaces() As SpaceCollection
        Get
            Return Me.fi2spacelistField
        End Get
        Set(ByVal value As SpaceCollection)
            Me.fi2spacelistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeSpaces() As Boolean
        ' Spaces, SpatialSystems, Floors and the other building lists below are independent of
        ' one another; nothing in this class links an entry in one list to an entry in
        ' another.
        Return Me.Spaces.Count > 0
    End Function


    'fi2spatisystemlist
    <System.Xml.Serialization.XmlArrayAttribute("fi2spatisystemlist"), System.Xml.Serialization.XmlArrayItemAttribute("fi2spatisystem", IsNullable:=False)> _
    Public Property SpatialSystems() As SpatiSystemCollection
        Get
            Return Me.fi2spatisystemlistField
        End Get
        Set(ByVal value As SpatiSystemCollection)
            Me.fi2spatisystemlistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeSpatialSystems() As Boolean
        ' Property SpatialSystems maps to elements named fi2spatisystemlist and
        ' fi2spatisystem; the check goes by the property name, so this method is
        ' ShouldSerializeSpatialSystems.
        Return Me.SpatialSystems.Count > 0
    End Function

    'fi2floorlist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2floor", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2floorlist")> _
    Public Property Floors() As FloorCollection
        Get
            Return Me.fi2floorlistField
        End Get
        Set(ByVal value As FloorCollection)
            Me.fi2floorlistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
          Public Function ShouldSerializeFloors() As Boolean
        ' Ten floors give Count 10 and ten fi2floor children under fi2floorlist.
        Return Me.Floors.Count > 0
    End Function

    'fi2elementlist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2element", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2elementlist")> _
    Public Property Elements() As ElementCollection
        Get
            Return Me.fi2elementlistField
        End Get
        Set(ByVal value As ElementCollection)
            Me.fi2elementlistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeElements() As Boolean
        ' Elements and ElementComponents are separate collections; element component entries
        ' are written under fi2elementcomponentlist whether or not Elements is empty.
        Return Me.Elements.Count > 0
    End Function
    'fi2elementcomponentlist
    <System.Xml.Serialization.XmlArrayAttribute("fi2elementcomponentlist"), _
            System.Xml.Serialization.XmlArrayItemAttribute("fi2elementcomponent", _
            IsNullable:=False)> _
            Public Property ElementComponents() As ElementComponentCollection
        Get
            Return Me.fi2elementcomponentlistField
        End Get
        Set(ByVal value As ElementComponentCollection)
            Me.fi2elementcomponentlistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeElementComponents() As Boolean
        Return Me.ElementComponents.Count > 0
    End Function

    'fi2userlist
    <System.Xml.Serialization.XmlArrayAttribute("fi2userlist"), System.Xml.Serialization.XmlArrayItemAttribute("fi2user", IsNullable:=False)> _
    Public Property Users() As UserCollection
        Get
            Return Me.fi2userlistField
        End Get
        Set(ByVal value As UserCollection)
            Me.fi2userlistField = value
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeUsers() As Boolean
        ' A caller that wants fi2userlist in the output must add at least one non-Nothing
        ' entry to Users, since Nothing entries are skipped on write.
        Return Me.Users.Count > 0
    End Function

    'fi23dpropertyspacelist
    <System.Xml.Serialization.XmlArrayAttribute("fi23dpropertyspacelist"), System.Xml.Serialization.XmlArrayItemAttribute("fi23dpropertyspace", IsNullable:=False)> _
    Public Property ThreeDPropertySpaces() As ThreeDPropertySpaceCollection
        Get
            Return Me.fi23dpropertyspacelistField
        End Get
        Set(ByVal value As ThreeDPropertySpaceCollection)
            Me.fi23dpropertyspacelistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeThreeDPropertySpaces() As Boolean
        ' A positive Count writes fi23dpropertyspacelist with one fi23dpropertyspace child per
        ' non-Nothing entry.
        Return Me.ThreeDPropertySpaces.Count > 0
    End Function


    'fi2propertyownerlist
    <System.Xml.Serialization.XmlArrayAttribute("fi2propertyownerlist"), _
    System.Xml.Serialization.XmlArrayItemAttribute("fi2propertyowner", _
    IsNullable:=False)> _
    Public Property PropertyOwners() As PropertyOwnerCollection
        Get
            Return Me.fi2propertyownerlistField
        End Get
        Set(ByVal value As PropertyOwnerCollection)
            Me.fi2propertyownerlistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializePropertyOwners() As Boolean
        ' PropertyOwners is written when it has entries, whether or not Properties or
        ' ThreeDPropertySpaces are empty.
        Return Me.PropertyOwners.Count > 0
    End Function


    'fi2valueunitlist
    <System.Xml.Serialization.XmlArrayAttribute("fi2valueunitlist"), System.Xml.Serialization.XmlArrayItemAttribute("fi2valueunit", IsNullable:=False)> _
    Public Property ValueUnits() As ValueUnitCollection
        Get
            Return Me.fi2valueunitlistField
        End Get
        Set(ByVal value As ValueUnitCollection)
            Me.fi2valueunitlistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeValueUnits() As Boolean
        Return Me.ValueUnits.Count > 0
    End Function

    'fi2assessmentunitlist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2assessmentunit", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2assessmentunitlist")> _
    Public Property AssessmentUnits() As AssessmentUnitCollection
        Get
            Return Me.fi2assessmentunitlistField
        End Get
        Set(ByVal value As AssessmentUnitCollection)
            Me.fi2assessmentunitlistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeAssessmentUnits() As Boolean
        ' ValueUnits and AssessmentUnits are written independently; an empty ValueUnits list
        ' does not stop fi2assessmentunitlist from being written.
        Return Me.AssessmentUnits.Count > 0
    End Function


    'fi2facilityuselist
    <System.Xml.Serialization.XmlArrayAttribute("fi2facilityuselist"), _
        System.Xml.Serialization.XmlArrayItemAttribute("fi2facilityuse", _
        IsNullable:=False)> _
        Public Property FacilityUses() As FacilityUseCollection
        Get
            Return Me.fi2facilityuselistField
        End Get
        Set(ByVal value As FacilityUseCollection)
            Me.fi2facilityuselistField = value
        End Set
    End Property


    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeFacilityUses() As Boolean
        ' Zero facility uses leave out fi2facilityuselist; the continuation-line attributes
        ' above mean the same as the one-line form.
        Return Me.FacilityUses.Count > 0
    End Function
    'fi2activitylist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2activity", IsNullable:=False)> _
    <System.Xml.Serialization.XmlArrayAttribute("fi2activitylist")> _
    Public Property Activities() As ActivityCollection
        Get
            Return Me.fi2activitylistField
        End Get
        Set(ByVal value As ActivityCollection)
            Me.fi2activitylistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeActivities() As Boolean
        ' Activities is read through the property, so after a caller replaces the collection
        ' via the setter this checks the new one.
        Return Me.Activities.Count > 0
    End Function


    'fi2activityspacelist
    <System.Xml.Serialization.XmlArrayAttribute("fi2activityspacelist"), _
        System.Xml.Serialization.XmlArrayItemAttribute("fi2activityspace", _
        IsNullable:=False)> _
        Public Property ActivitySpaces() As ActivitySpaceCollection
        Get
            Return Me.fi2activityspacelistField
        End Get
        Set(ByVal value As ActivitySpaceCollection)
            Me.fi2activityspacelistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeActivitySpaces() As Boolean
        ' Two activity spaces write fi2activityspacelist with two fi2activityspace children
        ' even if Activities is empty.
        Return Me.ActivitySpaces.Count > 0
    End Function

    'fi2descrlist
    <System.Xml.Serialization.XmlArrayItemAttribute("fi2descr", IsNullable:=False)> _
  <System.Xml.Serialization.XmlArrayAttribute("fi2descrlist")> _
    Public Property Descriptions() As DescrCollection
        Get
            Return Me.fi2descrlistField
        End Get
        Set(ByVal value As DescrCollection)
            Me.fi2descrlistField = value
        End Set

    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeDescriptions() As Boolean
        ' The property is Descriptions while the XML uses fi2descrlist and fi2descr; the
        ' method name follows the property, which is what the serializer matches.
        Return Me.Descriptions.Count > 0
    End Function

    'fi2missiondescrlist
    <System.Xml.Serialization.XmlArrayAttribute("fi2missiondescrlist"), System.Xml.Serialization.XmlArrayItemAttribute("fi2missiondescr", IsNullable:=False)> _
    Public Property MissionDescriptions() As MissionDescrCollection
        Get
            Return Me.fi2missiondescrlistField
        End Get
        Set(ByVal value As MissionDescrCollection)
            Me.fi2missiondescrlistField = value
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
Public Function ShouldSerializeMissionDescriptions() As Boolean
        ' A new list added to DataList needs the same three parts to behave like the others: a
        ' field created empty, a property with XmlArray and XmlArrayItem names, and a public
        ' ShouldSerialize method named after the property.
        Return Me.MissionDescriptions.Count > 0
    End Function

End Class
