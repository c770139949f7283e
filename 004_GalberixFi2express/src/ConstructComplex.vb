' Describes a construction complex with a name and a description, mapped only through the Fi2
' tags, since no XmlElementAttribute is declared.
<Serializable()> _
<Fi2Serializable("constructcomplex")> _
Public Class ConstructComplex : Inherits StandardBase

    ''' <summary>
    ''' Backing field that Name reads and writes with no check.
    ''' </summary>
    Private mName As String
    ''' <summary>
    ''' The Fi2 numbers 80 and 90 here sit below the 100 that several other classes give their
    ''' first own property.
    ''' </summary>
    <Fi2Element("name", 80)> _
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property
    Private mDescription As String
    <Fi2Element("descr", 90)> _
    Public Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal value As String)
            mDescription = value
        End Set
    End Property

End Class
Public Class ConstructComplexCollection : Inherits Fi2ObjectCollection(Of ConstructComplex)
End Class
