' Defines the small record types for facility uses, goals, functions, indicators, indicator
' classes, indicator types and mission descriptions, each followed by a typed collection that
' derives from Fi2ObjectCollection. All but FacilityUse declare no members, so their content comes
' entirely from the base class they inherit. They differ from each other only in that base class
' and in the name passed to Fi2Serializable. FacilityUse adds a repeated list of requirement
' values on top of DescribedStandardBase.
#Region "Imports"

Imports System.Xml.Schema
Imports System.Xml.Serialization

#End Region

<Serializable(), Fi2Serializable("facilityuse"), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432"), System.ComponentModel.DesignerCategory("code")> _
Public Class FacilityUse
    Inherits DescribedStandardBase

#Region "Fields"
    Private fi2facilityuse_reqField As ValueCollection
#End Region

#Region "Properties"
    ''' <summary>
    ''' XmlElement sits on a collection without XmlArray, so XmlSerializer writes each value as
    ''' its own sibling fi2facilityuse_req element with no wrapper. The empty first argument of
    ''' Fi2Collection matches that layout. Order 110 fixes where these elements fall among the
    ''' ordered members.
    ''' </summary>
    <XmlElement("fi2facilityuse_req", Form:=XmlSchemaForm.Unqualified, Order:=110)> _
    <Fi2Collection("", "req", 100)> _
    Public Property Req As ValueCollection
        Get
            Return Me.fi2facilityuse_reqField
        End Get
        Set(ByVal value As ValueCollection)
            Me.fi2facilityuse_reqField = value
        End Set
    End Property
#End Region

    Public Sub New()
        MyBase.New
        ' Creating the collection here means a new FacilityUse exposes an empty Req rather
        ' than Nothing, so callers can add values at once. The setter can still replace the
        ' collection, including with Nothing.
        Me.fi2facilityuse_reqField = New ValueCollection
    End Sub
End Class

Public Class FacilityUseCollection
    Inherits Fi2ObjectCollection(Of FacilityUse)

End Class

<Serializable(), Fi2Serializable("goal"), System.ComponentModel.DesignerCategory("code"), System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432")> _
Public Class Goal
    Inherits NamedAndDescribedStandardBase
End Class

Public Class GoalCollection
    Inherits Fi2ObjectCollection(Of Goal)

End Class

''' <summary>
''' Function needs brackets because it is a reserved word in Visual Basic.
''' </summary>
<Fi2Serializable("function")> _
Public Class [Function]
    Inherits DescribedStandardBase
End Class

Public Class FunctionCollection
    Inherits Fi2ObjectCollection(Of [Function])

End Class

<Serializable(), Fi2Serializable("indicator")> _
Public Class Indicator
    Inherits NamedAndDescribedStandardBase
End Class

Public Class IndicatorCollection
    Inherits Fi2ObjectCollection(Of Indicator)

End Class

<Serializable(), Fi2Serializable("indicatorclass")> _
Public Class IndicatorClass
    Inherits StandardBase
End Class

Public Class IndicatorClassCollection
    Inherits Fi2ObjectCollection(Of IndicatorClass)

End Class

<Serializable(), Fi2Serializable("indicatortype")> _
Public Class IndicatorType
    Inherits NamedAndDescribedStandardBase

End Class

Public Class IndicatorTypeCollection
    Inherits Fi2ObjectCollection(Of IndicatorType)

End Class

<Fi2Serializable("missiondescr")> _
Public Class MissionDescr
    Inherits NamedAndDescribedStandardBase
End Class

Public Class MissionDescrCollection
    Inherits Fi2ObjectCollection(Of MissionDescr)

End Class

' The remaining items a Relation can point to: each is a named and described standard object.
<Fi2Serializable("activity")> Public Class Activity : Inherits NamedAndDescribedStandardBase : End Class
<Fi2Serializable("activityarea")> Public Class ActivityArea : Inherits NamedAndDescribedStandardBase : End Class
<Fi2Serializable("activityevent")> Public Class ActivityEvent : Inherits NamedAndDescribedStandardBase : End Class
<Fi2Serializable("activityperf")> Public Class ActivityPerf : Inherits NamedAndDescribedStandardBase : End Class
<Fi2Serializable("activityplan")> Public Class ActivityPlan : Inherits NamedAndDescribedStandardBase : End Class
<Fi2Serializable("activityspace")> Public Class ActivitySpace : Inherits NamedAndDescribedStandardBase : End Class
<Fi2Serializable("assessmentunit")> Public Class AssessmentUnit : Inherits NamedAndDescribedStandardBase : End Class
<Fi2Serializable("businessidea")> Public Class BusinessIdea : Inherits NamedAndDescribedStandardBase : End Class
<Fi2Serializable("3dpropertyspace")> Public Class ThreeDPropertySpace : Inherits NamedAndDescribedStandardBase : End Class
<Fi2Serializable("vision")> Public Class Vision : Inherits NamedAndDescribedStandardBase : End Class
Public Class ActivityCollection : Inherits Fi2ObjectCollection(Of Activity) : End Class
Public Class ActivityAreaCollection : Inherits Fi2ObjectCollection(Of ActivityArea) : End Class
Public Class ActivityEventCollection : Inherits Fi2ObjectCollection(Of ActivityEvent) : End Class
Public Class ActivityPerfCollection : Inherits Fi2ObjectCollection(Of ActivityPerf) : End Class
Public Class ActivityPlanCollection : Inherits Fi2ObjectCollection(Of ActivityPlan) : End Class
Public Class ActivitySpaceCollection : Inherits Fi2ObjectCollection(Of ActivitySpace) : End Class
Public Class AssessmentUnitCollection : Inherits Fi2ObjectCollection(Of AssessmentUnit) : End Class
Public Class BusinessIdeaCollection : Inherits Fi2ObjectCollection(Of BusinessIdea) : End Class
Public Class ThreeDPropertySpaceCollection : Inherits Fi2ObjectCollection(Of ThreeDPropertySpace) : End Class
Public Class VisionCollection : Inherits Fi2ObjectCollection(Of Vision) : End Class
