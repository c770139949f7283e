Imports System.Collections.ObjectModel
''' <summary>
''' Items are written as repeated fi2senderdata elements under Sender.
''' </summary>
Public Class SenderDataCollection
    Inherits Collection(Of SenderData)
End Class
