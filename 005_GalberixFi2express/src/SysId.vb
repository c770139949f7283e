Option Explicit On
Option Strict On
Imports System.Xml.Serialization

''' <summary>
''' Same identifier shape as Id, with usage, owner and origin attributes, but without the ToString
''' override that Id has.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class SysId
    Inherits IdentificationBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal id As String, Optional ByVal usage As String = Nothing, Optional ByVal owner As String = Nothing, Optional ByVal origin As String = Nothing)
        MyBase.New(id, usage, owner, origin)
    End Sub

End Class

Public Class SysIdCollection
    Inherits Collections.ObjectModel.Collection(Of SysId)
    ''' <summary>
    ''' Each call appends a new SysId; the same id string may appear several times.
    ''' </summary>
    Public Overloads Function Add(ByVal id As String, Optional ByVal usage As String = Nothing, _
                         Optional ByVal owner As String = Nothing, Optional ByVal origin As String = Nothing) As SysId
        Dim i As New SysId(id, usage, owner, origin)
        MyBase.Add(i)
        Return i
    End Function

End Class
