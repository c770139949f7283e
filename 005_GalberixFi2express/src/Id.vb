Option Explicit On
Option Strict On
Imports System.Xml.Serialization

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"),  _
 System.SerializableAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class Id
    Inherits Galberix.Fi2express.IdentificationBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal id As String, Optional ByVal usage As String = Nothing, Optional ByVal owner As String = Nothing, Optional ByVal origin As String = Nothing)
        MyBase.New(id, usage, owner, origin)

    End Sub


    ''' <summary>
    ''' Gives the identifier text itself, or Nothing when no id was set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.Id
    End Function

End Class


Public Class IdCollection
    Inherits Collections.ObjectModel.Collection(Of Id)
    ''' <summary>
    ''' Each call builds and appends a new Id, so repeating the same id string adds a separate
    ''' entry; nothing checks for duplicates.
    ''' </summary>
    Public Overloads Function Add(ByVal id As String, Optional ByVal usage As String = Nothing, _
                        Optional ByVal owner As String = Nothing, Optional ByVal origin As String = Nothing) As Id
        Dim i As New Id(id, usage, owner, origin)
        MyBase.Add(i)
        Return i
    End Function

End Class
