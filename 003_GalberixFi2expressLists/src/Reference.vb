' Pairs an id with a value for one reference on a list item; the id is its key in
' ReferenceCollection.
''' <summary>
''' Class representing a reference
''' </summary>
''' <remarks></remarks>
Public Class Reference

    Private mValue As String
    Private mId As String

    ''' <summary>
    ''' Outside the assembly a Reference can only be made with an id and a value.
    ''' </summary>
    Friend Sub New()
    End Sub


    ''' <summary>
    ''' Arguments come id first, in the same order as ReferenceCollection.Add.
    ''' </summary>
    Public Sub New(ByVal id As String, ByVal value As String)
        mId = id
        mValue = value
    End Sub

    ''' <summary>
    ''' Value of refererence
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("item-referencevalue")> _
    Public Property Value() As String
        Get
            Return mValue
        End Get
        Set(ByVal value As String)
            mValue = value
        End Set
    End Property

    ''' <summary>
    ''' List-item reference
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlElement("fi2reference-id")> _
    Public Property Id() As String
        Get
            ' Its element name uses a hyphen, while ReferenceList.Id uses an underscore.
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

End Class
