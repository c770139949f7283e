Public Class DeliveryDataCollection
    Inherits System.Collections.ObjectModel.Collection(Of DeliveryData)

    ''' <summary>
    ''' Stamps the entry with the local time now, of which only the date reaches the XML;
    ''' duplicate names are allowed.
    ''' </summary>
    Public Function Add(ByVal creator As String, ByVal name As String) As DeliveryData
        Dim lDeliveryData As DeliveryData = New DeliveryData
        lDeliveryData.Creator = creator
        lDeliveryData.Date = Now
        lDeliveryData.Name = name
        MyBase.Add(lDeliveryData)
        Return lDeliveryData
    End Function

End Class
