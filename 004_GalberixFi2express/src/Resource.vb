' Models resources and how they are consumed. ResourceUsage pairs one Resource with a Double
' quantity. ResourceRecipe and ResUseRate both hold lists of these usages, and a recipe also holds
' its owners and an estimated cost. The constructors create every list and the nested Resource up
' front, so callers can add entries right away without a null check.
Imports System.Xml.Serialization

<Serializable()> _
<Fi2Serializable("resource")> _
Partial Public Class Resource
    Inherits NamedStandardBase

End Class

<Fi2Serializable("resrecipe")> _
Partial Public Class ResourceRecipe
    Inherits NamedStandardBase

    ''' <summary>
    ''' Because XmlElement sits on a list, each usage is written as its own repeated
    ''' fi2resrecipe_resource element with no wrapper. A recipe with two usages yields two
    ''' sibling elements.
    ''' </summary>
    Private fi2resrecipe_resourceField As ResourceUsageCollection
    Private fi2resrecipe_ownerField As ObjectOwnerCollection
    ''' <summary>
    ''' The constructor does not create this value, so EstCost stays Nothing until one is
    ''' assigned.
    ''' </summary>
    Private fi2resrecipe_estcostField As CurrencyValue

    ''' <summary>
    ''' The setters can still replace either list with Nothing, so the lists are non-null only
    ''' until a caller assigns one.
    ''' </summary>
    Public Sub New()
        fi2resrecipe_resourceField = New ResourceUsageCollection
        fi2resrecipe_ownerField = New ObjectOwnerCollection

    End Sub
    <XmlElement("fi2resrecipe_resource", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=110)> _
    <Fi2Collection("", "resource", 100)> _
    Public Property Resources As ResourceUsageCollection
        Get
            Return fi2resrecipe_resourceField
        End Get
        Set(value As ResourceUsageCollection)
            fi2resrecipe_resourceField = value
        End Set
    End Property

    <XmlElement("fi2resrecipe_owner", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=120)> _
    <Fi2Collection("", "owner")> _
    Public Property Owners As ObjectOwnerCollection
        Get
            Return fi2resrecipe_ownerField
        End Get
        Set(value As ObjectOwnerCollection)
            fi2resrecipe_ownerField = value
        End Set
    End Property

    <XmlElement("fi2resrecipe_estcost", Form:=Xml.Schema.XmlSchemaForm.Unqualified, Order:=130)> _
    <Fi2Element("estcost")> _
    Public Property EstCost As CurrencyValue
        Get
            Return fi2resrecipe_estcostField
        End Get
        Set(value As CurrencyValue)
            fi2resrecipe_estcostField = value
        End Set
    End Property

End Class

Partial Public Class ResourceRecipeCollection
    Inherits Fi2ObjectCollection(Of ResourceRecipe)
End Class

<Serializable(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
Fi2Serializable("resource")> _
Partial Public Class ResourceUsage
    Inherits ObjectBase

    ''' <summary>
    ''' Created in the constructor, so a newly built usage already has a Resource to fill in.
    ''' Quantity is a plain Double with no unset state, so an unassigned quantity reads as 0.
    ''' </summary>
    Private fi2resourceField As Resource
    Private fi2resource_quantityField As Double

    Public Sub New()
        fi2resourceField = New Resource()

    End Sub

    ''' <summary>
    ''' The Fi2 mapping gives this property an empty name with the number 100, while the XML
    ''' side names it fi2resource.
    ''' </summary>
    <XmlElement("fi2resource", Form:=Xml.Schema.XmlSchemaForm.Unqualified), _
    Fi2Element("", 100)> _
    Public Property Resource As Resource
        Get
            Return fi2resourceField
        End Get
        Set(value As Resource)
            fi2resourceField = value
        End Set
    End Property

    <XmlElement("fi2resource_quantity", Form:=Xml.Schema.XmlSchemaForm.Unqualified)> _
    <Fi2Element("quantity")> _
    Public Property Quantity As Double
        Get
            Return fi2resource_quantityField
        End Get
        Set(value As Double)
            fi2resource_quantityField = value
        End Set
    End Property

End Class

Partial Public Class ResourceUsageCollection
    Inherits Fi2ObjectCollection(Of ResourceUsage)

End Class

<Serializable()> _
<Fi2Serializable("resuserate")> _
Partial Public Class ResUseRate
    Inherits NamedAndDescribedStandardBase

    Private mUsages As ResourceUsageCollection

    Public Sub New()
        mUsages = New ResourceUsageCollection
    End Sub

    ''' <summary>
    ''' This XmlElement has no Form argument, unlike the other mappings in this file. Each usage
    ''' is written as a repeated fi2resuserate_usage element.
    ''' </summary>
    <XmlElement("fi2resuserate_usage", Order:=100)> _
    <Fi2Collection("", "usage", 100)> _
    Public Property Usages As ResourceUsageCollection
        Get
            Return mUsages
        End Get
        Set(value As ResourceUsageCollection)
            mUsages = value
        End Set
    End Property

End Class

Partial Public Class ResUseRateCollection
    Inherits Fi2ObjectCollection(Of ResUseRate)

End Class
