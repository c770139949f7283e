<System.Xml.Serialization.XmlRootAttribute("fi2mediasupplymessage", Namespace:="http://www.fi2.se/schemas/1.3")> _
Public Class Mediasupplymessage
    Inherits Galberix.Fi2express.Messagebase

    ''' <summary>
    ''' Created up front, so Messagedata is never Nothing unless a caller assigns Nothing.
    ''' </summary>
    Private mMessageData As New Galberix.Fi2express.Mediasupplymessage.MediasupplymessageData()
    Public Sub New()
        ' The default pairs the namespace with its schema file, namespace first and location
        ' second, which is the order schemaLocation pairs are written in.
        MyBase.New("http://www.fi2.se/schemas/1.3 http://www.fi2.se/schemas/1.3/fi2mediasupplymessage106.xsd")

    End Sub

    Public Sub New(ByVal schemaLocation As String)
        MyBase.New(schemaLocation)
    End Sub

    <System.Xml.Serialization.XmlElementAttribute("fi2messagedata")> _
    Public Property Messagedata() As MediasupplymessageData
        Get
            Return mMessageData
        End Get

        Set(value As MediasupplymessageData)
            mMessageData = value
        End Set
    End Property


End Class


Public Class MediasupplymessageData
    Inherits Galberix.Fi2express.ObjectBase

    ''' <summary>
    ''' Starts empty, so nodes can be added without assigning a collection first.
    ''' </summary>
    Private mSupplynodes As New Galberix.Fi2express.Mediasupplymessage.SupplynodeCollection()

    <Galberix.Fi2express.Fi2CollectionAttribute("", "fi2supplynode")> _
    Public Property Supplynodes() As Galberix.Fi2express.Mediasupplymessage.SupplynodeCollection
        Get
            Return mSupplynodes
        End Get

        Set(value As Galberix.Fi2express.Mediasupplymessage.SupplynodeCollection)
            mSupplynodes = value
        End Set
    End Property
End Class
