Public Class MessageTests

    <Fact>
    Public Sub DeliveryMessageReadsBackWhatWasWritten()
        Dim msg As New Galberix.Fi2express.DeliveryMessage.DeliveryMessage()
        msg.Messageheader.Messageid = "M-1"
        msg.Messageheader.Version = "1.3"
        Dim file As String = Path.Combine(Path.GetTempPath(), "fi2delivery-test.xml")
        msg.Save(file)

        Dim back = Galberix.Fi2express.DeliveryMessage.DeliveryMessage.Load(file)

        Assert.Equal("M-1", back.Messageheader.Messageid)
        Assert.Equal("1.3", back.Messageheader.Version)
    End Sub

End Class
