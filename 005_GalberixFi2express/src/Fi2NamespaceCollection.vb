Imports System.Collections.ObjectModel

''' <summary>
''' Prefixes for XmlSerializerNamespaces, keyed by XmlQualifiedName.Name, which holds the
''' prefix.
''' </summary>
Public NotInheritable Class Fi2NamespaceCollection
    Inherits KeyedCollection(Of String, System.Xml.XmlQualifiedName)

    Protected Overrides Function GetKeyForItem(item As System.Xml.XmlQualifiedName) As String
        Return item.Name
    End Function

    Private Overloads Function Add() As System.Xml.XmlQualifiedName

    End Function

    Private Overloads Function Add(ByVal item As System.Xml.XmlQualifiedName) As Object

    End Function

    ''' <summary>
    ''' A prefix already present makes the keyed collection throw ArgumentException, so check
    ''' Contains first.
    ''' </summary>
    Public Overloads Function Add(ByVal prefix As String, ByVal ns As String) As System.Xml.XmlQualifiedName
        ' The prefix goes in Name and the URI in Namespace, the form XmlSerializerNamespaces
        ' expects.
        Dim newXmlns As New System.Xml.XmlQualifiedName(prefix, ns)
        MyBase.Add(newXmlns)
        Return newXmlns
    End Function
End Class

Public NotInheritable Class Fi2Namespace
    Private mPrefix As String
    Private mNamespace As String

    Public Sub New()
    End Sub

    Public Sub New(prefix As String, ns As String)
        Me.mPrefix = prefix
        Me.mNamespace = ns
    End Sub

    Public Property Prefix As String
        Get
            Return mPrefix
        End Get
        Set(value As String)
            mPrefix = value
        End Set
    End Property

    Public Property [Namespace] As String
        Get
            Return mNamespace
        End Get
        Set(value As String)
            mNamespace = value
        End Set
    End Property
End Class
