Imports System.Xml.Serialization

''' <summary>
''' The root object for a DeliverySpecification, i.e. one fi2deliveryspecfificationmessage xml element.
''' </summary>
<XmlRoot("fi2deliveryspecificationmessage", Namespace:="http://www.fi2.se/schemas/1.3")> Public Class DeliverySpecificationMessage
    Inherits Galberix.Fi2express.Messagebase

    ''' <summary>
    ''' Creates a DeliverySpecificationMessage object, the schemelocation is automatically set to the xsd in version 1.01
    ''' </summary>
    Sub New()
        ' Defaults to the standard xsi:schemaLocation pair: the namespace URI, a space, then the
        ' schema file location.
        MyBase.New("http://www.fi2.se/schemas/1.3 http://www.fi2.se/schemas/1.3/fi2deliveryspecificationmessage101.xsd")
    End Sub

    ''' <summary>
    ''' Creates a DeliverySpecificationMessage object.
    ''' </summary>
    ''' <param name="schemaLocation">schemaLocation is also added in the fi2datamessage object and is set to this value.
    '''  Example: "www.fi2.se/Deliveryspecificationmessage101,fi2deliveryspecificationmessage101.xsd".</param>
    Sub New(ByVal schemaLocation As String)
        ' The string is passed to the base unchanged. It should follow the same space-separated
        ' namespace-and-location form as the default above.
        MyBase.New(schemaLocation)
    End Sub

    Private mMessageData As New DeliverySpecificationMessageData
    ''' <summary>
    ''' Gets or sets the instance of the class DeliverySpecificationMessageData, it cannot be nothing.
    ''' </summary>
    ''' <value>A DeliverySpecificationMessageData object.</value>
    ''' <returns>DeliverySpecificationMessageData object</returns>
    <XmlElement("fi2messagedata")> Public Property Messagedata() As DeliverySpecificationMessageData
        Get
            Return mMessageData
        End Get
        Set(ByVal value As DeliverySpecificationMessageData)
            mMessageData = value
        End Set
    End Property

    ''' <summary>
    ''' Loads a DeliverySpecificationMessage object from a file.
    ''' </summary>
    ''' <param name="filename">The complete path and filename for the xml file describing a fi2DeliverySpecificationMessage
    ''' object.</param>
    ''' <returns>DeliverySpecificationMessage object</returns>
    Public Shared Shadows Function Load(ByVal filename As String) As DeliverySpecificationMessage
        ' Shadows hides the base Load so callers get a typed result. The concrete type is passed
        ' down so the base builds this class. The cast holds only if the base returns an instance
        ' of the type it was given.
        Return CType(Messagebase.Load(filename, GetType(DeliverySpecificationMessage)), DeliverySpecificationMessage)
    End Function

    ''' <summary>
    ''' Get an attributeset specified by its id, the Id is also a link to an attributeset.
    ''' </summary>
    ''' <param name="id">The id of the wanted attributeset.</param>
    ''' <returns>AttributeSet object</returns>
    Public Function GetAttributeSetById(ByVal id As String) As AttributeSet
        ' Matching is ordinal and ignores case, so "ABC" finds an Id of "abc". With duplicate Ids,
        ' the first set in collection order wins. Every set in the collection needs a non-Nothing
        ' Id, because Equals is called on it.
        For Each attributeSet As AttributeSet In Messagedata.AttributeSets
            If attributeSet.Id.Equals(id, StringComparison.OrdinalIgnoreCase) Then Return attributeSet
        Next
        ' Returned when nothing matches, including when the argument is Nothing, because
        ' Equals(Nothing) is False.
        Return Nothing
    End Function
End Class

''' <summary>
''' The actual data for a DeliverySpecificationMessage.
''' </summary>
<Serializable()> Public Class DeliverySpecificationMessageData
    Private mDeliverySpecificationSet As DeliverySpecificationSet
    ''' <summary>
    ''' Instantiates the collectionproperties of a DeliverySpecificationMessageData during the instantiation of this.
    ''' </summary>
    Public Sub New()
        ' Created eagerly so the getter is not Nothing after construction. Only an explicit set to
        ' Nothing makes it so.
        Me.mDeliverySpecificationSet = New DeliverySpecificationSet
    End Sub

    ''' <summary>
    ''' Get or sets n instance of the class DeliverySpecificationSet, it cannot be nothing.
    ''' </summary>
    ''' <value>A DeliverySpecificationSet object</value>
    ''' <returns>DeliverySpecificationSet object</returns>
    <XmlElement("fi2deliveryspecificationset")> Public Property DeliverySpecificationSet() As DeliverySpecificationSet
        Get
            Return Me.mDeliverySpecificationSet
        End Get
        Set(ByVal value As DeliverySpecificationSet)
            Me.mDeliverySpecificationSet = value
        End Set
    End Property

    Private mAttributeSets As New AttributeSetCollection
    ''' <summary>
    ''' A collection of AttributeSet objects to describe the attributes that can be included in the delivery.
    ''' </summary>
    ''' <value>AttributeSetCollection object</value>
    ''' <returns>AttributeSetCollection object</returns>
    <XmlArray("fi2attributesets"), XmlArrayItem("fi2attributeset")> Public Property AttributeSets() As AttributeSetCollection
        Get
            Return mAttributeSets
        End Get
        Set(ByVal value As AttributeSetCollection)
            mAttributeSets = value
        End Set
    End Property

    ''' <summary>
    ''' Each XmlArrayItem ties an element name to one concrete Constraint subclass. Reading picks
    ''' the subclass by element name, and writing picks the element name by runtime type. A new
    ''' subclass needs its own XmlArrayItem here, or XmlSerializer rejects it.
    ''' </summary>
    Private mConstraints As New ConstraintCollection
    ''' <summary>
    ''' A collection of inherited Constraint objects (scheme, list, numeric and string constraints)
    ''' to describe the allowed attribute values used in the delivery. 
    ''' </summary>
    ''' <value>ConstraintCollection object</value>
    ''' <returns>ConstraintCollection object</returns>
    <XmlArray("fi2constraints"), XmlArrayItem("fi2schemeconstraint", GetType(SchemeConstraint)),
                XmlArrayItem("fi2listconstraint", GetType(ListConstraint)),
                XmlArrayItem("fi2numericconstraint", GetType(NumericConstraint)),
                XmlArrayItem("fi2stringconstraint", GetType(StringConstraint))>
    Public Property Constraints() As ConstraintCollection
        Get
            Return mConstraints
        End Get
        Set(ByVal value As ConstraintCollection)
            mConstraints = value
        End Set
    End Property

    Private mCompareConstraints As New CompareConstraintCollection
    ''' <summary>
    ''' Compare constraints live in their own array, apart from the typed constraints above. Each
    ''' one lists attribute definition ids with an order.
    ''' </summary>
    <XmlArray("fi2compareconstraints"), XmlArrayItem("fi2compareconstraint")>
    Public Property CompareConstraints() As CompareConstraintCollection
        Get
            Return mCompareConstraints
        End Get
        Set(ByVal value As CompareConstraintCollection)
            mCompareConstraints = value
        End Set
    End Property

End Class

''' <summary>
''' A base object for most fi2-specific objects.
''' MUST NOT be instantiated, use one of the inherited object instead.
''' </summary>

Public MustInherit Class Specification
    Inherits ObjectBase

    Private mId As String
    <Fi2Attribute("id")> Public Property Id() As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

    Private mCreatorName As String
    <Fi2Attribute("creatorName")> Public Property Creator() As String
        Get
            Return mCreatorName
        End Get
        Set(ByVal value As String)
            mCreatorName = value
        End Set
    End Property

    Private mRevisionId As String
    <Fi2Attribute("revisionId")> Public Property RevisionId() As String
        Get
            Return mRevisionId
        End Get
        Set(ByVal value As String)
            mRevisionId = value
        End Set
    End Property

    Private mDate As System.DateTime
    ''' <summary>
    ''' Kept out of XML directly; the value travels through DateLiteral instead.
    ''' </summary>
    <XmlIgnore()>
    Public Property [Date]() As System.DateTime
        Get
            Return mDate
        End Get
        Set(ByVal value As System.DateTime)
            mDate = value
        End Set
    End Property

    ''' <summary>
    ''' Round-trips only the date part, formatted and parsed with the current culture. A Date of
    ''' 14:30 on some day is written as that day's short date and reads back at midnight. A file
    ''' written under one culture's date pattern may parse differently, or fail, under another.
    ''' </summary>
    <Fi2Attribute("date")> Public Property DateLiteral() As String
        Get
            Return mDate.ToShortDateString
        End Get
        Set(ByVal value As String)
            ' Date.Parse throws on an empty or unparseable string and on Nothing. An unset Date is
            ' DateTime.MinValue and is written as that value's short date.
            mDate = Date.Parse(value)
        End Set
    End Property


End Class


Public Class DeliverySpecification
    Inherits Specification


    Private mName As String
    ''' <summary>
    ''' This element is must not be empty and the character repertoire is restricted by letters, numbers, 
    ''' and underline sign to tie a specification together with, for example, a assignment data part in FI2data.
    ''' </summary>
    ''' <value>The name as string.</value>
    ''' <returns>A string Fi2Name.</returns>
    <Fi2Element("fi2deliveryspecification_name", 100)>
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property


    Private mComment As String
    ''' <summary>
    ''' An optional string attribute to describe some issue of the DeliverySpecification object.
    ''' </summary>
    ''' <value>The comment as string.</value>
    ''' <returns>A string Comment.</returns>
    <Fi2Attribute("comment")>
    Public Property Comment() As String
        Get
            Return mComment
        End Get
        Set(ByVal value As String)
            mComment = value
        End Set
    End Property

    Private mDeliverables As New DeliverableCollection
    ''' <summary>
    ''' A mandatory colletion element of fi2deliverable objects to describe each expected information object.
    ''' </summary>
    ''' <value>DeliverableCollection object</value>
    ''' <returns>DeliverableCollection object</returns>
    <Fi2Collection("", "fi2deliverable", 110)>
    Public Property Deliverables() As DeliverableCollection
        Get
            Return mDeliverables
        End Get
        Set(ByVal value As DeliverableCollection)
            mDeliverables = value
        End Set
    End Property

End Class

<Fi2Serializable("deliverable")> Public Class Deliverable
    Inherits LightBase

    Sub New()
        ' Every construction assigns a new GUID, so two deliverables created in code never share
        ' an id.
        Me.IdAttribute = System.Guid.NewGuid.ToString
    End Sub

    ''' <summary>
    ''' Creates a Deliverable with the specified name.
    ''' </summary>
    ''' <param name="name">The name to be given to the Deliverable.</param>
    Sub New(ByVal name As String)
        ' Only the name is set from the argument; the id is generated as in the parameterless
        ' constructor.
        mName = name
        Me.IdAttribute = System.Guid.NewGuid.ToString
    End Sub


    Private mComment As String
    <Fi2Attribute("comment")> Public Property Comment() As String
        Get
            Return mComment
        End Get
        Set(ByVal value As String)
            mComment = value
        End Set
    End Property

    Private mName As String
    <Fi2Element("name", 100)> Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    ''' <summary>
    ''' Not initialised, unlike the attribute set references. Structure is Nothing until assigned or
    ''' loaded.
    ''' </summary>
    Private mStructure As DeliverableStructureCollection
    <Fi2Collection("", "structure", 110)> Public Property [Structure]() As DeliverableStructureCollection
        Get
            Return mStructure
        End Get
        Set(ByVal value As DeliverableStructureCollection)
            mStructure = value
        End Set
    End Property


    <Fi2Collection("", "attributeset", 120)> Public Property AttributeSetRefs() As AttributeSetRefCollection
        Get
            ' Created on first read, so the getter never returns Nothing even after the setter was
            ' given Nothing.
            If mAttributeSetRefs Is Nothing Then
                mAttributeSetRefs = New AttributeSetRefCollection
            End If
            Return mAttributeSetRefs
        End Get
        Set(ByVal value As AttributeSetRefCollection)
            mAttributeSetRefs = value
        End Set
    End Property


    Private mAttributeSetReferences As New AttributeSetReferenceCollection()

    Private mAttributeSetRefs As New AttributeSetRefCollection()

    Private mDetailing As [Class]
    ''' <summary>
    ''' Describes what the information object will contain.
    ''' </summary>
    ''' <value>A class object</value>
    ''' <returns>Class object</returns>
    ''' <remarks>This element is optional</remarks>
    <Fi2Element("detailing", 130)> Public Property Detailing() As [Class]
        Get
            Return mDetailing
        End Get
        Set(ByVal value As [Class])
            mDetailing = value
        End Set
    End Property

    Private mMetadata As [Class]
    ''' <summary>
    ''' Describes information used for precise searching or interpretation. For looking up the object, see attributeset.
    ''' </summary>
    ''' <value>A class object</value>
    ''' <returns>Class object</returns>
    ''' <remarks>This element is optional</remarks>
    <Fi2Element("metadata", 140)> Public Property Metadata() As [Class]
        Get
            Return mMetadata
        End Get
        Set(ByVal value As [Class])
            mMetadata = value
        End Set
    End Property

    Private mOriginalFormat As [Class]
    ''' <summary>
    ''' Describes details of the original document in case it differs from the publication format, if more than one original 
    ''' format is requested, then multiple deliverables must be specified.
    ''' </summary>
    ''' <value>A class object</value>
    ''' <returns>Class object</returns>
    ''' <remarks>This element is optional</remarks>
    <Fi2Element("original_format", 150)> Public Property OriginalFormat() As [Class]
        Get
            Return mOriginalFormat
        End Get
        Set(ByVal value As [Class])
            mOriginalFormat = value
        End Set
    End Property


    Private mPublicationFormat As [Class]
    ''' <summary>
    ''' Describes detailed specifications of the publication format for the document.
    ''' </summary>
    ''' <value>A class object</value>
    ''' <returns>Class object</returns>
    ''' <remarks>This element is optional</remarks>
    <Fi2Element("publication_format", 160)> Public Property PublicationFormat() As [Class]
        Get
            Return mPublicationFormat
        End Get
        Set(ByVal value As [Class])
            mPublicationFormat = value
        End Set
    End Property

    ''' <summary>
    ''' MemberwiseClone copies every field by reference, including IdAttribute, so the clone carries
    ''' the same id as the source. Only the formats and the attribute set references are copied
    ''' deeply. Detailing, Metadata, Structure and Comment stay shared with the source.
    ''' </summary>
    Function Clone() As Object
        Dim clonedDeliverable As Deliverable = DirectCast(MemberwiseClone(), Deliverable)
        If Not OriginalFormat Is Nothing Then
            clonedDeliverable.OriginalFormat = DirectCast(OriginalFormat.Clone(), [Class])
        End If
        If Not PublicationFormat Is Nothing Then
            clonedDeliverable.PublicationFormat = DirectCast(PublicationFormat.Clone(), [Class])
        End If
        ' Replaces the collection reference the clone inherited from MemberwiseClone. Without
        ' this, adding to either deliverable's references would change both. The property read
        ' afterwards is the source's own, so the source is unaffected.
        clonedDeliverable.AttributeSetRefs = New AttributeSetRefCollection
        ' AttributeSetRefs is created lazily by its getter, so this test always passes.
        If Not AttributeSetRefs Is Nothing Then
            For Each ref As AttributeSetReference2 In AttributeSetRefs
                clonedDeliverable.AttributeSetRefs.Add(DirectCast(ref.Clone, AttributeSetReference2))
            Next
        End If

        Return clonedDeliverable
    End Function
End Class

''' <summary>
''' One reference with three possible XML forms. ItemElementName picks which element Item is written
''' as, and it is set from the element name on read. XmlChoiceIdentifier requires enum member names
''' in ItemChoiceType2 that match the three element names.
''' </summary>
<Fi2Serializable("attributeset")> Public Class AttributeSetReference2
        Inherits ObjectBase
        Implements ICloneable
    Private itemField As String
    Private itemElementNameField As ItemChoiceType2
    <XmlChoiceIdentifier("ItemElementName"),
        XmlElement("fi2deliverable_attrsetref", GetType(String), DataType:="token"),
        XmlElement("fi2deliverable_attrsetid", GetType(String), DataType:="normalizedString"),
        XmlElement("fi2deliverable_attrseturl", GetType(String), DataType:="anyURI"),
        Fi2Choice("", 110, "ItemElementName")>
    Public Property Item() As String
        Get
            Return Me.itemField
        End Get
        Set(ByVal value As String)
            Me.itemField = value
        End Set
    End Property

    <XmlIgnore> Public Property ItemElementName() As ItemChoiceType2
        Get
            Return Me.itemElementNameField
        End Get
        Set(ByVal value As ItemChoiceType2)
            Me.itemElementNameField = value
        End Set
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        ' A shallow copy is enough here: both fields are a string and an enum value, so the clone
        ' shares nothing mutable.
        Return MyBase.MemberwiseClone
    End Function
End Class

<Fi2Serializable("structure")> Public Class DeliverableStructure
        Inherits ObjectBase
        Implements ICloneable
    Private itemField As Object
    Private itemElementNameField As StructureChoiceType
    ''' <summary>
    ''' The choice name selects the element, and ItemElementType gives the runtime type expected for
    ''' Item.
    ''' </summary>
    <Fi2Choice("", 110, "ItemElementName", "ItemElementType")> _
     Public Property Item() As Object
        Get
            Return Me.itemField
        End Get
        Set(ByVal value As Object)
            Me.itemField = value
        End Set
    End Property

    <XmlIgnore> Public Property ItemElementName() As StructureChoiceType
        Get
            Return Me.itemElementNameField
        End Get
        Set(ByVal value As StructureChoiceType)
            Me.itemElementNameField = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the choice to the type Item must hold: a [Class] for the structure class and a String
    ''' for the description. Any other choice gives Nothing.
    ''' </summary>
    <XmlIgnore> Public ReadOnly Property ItemElementType() As System.Type
        Get
            Select Case Me.ItemElementName
                Case StructureChoiceType.fi2deliverable_structureclass
                    Return GetType([Class])
                Case StructureChoiceType.fi2deliverable_structuredescription
                    Return GetType(String)
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        ' A shallow copy. When Item is a [Class], the clone and the source share that same object.
        Return MyBase.MemberwiseClone
    End Function
End Class

Public Class DeliverableCollection
    Inherits System.Collections.ObjectModel.Collection(Of Deliverable)

End Class


''' <summary>
''' Abstract base for the three reference kinds below, each carrying one value under its own element
''' name.
''' </summary>
<Fi2Serializable("deliverable")> _
Public MustInherit Class AttributeSetReference
    Inherits ObjectBase
    Implements ICloneable

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MyBase.MemberwiseClone
    End Function
End Class


Public Class AttributeSetReferenceCollection
    Inherits System.Collections.ObjectModel.Collection(Of AttributeSetReference)
End Class


Public Class AttributeSetRefCollection
    Inherits System.Collections.ObjectModel.Collection(Of AttributeSetReference2)
    ''' <summary>
    ''' Builds, adds and returns a reference in one step. Item and ItemElementName are set together
    ''' so the chosen element form matches the text.
    ''' </summary>
    Public Overloads Function Add(ByVal text As String, ByVal refType As ItemChoiceType2) As AttributeSetReference2
        Dim ref As New AttributeSetReference2
        ref.Item = text
        ref.ItemElementName = refType
        Me.Add(ref)
        Return ref
    End Function
End Class

Public Class DeliverableStructureCollection
    Inherits System.Collections.ObjectModel.Collection(Of DeliverableStructure)

    ''' <summary>
    ''' The caller must pass an item whose type matches refType: a [Class] for the structure class
    ''' and a String for the description. Otherwise Item and ItemElementType disagree.
    ''' </summary>
    Public Overloads Function Add(ByVal item As Object, ByVal refType As StructureChoiceType) As DeliverableStructure
        Dim element As New DeliverableStructure
        element.Item = item
        element.ItemElementName = refType
        Me.Add(element)
        Return element
    End Function
End Class


<Fi2Serializable("deliverable")> Public Class AttributeSetInDocReference
    Inherits AttributeSetReference

    Public Sub New()

    End Sub

    Public Sub New(ByVal ref As String)
        mRef = ref
    End Sub

    Private mRef As String
    <Fi2Element("attrsetref")> Public Property Ref() As String
        Get
            Return mRef
        End Get
        Set(ByVal value As String)
            mRef = value
        End Set
    End Property

End Class


<Fi2Serializable("deliverable")> Public Class AttributeSetUrlReference
    Inherits AttributeSetReference

    Public Sub New()

    End Sub

    Public Sub New(ByVal url As String)
        mUrl = url
    End Sub

    Private mUrl As String
    <Fi2Element("attrseturl")> Public Property Url() As String
        Get
            Return mUrl
        End Get
        Set(ByVal value As String)
            mUrl = value
        End Set
    End Property

End Class

<Fi2Serializable("deliverable")> Public Class AttributeSetIdReference
    Inherits AttributeSetReference


    Public Sub New()

    End Sub

    Public Sub New(ByVal id As String)
        mId = id
    End Sub

    Private mId As String
    <Fi2Element("attrsetid")> Public Property Id() As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

End Class

<Fi2Serializable("attrset")> Public Class AttributeSet
    Inherits Specification
    Implements ICloneable

    Sub New()
        ' A new GUID per instance. Loaded or cloned sets keep whatever Id they are given
        ' afterwards.
        Id = Global.System.Guid.NewGuid.ToString
    End Sub

    ''' <summary>
    ''' Creates an AttributeSet object with the specified name.
    ''' </summary>
    ''' <param name="name">The name to be given to the AttributeSet.</param>
    Sub New(ByVal name As String)
        mName = name
        Id = Global.System.Guid.NewGuid.ToString
    End Sub

    Private mSystemPath As String
    <Fi2Attribute("systempath")> Public Property SystemPath() As String
        Get
            Return mSystemPath
        End Get
        Set(ByVal value As String)
            mSystemPath = value
        End Set
    End Property

    Private mSystemPathOrigin As String
    <Fi2Attribute("systempathOrigin")> Public Property SystemPathOrigin() As String
        Get
            Return mSystemPathOrigin
        End Get
        Set(ByVal value As String)
            mSystemPathOrigin = value
        End Set
    End Property

    Private mComment As String
    <Fi2Attribute("comment")> Public Property Comment() As String
        Get
            Return mComment
        End Get
        Set(ByVal value As String)
            mComment = value
        End Set
    End Property

    Private mIds As New IdCollection
    <Fi2Collection("ids", "fi2_id", 10)> Public Property Ids() As IdCollection
        Get
            Return mIds
        End Get
        Set(ByVal value As IdCollection)
            mIds = value
        End Set
    End Property

    Private mObjectType As [Class]
    <Fi2Element("objecttype")> Public Property ObjectType() As [Class]
        Get
            Return mObjectType
        End Get
        Set(ByVal value As [Class])
            mObjectType = value
        End Set
    End Property

    Private mName As String
    <Fi2Element("name")> Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Private mSystem As String
    <Fi2Element("system")> Public Property System() As String
        Get
            Return mSystem
        End Get
        Set(ByVal value As String)
            mSystem = value
        End Set
    End Property


    Private mAttributeDefinitions As New AttributeDefinitionCollection
    <Fi2Collection("", "attributedef")> Public Property AttributeDefinitions() As AttributeDefinitionCollection
        Get
            ' Guards against a Nothing assigned through the setter, so callers can enumerate
            ' without a null check.
            If mAttributeDefinitions Is Nothing Then
                mAttributeDefinitions = New AttributeDefinitionCollection
            End If
            Return mAttributeDefinitions
        End Get
        Set(ByVal value As AttributeDefinitionCollection)
            mAttributeDefinitions = value
        End Set
    End Property

    ''' <summary>
    ''' Ids and AttributeDefinitions get fresh collections of cloned items, and ObjectType is cloned
    ''' when present. Other fields are shared through MemberwiseClone. The clone keeps the source's
    ''' Id, so GetAttributeSetById returns whichever of the two comes first in the collection.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim clonedAttributeSet As AttributeSet = DirectCast(MemberwiseClone(), AttributeSet)
        ' Without a fresh collection, the clone would share the source's list, since
        ' MemberwiseClone copied the reference.
        clonedAttributeSet.Ids = New IdCollection
        If Not Ids Is Nothing Then
            For Each sourceId As Id In Ids
                clonedAttributeSet.Ids.Add(sourceId.Clone)
            Next
        End If
        If Not ObjectType Is Nothing Then clonedAttributeSet.ObjectType = DirectCast(ObjectType.Clone(), [Class])
        clonedAttributeSet.AttributeDefinitions = New AttributeDefinitionCollection
        If Not AttributeDefinitions Is Nothing Then
            For Each attrDef As AttributeDefinition In AttributeDefinitions
                clonedAttributeSet.AttributeDefinitions.Add(DirectCast(attrDef.Clone(), AttributeDefinition))
            Next
        End If
        Return clonedAttributeSet
    End Function
End Class

Public Class DeliverySpecificationSet

    Private idField As String

    Private guidField As String

    Private mName As String

    Private mDeliverySpecifications As New Generic.List(Of DeliverySpecification)

    Sub New()
        ' Only the id is generated; guidField stays Nothing until set or loaded, so the guid
        ' attribute is left out when Nothing.
        idField = System.Guid.NewGuid.ToString
    End Sub

    ''' <summary>
    ''' Creates a DeliverySpecificationSet object with the specified name.
    ''' </summary>
    ''' <param name="name">The name to be given to the DeliverySpecificationSet.</param>
    Sub New(ByVal name As String)
        mName = name
        idField = System.Guid.NewGuid.ToString
    End Sub

    ''' <summary>
    ''' Plain XmlSerializer attributes are used here, unlike the Fi2 attributes on the classes
    ''' above.
    ''' </summary>
    <XmlAttribute("id")> Public Property IdAttribute() As String
        Get
            Return idField
        End Get
        Set(ByVal value As String)
            idField = value
        End Set
    End Property

    <XmlAttribute("guid")> Public Property GuidAttribute() As String
        Get
            Return Me.guidField
        End Get
        Set(value As String)
            Me.guidField = value
        End Set
    End Property


    <XmlElement("fi2deliveryspecificationset_name")> Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    ''' <summary>
    ''' Each specification is written as a repeated fi2deliveryspecification element directly under
    ''' the set, without a wrapping array element.
    ''' </summary>
    <XmlElement("fi2deliveryspecification")> Public Property DeliverySpecifications() As Generic.List(Of DeliverySpecification)
        Get
            Return mDeliverySpecifications
        End Get
        Set(ByVal value As Generic.List(Of DeliverySpecification))
            mDeliverySpecifications = value
        End Set
    End Property

End Class

Public Class AttributeSetCollection
    Inherits System.Collections.ObjectModel.Collection(Of AttributeSet)
End Class

Public Class DeliverySpecificationCollection
    Inherits System.Collections.ObjectModel.Collection(Of DeliverySpecification)
End Class

<Fi2Serializable("attrdef")> Public Class AttributeDefinition
    Inherits LightBase

    Sub New()
        ' A new GUID per instance, as for Deliverable.
        Me.IdAttribute = System.Guid.NewGuid.ToString
    End Sub

    ''' <summary>
    ''' Creates an AttributeDefinition with the specified name.
    ''' </summary>
    ''' <param name="name">The name to be given to the AttributeDefinition.</param>
    Sub New(ByVal name As String)
        mName = name
        Me.IdAttribute = System.Guid.NewGuid.ToString
    End Sub

    Private mSystemPath As String
    <Fi2Attribute("systempath")> Public Property SystemPath() As String
        Get
            Return mSystemPath
        End Get
        Set(ByVal value As String)
            mSystemPath = value
        End Set
    End Property

    Private mComment As String
    <Fi2Attribute("comment")> Public Property Comment() As String
        Get
            Return mComment
        End Get
        Set(ByVal value As String)
            mComment = value
        End Set
    End Property

    ''' <summary>
    ''' A definition is mandatory unless marked otherwise.
    ''' </summary>
    Private mIsOptional As Boolean = False
    <Fi2Attribute("isOptional")> Public Property IsOptional() As Boolean
        Get
            Return mIsOptional
        End Get
        Set(ByVal value As Boolean)
            mIsOptional = value
        End Set
    End Property


    Private mName As String
    <Fi2Element("name", 100)> Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property


    Private mDescription As String
    <Fi2Element("description", 110)> Public Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal value As String)
            mDescription = value
        End Set
    End Property


    Private mConstraints As New Generic.List(Of String)
    ''' <summary>
    ''' Holds constraint ids as plain strings. They are matched to entries in the message's
    ''' Constraints collection by id, and nothing here checks that a match exists.
    ''' </summary>
    <Fi2Collection("constraints", "fi2attrdef_constraintref", 120)> Public Property Constraints() As Generic.List(Of String)
        Get
            Return mConstraints
        End Get
        Set(ByVal value As Generic.List(Of String))
            mConstraints = value
        End Set
    End Property

End Class

Public Class AttributeDefinitionCollection
    Inherits System.Collections.ObjectModel.Collection(Of AttributeDefinition)
End Class

Public Class CompareConstraintCollection
    Inherits System.Collections.ObjectModel.Collection(Of CompareConstraint)
End Class
Public Class CompareConstraint
    Private mId As String
    <System.Xml.Serialization.XmlAttribute("id")> Public Property Id() As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

    Private mName As String
    <System.Xml.Serialization.XmlAttribute("name")> Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Private mComment As String
    <System.Xml.Serialization.XmlAttribute("comment")> Public Property Comment() As String
        Get
            Return mComment
        End Get
        Set(ByVal value As String)
            mComment = value
        End Set
    End Property

    Private mAttributeDef As New Generic.List(Of CompareAttributeDef)
    <System.Xml.Serialization.XmlArrayItem("fi2attributedef"),
        System.Xml.Serialization.XmlArray("fi2attributedefs")>
    Public Property AttributeDefs() As Generic.List(Of CompareAttributeDef)
        Get
            Return mAttributeDef
        End Get
        Set(ByVal value As Generic.List(Of CompareAttributeDef))
            mAttributeDef = value
        End Set
    End Property

    ''' <summary>
    ''' Created eagerly, so fi2comparetype is always written unless set to Nothing.
    ''' </summary>
    Private mCompareType As New [Class]
    <System.Xml.Serialization.XmlElement("fi2comparetype")> Public Property CompareType() As [Class]
        Get
            Return mCompareType
        End Get
        Set(ByVal value As [Class])
            mCompareType = value
        End Set
    End Property
End Class

Public Class CompareAttributeDef
    Sub New()

    End Sub

    ''' <summary>
    ''' The id becomes the element text and the order becomes an attribute, for example an order="1"
    ''' attribute on an element whose text is the id.
    ''' </summary>
    Sub New(ByVal attributeDefinitionId As String, ByVal order As Integer)
        Me.AttributeDefinitionId = attributeDefinitionId
        Me.Order = order
    End Sub

    Private mOrder As Integer
    <System.Xml.Serialization.XmlAttribute("order")> Public Property Order() As Integer
        Get
            Return mOrder
        End Get
        Set(ByVal value As Integer)
            mOrder = value
        End Set
    End Property


    Private mAttrDefId As String
    ''' <summary>
    ''' XmlText puts the id in the element body rather than in an attribute or child element.
    ''' </summary>
    <System.Xml.Serialization.XmlText> Public Property AttributeDefinitionId() As String
        Get
            Return mAttrDefId
        End Get
        Set(ByVal value As String)
            mAttrDefId = value
        End Set
    End Property
End Class
''' <summary>
''' A constraint limits what attribute values that can be used.
''' MUST NOT be instantiated, use one of the inherited object instead,
''' i.e. SchemeConstraint
''' </summary>

Public MustInherit Class Constraint
    Inherits ObjectBase

    Private mId As String
    <Fi2Attribute("id")> Public Property Id() As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

    Private mName As String
    <Fi2Attribute("name")> Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Private mComment As String
    <Fi2Attribute("comment")> Public Property Comment() As String
        Get
            Return mComment
        End Get
        Set(ByVal value As String)
            mComment = value
        End Set
    End Property

End Class

Public Class ConstraintCollection
    Inherits System.Collections.ObjectModel.Collection(Of Constraint)
End Class

<Fi2Serializable("constraint")> _
Public Class SchemeConstraint
    Inherits Constraint

    Sub New()
        ' A new GUID per instance, as for AttributeSet.
        Id = System.Guid.NewGuid.ToString
    End Sub

    ''' <summary>
    ''' Creates a SchemeConstraint with the specified name and uuid.
    ''' </summary>
    ''' <param name="id">The uuid to be given to the SchemeConstraint. If this value is nothing, a guid will be created.</param>
    Sub New(ByVal id As String, Optional ByVal name As String = Nothing, Optional ByVal url As String = Nothing)
        ' In VB a Nothing string compares equal to "", so both Nothing and empty fall into the
        ' GUID branch. Or evaluates both sides, which is harmless here.
        If id Is Nothing Or id = "" Then
            Me.Id = System.Guid.NewGuid.ToString
        Else
            Me.Id = id
        End If
        ' The scheme receives Me.Id, so a generated GUID is shared by both.
        mScheme = New Galberix.Fi2express.Scheme(Me.Id, name, url)
    End Sub

    ''' <summary>
    ''' Nothing after the parameterless constructor; only the three-argument constructor creates a
    ''' scheme.
    ''' </summary>
    Private mScheme As Galberix.Fi2express.Scheme
    ''' <summary>
    ''' Owns the list of allowed terms used for specifing allowed attribute values.
    ''' </summary>
    ''' <value>Fi2Ress.Scheme object</value>
    ''' <returns>Fi2Ress.Scheme object</returns>
    <Fi2Element("scheme")> Public Property Scheme() As Galberix.Fi2express.Scheme
        Get
            Return mScheme
        End Get
        Set(ByVal value As Galberix.Fi2express.Scheme)
            mScheme = value
        End Set
    End Property

End Class


Public Class ListValueCollection
    Inherits System.Collections.ObjectModel.Collection(Of String)
End Class


Public Class ConstraintListValueCollection
    Inherits System.Collections.ObjectModel.Collection(Of ConstraintListValue)
End Class
