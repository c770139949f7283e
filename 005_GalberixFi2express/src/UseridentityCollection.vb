Imports System.Collections.ObjectModel
''' <summary>
''' Each item is written as a separate fi2useridentity element under Sender.
''' </summary>
Public Class UseridentityCollection
    Inherits Collection(Of UserIdentity)
End Class
