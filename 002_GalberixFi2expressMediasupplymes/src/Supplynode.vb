<System.Serializable()> _
Public Class Supplynode

    Private mNodeIdentities As New Galberix.Fi2express.IdCollection
    ''' <summary>
    ''' Written as one fi2nodeidentity wrapper that holds one fi2_id element per identity.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItem("fi2_id"), _
     System.Xml.Serialization.XmlArray("fi2nodeidentity")> _
    Public Property NodeIdentities() As Galberix.Fi2express.IdCollection
        Get
            Return mNodeIdentities
        End Get
        Set(value As Galberix.Fi2express.IdCollection)

            mNodeIdentities = value
        End Set
    End Property

    Private mClasses As New Galberix.Fi2express.ClassCollection
    ''' <summary>
    ''' XmlElement on a collection writes each class as its own repeated fi2node_class element,
    ''' with no wrapper element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("fi2node_class")> _
    Public Property Classes() As Galberix.Fi2express.ClassCollection
        Get
            Return mClasses
        End Get
        Set(value As Galberix.Fi2express.ClassCollection)
            mClasses = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing, and XmlSerializer leaves the element out until a contract is set.
    ''' </summary>
    Private mPurchContract As Galberix.Fi2express.PurchContract
    <System.Xml.Serialization.XmlElement("fi2purchcontract")> _
    Public Property PurchContract() As Galberix.Fi2express.PurchContract
        Get
            Return mPurchContract
        End Get

        Set(value As Galberix.Fi2express.PurchContract)
            mPurchContract = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing, and the element is left out until an address is set.
    ''' </summary>
    Private mNodeAddress As Galberix.Fi2express.Address
    <System.Xml.Serialization.XmlElement("fi2nodeaddress")> _
    Public Property NodeAddress() As Galberix.Fi2express.Address
        Get
            Return mNodeAddress
        End Get

        Set(value As Galberix.Fi2express.Address)
            mNodeAddress = value
        End Set
    End Property

    Private mMediaFigures As New MediaFigureCollection
    ''' <summary>
    ''' A Measurement item is written as fi2measurement. An item of a type not listed here makes
    ''' XmlSerializer throw when the message is written.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItem("fi2mediaconsumption", GetType(Galberix.Fi2express.Mediasupplymessage.MediaConsumption), IsNullable:=False), _
    System.Xml.Serialization.XmlArrayItem("fi2measurement", GetType(Galberix.Fi2express.Mediasupplymessage.Measurement), IsNullable:=False), _
    System.Xml.Serialization.XmlArray("nisse")> _
    Public Property MediaFigures() As MediaFigureCollection
        Get
            Return mMediaFigures
        End Get
        Set(value As MediaFigureCollection)
            mMediaFigures = value
        End Set
    End Property

End Class

<System.Serializable()> _
Public Class SupplynodeCollection
    Inherits System.Collections.ObjectModel.Collection(Of Galberix.Fi2express.Mediasupplymessage.Supplynode)

    ''' <summary>
    ''' Returns the node after appending it, so the caller fills in the node already held by the
    ''' collection.
    ''' </summary>
    Public Overloads Function Add() As Supplynode
        Dim e As New Supplynode
        MyBase.Add(e)
        Return e
    End Function
End Class
