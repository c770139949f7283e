Imports System.Xml.Serialization

''' <summary>
''' Body of a delivery message: the metadata, an optional delivery specification and the
''' delivery entries.
''' </summary>
<Serializable()> _
Public Class DeliveryMessageData

    Public Sub New()
    End Sub

    Private mDeliveryMetadata As DeliveryMetadata = New DeliveryMetadata
    <XmlElement("fi2metadata")> _
    Public Property DeliveryMetadata() As DeliveryMetadata
        Get
            Return mDeliveryMetadata
        End Get
        Set(ByVal value As DeliveryMetadata)
            mDeliveryMetadata = value
        End Set
    End Property

    ''' <summary>
    ''' Not created by default, so unless it is set the fi2deliveryspecification element is left
    ''' out on save.
    ''' </summary>
    Private mDeliverySpecificationData As Galberix.Fi2express.DeliverySpecificationMessage. _
        DeliverySpecificationMessageData
    <XmlElement("fi2deliveryspecification")> _
    Public Property DeliverySpecificationData() As Galberix.Fi2express. _
        DeliverySpecificationMessage.DeliverySpecificationMessageData
        Get
            Return mDeliverySpecificationData
        End Get
        Set(ByVal value As Galberix.Fi2express. _
            DeliverySpecificationMessage.DeliverySpecificationMessageData)
            mDeliverySpecificationData = value
        End Set
    End Property

    Private mDeliveryDataCollection As DeliveryDataCollection = New DeliveryDataCollection
    <XmlElement("fi2deliverydata")> _
    Public Property DeliveryData() As DeliveryDataCollection
        Get
            Return mDeliveryDataCollection
        End Get
        Set(ByVal value As DeliveryDataCollection)
            mDeliveryDataCollection = value
        End Set
    End Property

End Class

<Serializable()> _
Public Class DeliveryData

    Public Sub New()
    End Sub

    Private mId As String
    Private mCreatorName As String
    Private mRevisionId As String
    Private mDate As DateTime
    Private mName As String
    Private mClass As [Class]
    Private mValueCollection As ValueCollection
    Private mDeliverableReference As String
    Private mDeliverableDocument As Document

    <XmlElement("fi2deliverydata_creator")> _
    Public Property Creator() As String
        Get
            Return mCreatorName
        End Get
        Set(ByVal value As String)
            mCreatorName = value
        End Set
    End Property

    ''' <summary>
    ''' Kept out of the XML; DateLiteral carries the value instead.
    ''' </summary>
    <XmlIgnore()> _
    Public Property [Date]() As DateTime
        Get
            Return mDate
        End Get
        Set(ByVal value As DateTime)
            mDate = value
        End Set
    End Property

    ''' <summary>
    ''' This is the XML form of Date. It is written with the current culture's short date
    ''' pattern and read back with DateTime.Parse under the current culture, so the reader's
    ''' culture must accept that pattern. The time of day is lost: a value set to 14:30 reads
    ''' back as midnight.
    ''' </summary>
    <XmlElement("fi2deliverydata_date")> _
    Public Property DateLiteral() As String
        Get
            Return mDate.ToShortDateString()
        End Get
        Set(ByVal value As String)
            mDate = DateTime.Parse(value)
        End Set
    End Property

    <XmlElement("fi2deliverydata_name")> _
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    ''' <summary>
    ''' Created on first read, so the getter never returns Nothing and saving writes an empty
    ''' wrapper element even when no values were added.
    ''' </summary>
    <XmlArray("fi2deliverydata_values"), XmlArrayItem("fi2deliverydata_value")> _
    Public Property Values() As ValueCollection
        Get
            If mValueCollection Is Nothing Then
                mValueCollection = New ValueCollection
            End If
            Return mValueCollection
        End Get
        Set(ByVal value As ValueCollection)
            mValueCollection = value
        End Set
    End Property

    <XmlElement("fi2deliverydata_deliverableref")> _
    Public Property DeliverableReference() As String
        Get
            Return mDeliverableReference
        End Get
        Set(ByVal value As String)
            mDeliverableReference = value
        End Set
    End Property

    ''' <summary>
    ''' When this is Nothing the element is left out of the XML.
    ''' </summary>
    <XmlElement("fi2deliverydata_document")> _
    Public Property Document() As Document
        Get
            Return mDeliverableDocument
        End Get
        Set(ByVal value As Document)
            mDeliverableDocument = value
        End Set
    End Property

    ''' <summary>
    ''' Each Set method builds a new Document, replaces any earlier one and returns it so the
    ''' caller can keep filling it.
    ''' </summary>
    Public Function SetDocumentLink(ByVal link As String) As Document
        Dim lDocument As Document = New Document
        lDocument.DocumentType = DocumentChoiceType.fi2document_link
        lDocument.DocumentValue = link
        mDeliverableDocument = lDocument
        Return lDocument
    End Function

    Public Function SetDocumentBase64(ByVal data As String) As Document
        Dim lDocument As Document = New Document
        lDocument.DocumentType = DocumentChoiceType.fi2document_document
        lDocument.DocumentValue = data
        mDeliverableDocument = lDocument
        Return lDocument
    End Function

    ''' <summary>
    ''' The string is fetched at this call, so later changes to the file are not reflected in
    ''' the document.
    ''' </summary>
    Public Function SetDocumentBase64File(ByVal filePath As String) As Document
        Dim lDocument As Document = New Document
        lDocument.DocumentType = DocumentChoiceType.fi2document_document
        lDocument.DocumentValue = Funktioner.FileToBase64(filePath)
        mDeliverableDocument = lDocument
        Return lDocument
    End Function

End Class
