''' <summary>
''' Empty base type that gives MediaFigureCollection a common item type.
''' </summary>
<Galberix.Fi2express.Fi2SerializableAttribute("mediafigure")> _
Public Class MediaFigure
    Inherits Galberix.Fi2express.ElementBase

End Class

Public Class MediaFigureCollection
    Inherits Galberix.Fi2express.Fi2ObjectCollection(Of MediaFigure)

End Class


''' <summary>
''' All collections are created up front, so callers can add classes, values, meter identities
''' and quantities directly.
''' </summary>
<Galberix.Fi2express.Fi2SerializableAttribute("measurement")> _
Public Class Measurement
    Inherits Galberix.Fi2express.Mediasupplymessage.MediaFigure

    Private mClasses As New Galberix.Fi2express.ClassCollection
    <Galberix.Fi2express.Fi2CollectionAttribute("", "class")> _
    Public Property Classes() As Galberix.Fi2express.ClassCollection
        Get
            Return mClasses
        End Get
        Set(value As Galberix.Fi2express.ClassCollection)
            mClasses = value
        End Set
    End Property

    Private mValues As New Galberix.Fi2express.ValueCollection
    <Galberix.Fi2express.Fi2CollectionAttribute("", "value")> _
    Public Property Values() As Galberix.Fi2express.ValueCollection
        Get
            Return mValues
        End Get

        Set(value As Galberix.Fi2express.ValueCollection)
            mValues = value
        End Set
    End Property

    Private mMeterIdentities As New Galberix.Fi2express.Mediasupplymessage.MeterIdentityCollection
    <Galberix.Fi2express.Fi2CollectionAttribute("", "meter_identity")> _
    Public Property MeterIdentities() As Galberix.Fi2express.Mediasupplymessage.MeterIdentityCollection
        Get
            Return mMeterIdentities
        End Get
        Set(value As MeterIdentityCollection)
            mMeterIdentities = value
        End Set
    End Property

    ''' <summary>
    ''' A DateTime value is never Nothing. If left unset, it holds DateTime.MinValue.
    ''' </summary>
    Private mTimestamp As System.DateTime
    <Galberix.Fi2express.Fi2Element("timestamp")> _
    Public Property Timestamp() As System.DateTime
        Get
            Return mTimestamp
        End Get

        Set(value As System.DateTime)
            mTimestamp = value
        End Set
    End Property

    Private mQuantities As New Galberix.Fi2express.Mediasupplymessage.QuantityCollection
    <Galberix.Fi2express.Fi2CollectionAttribute("", "quantity")> _
    Public Property Quantities() As QuantityCollection
        Get
            Return mQuantities
        End Get

        Set(value As QuantityCollection)
            mQuantities = value
        End Set
    End Property
End Class

''' <summary>
''' Period and Quantity start as Nothing. Only Series is created up front.
''' </summary>
<Galberix.Fi2express.Fi2SerializableAttribute("mediaconsumption")> _
Public Class MediaConsumption
    Inherits Galberix.Fi2express.Mediasupplymessage.MediaFigure

    Private mClasses As New Galberix.Fi2express.ClassCollection
    Public Property Classes() As Galberix.Fi2express.ClassCollection
        Get
            Return mClasses
        End Get

        Set(value As Galberix.Fi2express.ClassCollection)
            mClasses = value
        End Set
    End Property

    Private mValues As New Galberix.Fi2express.ValueCollection
    Public Property Values() As Galberix.Fi2express.ValueCollection
        Get
            Return mValues
        End Get

        Set(value As Galberix.Fi2express.ValueCollection)
            mValues = value
        End Set
    End Property

    Private mPeriod As Galberix.Fi2express.Mediasupplymessage.Period
    Public Property Period() As Galberix.Fi2express.Mediasupplymessage.Period
        Get
            Return mPeriod
        End Get

        Set(value As Galberix.Fi2express.Mediasupplymessage.Period)
            mPeriod = value
        End Set
    End Property


    Private mQuantity As Galberix.Fi2express.Mediasupplymessage.Quantity
    Public Property Quantity() As Galberix.Fi2express.Mediasupplymessage.Quantity
        Get
            Return mQuantity
        End Get

        Set(value As Galberix.Fi2express.Mediasupplymessage.Quantity)
            mQuantity = value
        End Set
    End Property

    Private mSeries As New Galberix.Fi2express.Mediasupplymessage.SeriesCollection
    Public Property Series() As Galberix.Fi2express.Mediasupplymessage.SeriesCollection
        Get
            Return mSeries
        End Get

        Set(value As Galberix.Fi2express.Mediasupplymessage.SeriesCollection)
            mSeries = value
        End Set
    End Property
End Class


''' <summary>
''' Adds only constructors. The identity fields are handled by IdentificationBase.
''' </summary>
Public Class MeterIdentity
    Inherits Galberix.Fi2express.IdentificationBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal id As String)
        ' Usage, owner and origin are passed as Nothing.
        Me.New(id, Nothing, Nothing, Nothing)
    End Sub

    Public Sub New(ByVal id As String, ByVal usage As String, ByVal owner As String, ByVal origin As String)
        MyBase.New(id, usage, owner, origin)
    End Sub
End Class

Public Class MeterIdentityCollection
    Inherits Galberix.Fi2express.Fi2ObjectCollection(Of MeterIdentity)

End Class

Public Class Quantity
    Inherits Galberix.Fi2express.ObjectBase

    ''' <summary>
    ''' Leaves Amount, Classes and Values as Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal quantity As Double)
        ' Leaves the unit as Nothing.
        Me.New(quantity, Nothing)

    End Sub

    Public Sub New(ByVal quantity As Double, ByVal unit As String)
        ' CDec keeps at most 15 significant digits, so 0.1 is stored as exactly 0.1D. NaN,
        ' infinity, or a value beyond Decimal's range of about 7.9E28 throws
        ' OverflowException.
        mQuantity = New Galberix.Fi2express.UnitValue(CDec(quantity), unit)
    End Sub


    ''' <summary>
    ''' Classes and Values start as Nothing here, unlike in Measurement, so assign collections
    ''' before adding to them.
    ''' </summary>
    Private mClasses As Galberix.Fi2express.ClassCollection
    <Galberix.Fi2express.Fi2CollectionAttribute("", "class")> _
    Public Property Classes() As Galberix.Fi2express.ClassCollection
        Get
            Return mClasses
        End Get

        Set(value As Galberix.Fi2express.ClassCollection)
            mClasses = value
        End Set
    End Property

    Private mValues As Galberix.Fi2express.ValueCollection
    <Galberix.Fi2express.Fi2CollectionAttribute("", "value")> _
    Public Property Values() As Galberix.Fi2express.ValueCollection
        Get
            Return mValues
        End Get

        Set(value As Galberix.Fi2express.ValueCollection)
            mValues = value
        End Set
    End Property

    Private mQuantity As Galberix.Fi2express.UnitValue
    ''' <summary>
    ''' Holds the number and unit that the constructors set.
    ''' </summary>
    <Galberix.Fi2express.Fi2Element("quantity")> _
    Public Property Amount() As Galberix.Fi2express.UnitValue
        Get
            Return mQuantity
        End Get

        Set(value As Galberix.Fi2express.UnitValue)
            mQuantity = value
        End Set
    End Property
End Class

Public Class QuantityCollection
    Inherits Galberix.Fi2express.Fi2ObjectCollection(Of Quantity)

    ''' <summary>
    ''' Uses the same Double-to-Decimal conversion as the Quantity constructor. The new item is
    ''' appended and then returned, so the caller can set Classes or Values on it.
    ''' </summary>
    Public Overloads Function Add(ByVal quantity As Double) As Quantity
        Dim q As New Quantity(quantity)
        MyBase.Add(q)
        Return q
    End Function

    ''' <summary>
    ''' The unit is passed through unchanged.
    ''' </summary>
    Public Overloads Function Add(ByVal quantity As Double, ByVal unit As String) As Quantity
        Dim q As New Quantity(quantity, unit)
        MyBase.Add(q)
        Return q
    End Function
End Class

<Galberix.Fi2express.Fi2SerializableAttribute("period")> _
Public Class Period
    ''' <summary>
    ''' Classes and Values start as Nothing, so assign collections before use.
    ''' </summary>
    Private mClasses As Galberix.Fi2express.ClassCollection
    Public Property Classes() As Galberix.Fi2express.ClassCollection
        Get
            Return mClasses
        End Get

        Set(value As Galberix.Fi2express.ClassCollection)
            mClasses = value
        End Set
    End Property

    Private mValues As Galberix.Fi2express.ValueCollection
    Public Property Values() As Galberix.Fi2express.ValueCollection
        Get
            Return mValues
        End Get

        Set(value As Galberix.Fi2express.ValueCollection)
            mValues = value
        End Set
    End Property

    Private mPeriodChoice As Object
    ''' <summary>
    ''' XmlSerializer reads this field to pick the element name for Item. Set it to match Item's
    ''' runtime type: IntervalPeriod for an IntervalPeriod object, NamePeriod for a NamePeriod
    ''' object. A mismatch makes serialization throw.
    ''' </summary>
    Public PeriodChoice As Galberix.Fi2express.Mediasupplymessage.PeriodChoiceType
    ''' <summary>
    ''' Holds either an IntervalPeriod or a NamePeriod. A value of any other type cannot be
    ''' written.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("IntervalPeriod", GetType(Galberix.Fi2express.Mediasupplymessage.IntervalPeriod)), _
     System.Xml.Serialization.XmlElementAttribute("NamePeriod", GetType(Galberix.Fi2express.Mediasupplymessage.NamePeriod)), _
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("PeriodChoice")> _
    Public Property Item() As Object
        Get
            Return mPeriodChoice
        End Get

        Set(value As Object)
            mPeriodChoice = value
        End Set
    End Property
End Class

<Galberix.Fi2express.Fi2Serializable("period")> _
Public Class IntervalPeriod
    Inherits Galberix.Fi2express.ObjectBase

    ''' <summary>
    ''' Both times default to Date.MinValue when not set.
    ''' </summary>
    Private mStarttime As Date
    <Galberix.Fi2express.Fi2Element("starttime")> _
    Public Property Starttime() As Date
        Get
            Return mStarttime
        End Get

        Set(value As Date)
            mStarttime = value
        End Set
    End Property

    Private mEndtime As Date
    <Galberix.Fi2express.Fi2Element("endtime")> _
    Public Property Endtime() As Date
        Get
            Return mEndtime
        End Get

        Set(value As Date)
            mEndtime = value
        End Set
    End Property
End Class

<Galberix.Fi2express.Fi2Serializable("period")> _
Public Class NamePeriod
    Inherits Galberix.Fi2express.ObjectBase

    Private mPeriod As String
    <Galberix.Fi2express.Fi2Element("period")> _
    Public Property Period() As String
        Get
            Return mPeriod
        End Get
        Set(value As String)
            mPeriod = value
        End Set
    End Property
End Class

<Galberix.Fi2express.Fi2Serializable("series")> _
Public Class Series
    Inherits Galberix.Fi2express.ObjectBase

    ''' <summary>
    ''' Classes and Intervals start as Nothing, so assign collections before adding items.
    ''' </summary>
    Private mClasses As Galberix.Fi2express.ClassCollection
    <Galberix.Fi2express.Fi2CollectionAttribute("", "class")> _
    Public Property Classes() As Galberix.Fi2express.ClassCollection
        Get
            Return mClasses
        End Get

        Set(value As Galberix.Fi2express.ClassCollection)
            mClasses = value
        End Set
    End Property

    Private mIntervals As Galberix.Fi2express.Mediasupplymessage.IntervalCollection
    <Galberix.Fi2express.Fi2CollectionAttribute("", "interval")> _
    Public Property Intervals() As Galberix.Fi2express.Mediasupplymessage.IntervalCollection
        Get
            Return mIntervals
        End Get
        Set(value As IntervalCollection)
            mIntervals = value
        End Set
    End Property
End Class

Public Class SeriesCollection
    Inherits Galberix.Fi2express.Fi2ObjectCollection(Of Series)

End Class

<Galberix.Fi2express.Fi2Serializable("interval")> _
Public Class Interval
    Inherits Galberix.Fi2express.ObjectBase

    ''' <summary>
    ''' Period and Quantity start as Nothing until they are assigned.
    ''' </summary>
    Private mPeriod As Galberix.Fi2express.Mediasupplymessage.Period
    <Galberix.Fi2express.Fi2Element("period")> _
    Public Property Period() As Galberix.Fi2express.Mediasupplymessage.Period
        Get
            Return mPeriod
        End Get

        Set(value As Galberix.Fi2express.Mediasupplymessage.Period)
            mPeriod = value
        End Set
    End Property

    Private mQuantity As Galberix.Fi2express.Mediasupplymessage.Quantity
    <Galberix.Fi2express.Fi2Element("quantity")> _
    Public Property Quantity() As Galberix.Fi2express.Mediasupplymessage.Quantity
        Get
            Return mQuantity
        End Get

        Set(value As Galberix.Fi2express.Mediasupplymessage.Quantity)
            mQuantity = value
        End Set
    End Property
End Class

Public Class IntervalCollection
    Inherits Galberix.Fi2express.Fi2ObjectCollection(Of Interval)

End Class

''' <summary>
''' The values are explicit, so reordering the members does not change the integer each one maps
''' to.
''' </summary>
Public Enum ConsumptionChoiceType As Integer
    fi2mediaconsumption_quantity = 0
    fi2mediaconsumption_series = 1
End Enum

Public Enum MediaFigureChoiceType As Integer
    fi2measurement = 0
    fi2mediaconsumption = 1
End Enum

''' <summary>
''' Member names must match the element names given on Period.Item, because XmlSerializer maps the
''' choice to an element by name.
''' </summary>
Public Enum PeriodChoiceType As Integer
    IntervalPeriod = 0
    NamePeriod = 1
End Enum
