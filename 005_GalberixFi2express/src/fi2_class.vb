Imports System.Xml.Serialization
Imports System.Collections.ObjectModel

''' <summary>
''' The brackets are needed because Class is a keyword.
''' </summary>
<Fi2Serializable("class")> _
Public Class [Class]
    Inherits ObjectBase
    Implements System.ICloneable

    Private fi2class_codeField As String

    Private fi2class_schemeField As Scheme

    Private idField As String

    Private guidField As String

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The scheme is always built from id, even when id is Nothing, so Scheme is never Nothing
    ''' after this constructor.
    ''' </summary>
    Public Sub New(ByVal code As String, Optional ByVal id As String = Nothing, Optional ByVal guid As String = Nothing)
        MyBase.New()
        fi2class_codeField = code
        idField = id
        Me.Scheme = New Scheme(id)
        guidField = guid
    End Sub

    ''' <summary>
    ''' Equal means same Code and same scheme Id, Name and Url; the id and guid fields are
    ''' ignored. Two Nothings are equal. When either Scheme is Nothing the result is False.
    ''' </summary>
    Public Shared Operator =(ByVal objA As [Class], ByVal objB As [Class]) As Boolean
        If objA Is Nothing And objB Is Nothing Then Return True
        If objA Is Nothing Or objB Is Nothing Then Return False

        If objA.Code = objB.Code Then
            Try
                If objA.Scheme.Id = objB.Scheme.Id And objA.Scheme.Name = objB.Scheme.Name And objA.Scheme.Url = objB.Scheme.Url Then
                    Return True
                End If
            Catch ex As Exception
            End Try
        End If

        Return False
    End Operator
    Public Shared Operator <>(ByVal objA As [Class], ByVal objB As [Class]) As Boolean
        Return Not (objA = objB)
    End Operator
    ''' <summary>
    ''' Runtime types must match exactly, so a subclass never equals a [Class].
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        'Check for null values and compare run-time types.
        If obj Is Nothing OrElse Not Me.GetType Is obj.GetType Then
            Return False
        End If
        Dim c As [Class] = CType(obj, [Class])
        Return Me = c
    End Function

    <Fi2Element("code", 10)> _
    Public Property Code() As String
        Get
            Return Me.fi2class_codeField
        End Get
        Set(ByVal value As String)
            Me.fi2class_codeField = value
        End Set
    End Property

    <Fi2Element("scheme", 20)> _
    Public Property Scheme() As Scheme
        Get
            Return Me.fi2class_schemeField
        End Get
        Set(ByVal value As Scheme)
            Me.fi2class_schemeField = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return Code
    End Function

    ''' <summary>
    ''' The scheme is copied so that changing the clone's scheme leaves the original unchanged.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim item As [Class] = CType(Me.MemberwiseClone(), [Class])
        If Not Me.Scheme Is Nothing Then item.Scheme = Me.Scheme.Clone
        Return item
    End Function

End Class

Public Class ClassCollection
    Inherits Collection(Of [Class])

    ''' <summary>
    ''' A passed scheme replaces the one built from id.
    ''' </summary>
    Public Overloads Function Add(ByVal code As String, Optional ByVal id As String = Nothing, Optional ByVal guid As String = Nothing, Optional ByVal scheme As Scheme = Nothing) As [Class]
        Dim item As New [Class](code, id, guid)
        If Not scheme Is Nothing Then item.Scheme = scheme
        MyBase.Add(item)
        Return item
    End Function

End Class
