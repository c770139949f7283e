' Extends NamedAndDescribedStandardBase with a single CurrencyValue, the actual cost, which
' parallels Process.EstCost. It is written as fi2processinstance_actcost with Order 100 and is
' tagged "actcost" for Fi2.
<Serializable(), Fi2Serializable("processinstance")> _
Public Class ProcessInstance
    Inherits Galberix.Fi2express.NamedAndDescribedStandardBase

    Private mActCost As CurrencyValue
    <Fi2Element("actcost", 100), _
     System.Xml.Serialization.XmlElement("fi2processinstance_actcost", Order:=100)> _
    Public Property ActCost() As CurrencyValue
        Get
            Return mActCost
        End Get
        Set(ByVal value As CurrencyValue)
            mActCost = value
        End Set
    End Property

End Class

Public Class ProcessInstanceCollection
    Inherits Fi2ObjectCollection(Of ProcessInstance)

End Class
