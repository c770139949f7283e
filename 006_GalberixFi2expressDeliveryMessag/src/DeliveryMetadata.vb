Imports System.Xml.Serialization

<Serializable()> _
Public Class DeliveryMetadata

    Public Sub New()
    End Sub

    Private mId As String
    Private mCreatorName As String
    Private mRevisionId As String
    Private mDate As DateTime
    Private mName As String
    Private mClass As [Class]
    Private mValueCollection As ValueCollection

    <XmlElement("fi2metadata_creator")> _
    Public Property Creator() As String
        Get
            Return mCreatorName
        End Get
        Set(ByVal value As String)
            mCreatorName = value
        End Set
    End Property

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
    ''' Same rule as DeliveryData.DateLiteral: the value is written as a current-culture short
    ''' date, parsed back under the current culture, and the time of day is dropped.
    ''' </summary>
    <XmlElement("fi2metadata_date")> _
    Public Property DateLiteral() As String
        Get
            Return mDate.ToShortDateString()
        End Get
        Set(ByVal value As String)
            mDate = DateTime.Parse(value)
        End Set
    End Property

    <XmlElement("fi2metadata_name")> _
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    ''' <summary>
    ''' Created on first read, so the getter never returns Nothing and saving always writes a
    ''' fi2metadata_class element, empty if nothing was set.
    ''' </summary>
    <XmlElement("fi2metadata_class")> _
    Public Property [Class]() As [Class]
        Get
            If mClass Is Nothing Then
                mClass = New [Class]
            End If
            Return mClass
        End Get
        Set(ByVal value As [Class])
            mClass = value
        End Set
    End Property

    ''' <summary>
    ''' Also created on first read, so an empty fi2metadata_values element is written when no
    ''' values exist.
    ''' </summary>
    <XmlArray("fi2metadata_values"), XmlArrayItem("fi2metadata_value")> _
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

End Class
