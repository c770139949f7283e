' Floor is SpatiSystem unchanged under the spsys name, with its own typed collection.
#Region "Imports"

Imports System.Xml.Serialization

#End Region

<Fi2Serializable("spsys")> _
Public Class Floor
    Inherits SpatiSystem

End Class

Public Class FloorCollection
    Inherits Fi2ObjectCollection(Of Floor)

End Class
