' A task record adds an optional initial date and an optional closing date to
' DescribedStandardBase, each written as a date-only XML element.
Imports System.Xml.Serialization


<Fi2Serializable("task")> _
Partial Public Class Task
    Inherits DescribedStandardBase

    Private fi2task_initialdateField As Date?
    Private fi2task_closingdateField As Date?

    ''' <summary>
    ''' Qualification uses these same property names for its dates, but the task dates carry
    ''' only an XmlElement mapping and no Fi2Element attribute.
    ''' </summary>
    <XmlElement("fi2task_initialdate", Form:=Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date", Order:=110)> _
    Public Property InitialDate As Date?
        Get
            Return fi2task_initialdateField
        End Get
        Set(ByVal value As Date?)
            fi2task_initialdateField = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing links the two dates, so either may be set alone.
    ''' </summary>
    <XmlElement("fi2task_closingdate", Form:=Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date", Order:=120)> _
    Public Property ClosingDate As Date?
        Get
            Return fi2task_closingdateField
        End Get
        Set(ByVal value As Date?)
            fi2task_closingdateField = value
        End Set
    End Property

End Class
Partial Public Class TaskCollection
    Inherits Fi2ObjectCollection(Of Task)

End Class
