Imports System.Xml.Serialization

''' <summary>
''' All fields and serialization come from DescribedStandardBase.
''' </summary>
<Serializable()> _
<Fi2Serializable("descr")> _
Public Class Descr : Inherits DescribedStandardBase
End Class

Public Class DescrCollection
    Inherits Fi2ObjectCollection(Of Descr)

End Class
