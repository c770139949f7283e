Imports System.Xml.Serialization
Imports Galberix.Fi2express

'''<summary>
'''Represents a list item that is used as values for a <see cref="ListConstraint"></see> collection.
'''</summary>
<Fi2Serializable("fi2list_item")> _
Public Class ConstraintListValue
    Inherits ObjectBase


    Private mValue As String
    Private mDescription As String

    ''' <summary>
    ''' Child items nest the same type, so a list value can carry its own sub-list; it starts
    ''' empty rather than Nothing.
    ''' </summary>
    Private mListValues As New ConstraintListValueCollection


    '''<summary>
    '''Initialises a new instance of the <see cref="ConstraintListValue"></see> class
    '''</summary>	
    Public Sub New()
    End Sub

    '''<summary>
    '''Initialises a new instance of the <see cref="ConstraintListValue"></see> class
    '''</summary>
    '''<param name="val">Initial value</param>	        
    Public Sub New(ByVal val As String)
        Me.Value = val
    End Sub


'''<summary>
'''Gets/Sets the restriction value
'''</summary>	
    <Fi2Element("fi2list_value")> _
    Public Property Value() As Object
        Get
            Return mValue
        End Get
        Set(ByVal Value As Object)
            ' Non-string values are kept as their string form, so setting 5 reads back as "5"
            ' and the getter always returns a String or Nothing.
            mValue = CStr(Value)
        End Set
    End Property

    '''<summary>
    ''' Gets/Sets the description of the list value
    '''</summary>
    <Fi2Element("fi2list_description")> _
    Public Property Description() As Object
        Get
            Return mDescription
        End Get
        Set(ByVal Value As Object)
            mDescription = CStr(Value)
        End Set
    End Property

    ''' <summary>
    ''' Nested items use the same element name as their parent item, so the XML for a sub-list
    ''' repeats the fi2list_item shape.
    ''' </summary>
    <Fi2Collection("", "fi2list_item")> _
    Public Property Listvalues() As ConstraintListValueCollection
        Get
            Return mListValues
        End Get
        Set(ByVal Value As ConstraintListValueCollection)
            mListValues = Value
        End Set
    End Property
End Class


'''<summary>
'''Represents a constraint that restricts a value to a list of items.
''' </summary>
<Fi2Serializable("fi2listconstraint")> _
Public Class ListConstraint
    Inherits Constraint

    Private mListValues As New ConstraintListValueCollection

    Public Sub New()
        MyBase.New()

        ' Every constraint gets its own GUID id, so the id is unique without the caller
        ' supplying one.
        Me.Id = System.Guid.NewGuid.ToString()
    End Sub

    Public Sub New(ByVal id As String, ByVal ParamArray values As String())
        MyBase.New()

        ' A missing or empty id falls back to a generated GUID; comparing Nothing with "" is
        ' True in VB, so this test does not throw on Nothing.
        If id Is Nothing Or id = "" Then
            Me.Id = System.Guid.NewGuid.ToString()
        Else
            Me.Id = id
        End If
        ' The values passed after the id become the list's items, in order.
        mListValues = New ConstraintListValueCollection
        For Each value As String In values
            mListValues.Add(New ConstraintListValue(value))
        Next
    End Sub

    <Fi2Collection("", "fi2list_item")> _
    Public Property Listvalues() As ConstraintListValueCollection
        Get
            Return mListValues
        End Get
        Set(ByVal Value As ConstraintListValueCollection)
            mListValues = Value
        End Set
    End Property

End Class

'''<summary>
'''Represents a constraint based on a specific ValueType.
'''</summary>
<Fi2Serializable("fi2numericconstraint")> _
Public Class NumericConstraint
    Inherits Constraint

    ''' <summary>
    ''' Both bounds are zero until set, either by the two-argument constructor or by the
    ''' properties.
    ''' </summary>
    Private mMinValue As Decimal
    Private mMaxValue As Decimal

    '''<summary>
    '''Initialises a new instance of the type <see cref="NumericConstraint"></see> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Id = System.Guid.NewGuid.ToString()
    End Sub

    '''<summary>
    '''Initialises a new instance of the type <see cref="NumericConstraint"></see> class.
    ''' </summary>
    Public Sub New(ByVal minValue As Decimal, ByVal maxValue As Decimal)
        MyBase.New()
        ' The bounds are stored as given; the constructor does not compare minValue with
        ' maxValue.
        mMinValue = minValue
        mMaxValue = maxValue
        Me.Id = System.Guid.NewGuid.ToString()
    End Sub

    <Fi2Element("fi2constraint_minvalue")> _
    Public Property MinValue() As Decimal
        Get
            Return mMinValue
        End Get
        Set(ByVal Value As Decimal)
            mMinValue = Value
        End Set
    End Property

    <Fi2Element("fi2constraint_maxvalue")> _
     Public Property MaxValue() As Decimal
        Get
            Return mMaxValue
        End Get
        Set(ByVal Value As Decimal)
            mMaxValue = Value
        End Set
    End Property

End Class


'''<summary>
'''Represents a constraint based on a specific ValueType.
'''</summary>
<Fi2Serializable("fi2stringconstraint")> _
Public Class StringConstraint
    Inherits Constraint

    Private mMaxLength As Integer
    Private mPattern As String

    '''<summary>
    '''Initialises a new instance of the type <see cref="StringConstraint"></see> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Id = System.Guid.NewGuid.ToString()
    End Sub

    '''<summary>
    '''Initialises a new instance of the <see cref="StringConstraint"></see> class.
    ''' </summary>
    ''' <param name="maxLength">
    ''' Specifies the maximum number of characters that a value adhering to this constraint can consist of.
    ''' </param>
    ''' <param name="pattern">
    ''' A string containing a pseudo-regular expression that a value adhering to this constraint must conform to.
    ''' </param>
    Public Sub New(ByVal maxLength As Integer, ByVal pattern As String)
        MyBase.New()
        mMaxLength = maxLength
        ' The pattern is kept as text and is not compiled or checked here.
        mPattern = pattern
        Me.Id = System.Guid.NewGuid.ToString()
    End Sub

    '''<summary>
    '''Initialises a new instance of the <see cref="StringConstraint"></see> class.
    ''' </summary>
    ''' <param name="maxLength">Specifies the maximum number of characters that a value adhering to this constraint can consist of.</param>
    Public Sub New(ByVal maxLength As Integer)
        ' A length-only constraint leaves Pattern as Nothing.
        Me.New(maxLength, Nothing)
    End Sub

    '''<summary>
    '''Initialises a new instance of the <see cref="StringConstraint"></see> class.
    ''' </summary>
    ''' <param name="pattern">A string containing a pseudo-regular expression that a value adhering to this constraint must conform to.</param>
    Public Sub New(ByVal pattern As String)
        ' A pattern-only constraint leaves MaxLength at 0, the same as the parameterless
        ' constructor.
        Me.New(0, pattern)
    End Sub

    '''<summary>
    '''Specifies the maximum number of characters that a value adhering to this constraint can consist of.
    ''' </summary>
    <Fi2Element("fi2constraint_maxlength")> _
    Public Property MaxLength() As Integer
        Get
            Return mMaxLength
        End Get
        Set(ByVal Value As Integer)
            mMaxLength = Value
        End Set
    End Property

    '''<summary>
    '''A string containing a pseudo-regular expression that a value adhering to this constraint must conform to.
    ''' </summary>
    <Fi2Element("fi2constraint_pattern")> _
    Public Property Pattern() As String
        Get
            Return mPattern
        End Get
        Set(ByVal Value As String)
            mPattern = Value
        End Set
    End Property

End Class
