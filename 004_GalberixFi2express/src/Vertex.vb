' One corner of a Polygon or an Interference: coordinates, the bulge of the edge that leaves it,
' and the unit of the coordinates, all written as attributes of fi2vertex.
<Serializable(), Fi2Serializable("vertex"), System.ComponentModel.DesignerCategory("code")> _
Public Class Vertex
    Inherits ObjectBase

    <Fi2Attribute("unit")> Public Property Unit As String
    <Fi2Attribute("x")> Public Property X As Double
    <Fi2Attribute("y")> Public Property Y As Double
    <Fi2Attribute("z")> Public Property Z As Double
    <Fi2Attribute("bulge")> Public Property Bulge As Double
End Class

Public Class VertexCollection
    Inherits Fi2ObjectCollection(Of Vertex)
End Class

Public Class InterferenceCollection
    Inherits Fi2ObjectCollection(Of Interference)
End Class
