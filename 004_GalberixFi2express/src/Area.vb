' An area of a property, structure, space or component: a title telling which area it is (BRA,
' BTA, NTA...), its measured value with unit, the scheme the title comes from, and the shapes
' that bound it.
<Serializable(), Fi2Serializable("area"), System.ComponentModel.DesignerCategory("code")> _
Public Class Area
    Inherits ObjectBase

    Public Sub New()
    End Sub

    Public Sub New(ByVal title As String, ByVal value As Decimal, Optional ByVal unit As String = Nothing)
        Me.Title = title
        Me.Value = New UnitValue(value, unit)
    End Sub

    <Fi2Element("title", 100)> Public Property Title As String
    <Fi2Element("scheme", 110)> Public Property Scheme As Scheme
    <Fi2Element("value", 120)> Public Property Value As UnitValue
    <Fi2Collection("", "shape", 130)> Public Property Shapes As ShapeCollection = New ShapeCollection
End Class

Public Class AreaCollection
    Inherits Fi2ObjectCollection(Of Area)
End Class
