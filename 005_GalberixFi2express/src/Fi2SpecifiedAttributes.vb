''' <summary>
''' Common base of every Fi2 attribute; it carries no data.
''' </summary>
<AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True), _
 DebuggerStepThrough()> _
Public Class Fi2GeneralAttribute
    Inherits Attribute

End Class
<DebuggerStepThrough(), _
 AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)> _
Public Class Fi2SpecifiedAttribute
    Inherits Fi2GeneralAttribute
    Public Name As String
    Sub New(ByVal name As String)
        Me.Name = name
    End Sub
End Class

''' <summary>
''' Limited to classes, although its base targets properties; the usage declared here is the one
''' that applies.
''' </summary>
<AttributeUsage(AttributeTargets.Class, AllowMultiple:=False, Inherited:=True), _
 DebuggerStepThrough()> _
Public Class Fi2SerializableAttribute
    Inherits Fi2SpecifiedAttribute
    Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub
End Class

<AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True), _
 DebuggerStepThrough()> _
Public Class Fi2AttributeAttribute
    Inherits Fi2SpecifiedAttribute
    Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub
End Class


<AttributeUsage(AttributeTargets.Property, AllowMultiple:=False, Inherited:=True), _
 DebuggerStepThrough()> _
Public Class Fi2ContentAttribute
    Inherits Fi2SpecifiedAttribute
    Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub
End Class

''' <summary>
''' Also allowed on fields. AllowMultiple and Inherited keep their defaults, False and True, which
''' match the siblings. Takes no name.
''' </summary>
<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property), _
 DebuggerStepThrough()> _
Public Class Fi2TextAttribute
    Inherits Fi2ContentAttribute
    Sub New()
        MyBase.New("")
    End Sub
End Class


<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property, AllowMultiple:=False, Inherited:=True), _
 DebuggerStepThrough()> _
Public Class Fi2ElementAttribute
    Inherits Fi2ContentAttribute
    ''' <summary>
    ''' Stays 0 when the one-argument constructor is used.
    ''' </summary>
    Public Order As Integer
    Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub
    Sub New(ByVal name As String, ByVal order As Integer)
        MyBase.New(name)
        Me.Order = order
    End Sub
End Class

<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property, AllowMultiple:=False, Inherited:=True), _
DebuggerStepThrough()> _
Public Class Fi2ChoiceAttribute
    Inherits Fi2ElementAttribute
    ''' <summary>
    ''' Both stay Nothing unless the four-argument constructor sets them, and ChoiceType may be
    ''' omitted there.
    ''' </summary>
    Public ChoiceName As String
    Public ChoiceType As String
    Sub New(ByVal name As String)
        MyBase.New(name)
    End Sub
    Sub New(ByVal name As String, ByVal order As Integer)
        MyBase.New(name)
        Me.Order = order
    End Sub
    Sub New(ByVal name As String, ByVal order As Integer, ByVal choiceName As String, Optional ByVal choiceType As String = Nothing)
        MyBase.New(name)
        Me.Order = order
        Me.ChoiceName = choiceName
        Me.ChoiceType = choiceType
    End Sub
End Class

<AttributeUsage(AttributeTargets.Field Or AttributeTargets.Property, AllowMultiple:=False, Inherited:=True), _
 DebuggerStepThrough()> _
Public Class Fi2CollectionAttribute
    Inherits Fi2ElementAttribute
    Public ItemName As String

    ''' <summary>
    ''' The collection name becomes Name and ItemName names each entry. Order stays 0 with this
    ''' constructor.
    ''' </summary>
    Sub New(ByVal collectionName As String, ByVal itemName As String)
        MyBase.New(collectionName)
        Me.ItemName = itemName
    End Sub
    Sub New(ByVal collectionName As String, ByVal itemName As String, ByVal order As Integer)
        MyBase.New(collectionName, order)
        Me.ItemName = itemName
    End Sub
End Class
