Imports Galberix.Fi2express.DeliverySpecificationMessage
Imports Galberix.Fi2express.Mediasupplymessage
Imports Galberix.Fi2express.Propertymessage
Imports Ionic.Zip

''' <summary>
''' One class, so the tests run one at a time: the validator, the log and the licence path are
''' shared state.
''' </summary>
Public Class MessageTests

    Private Shared ReadOnly Data As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")

    Private Shared Function TempFile(name As String) As String
        Dim dir = Path.Combine(Path.GetTempPath(), "fi2express-tests")
        Directory.CreateDirectory(dir)
        Return Path.Combine(dir, name)
    End Function

    <Fact>
    Public Sub PropertyMessageReadsFileAndWritesItBack()
        Dim msg = Propertymessage.Load(Path.Combine(Data, "property.xml"))
        Dim file = TempFile("property.xml")
        msg.Save(file)

        For Each m In {msg, Propertymessage.Load(file)}
            Assert.Equal("Pelrazo", m.Messageheader.Sender.SystemIdentity)
            Dim view = m.Messagedata.ViewList.Single()
            Assert.Equal("006", view.ViewId)
            Assert.Equal({"11", "12"}, view.ViewItems(0).ViewItems.Select(Function(v) v.Ref))
            Dim list = m.Messagedata.DataList
            Assert.Equal("Villa", list.Properties(0).Names(0).Text)
            Assert.Equal({"Kitchen", "Hall"}, list.Spaces.Select(Function(s) s.Name))
            Assert.Equal("BRA", list.Spaces(0).Areas(0).Title)
            Assert.Equal(12.5, list.Spaces(0).Areas(0).Value.Value)
            Assert.Equal("m2", list.Spaces(0).Areas(0).Value.Unit)
            Dim prop = list.Properties(0)
            Assert.Equal("S-10", prop.SysIds.Single().Id)
            Assert.Equal("fastighet", prop.SysIds(0).Usage)
            Assert.Equal({"TAXV", "1200000"}, {prop.Values.Single().Code, prop.Values(0).Value.Content})
            Assert.Equal("Klinker", list.Spaces(0).Values.Single().Value.Content)
            Assert.Equal("space", prop.ChildObjects.Single().ItemType)
            Assert.Equal("11", prop.ChildObjects(0).Ids(0).Id)
            Assert.Equal("prop", list.Spaces(0).ParentObjects.Single().ItemType)
            Assert.Equal("10", list.Spaces(0).ParentObjects(0).Ids(0).Id)
        Next
    End Sub

    <Fact>
    Public Sub MediaSupplyMessageReadsBackWhatWasWritten()
        Dim msg As New Mediasupplymessage()
        Dim node = msg.Messagedata.Supplynodes.Add()
        node.NodeIdentities.Add("N-7")
        Dim meas As New Measurement()
        meas.Quantities.Add(3.5, "m3")
        meas.Quantities.Add(2)
        node.MediaFigures.Add(meas)
        node.MediaFigures.Add(New MediaConsumption())
        msg.Messagedata.Supplynodes.Add().NodeIdentities.Add("N-8")
        Dim file = TempFile("media.xml")
        msg.Save(file)

        Dim back = CType(Messagebase.Load(file, GetType(Mediasupplymessage)), Mediasupplymessage)

        Assert.Equal(2, back.Messagedata.Supplynodes.Count)
        Assert.Equal("N-7", back.Messagedata.Supplynodes(0).NodeIdentities(0).ToString())
        Dim quantities = Assert.IsType(Of Measurement)(back.Messagedata.Supplynodes(0).MediaFigures(0)).Quantities
        Assert.Equal({3.5, 2.0}, quantities.Select(Function(q) q.Amount.Value))
        Assert.Equal("m3", quantities(0).Amount.Unit)
        Assert.IsType(Of MediaConsumption)(back.Messagedata.Supplynodes(0).MediaFigures(1))
        Assert.Equal("N-8", back.Messagedata.Supplynodes(1).NodeIdentities(0).ToString())
    End Sub

    <Fact>
    Public Sub ListReadsFileAndWritesItBack()
        Dim list = Galberix.Fi2express.Lists.List.Load(Path.Combine(Data, "list.xml"))
        Dim file = TempFile("list.xml")
        Assert.True(list.WriteXml(file))

        Dim back = Galberix.Fi2express.Lists.List.Load(file)

        Assert.Equal({"A", "B"}, back.Validationlist.Listitems.Select(Function(i) i.Value))
        Assert.Equal({"Office", "Housing"}, back.Validationlist.Listitems.Select(Function(i) i.Description))
    End Sub

    <Fact>
    Public Sub DeliveryMessageReadsBackWhatWasWritten()
        Dim msg As New Galberix.Fi2express.DeliveryMessage.DeliveryMessage()
        msg.Messageheader.Messageid = "M-1"
        msg.Messageheader.Version = "1.3"
        msg.Messageheader.Sender = New Sender() With {.SystemIdentity = "Tests"}
        Dim file = TempFile("delivery.xml")
        msg.Save(file)

        Dim back = Galberix.Fi2express.DeliveryMessage.DeliveryMessage.Load(file)

        Assert.Equal("M-1", back.Messageheader.Messageid)
        Assert.Equal("1.3", back.Messageheader.Version)
        Assert.Equal("Tests", back.Messageheader.Sender.SystemIdentity)
        back.Save(file)
        Assert.Equal(1, Galberix.Fi2express.DeliveryMessage.DeliveryMessage.Load(file).Messageheader.Sender.References.Count)

        Dim link As New DocumentLink() With {.Value = "http://docs.example/a.pdf"}
        Assert.Same(link, New Document() With {.DocumentValue = link}.DocumentValue)
    End Sub

    <Fact>
    Public Sub DeliverySpecificationMessageKeepsItsConstraints()
        Dim msg As New DeliverySpecificationMessage()
        msg.Messagedata.Constraints.Add(New NumericConstraint(0D, 100D))
        msg.Messagedata.Constraints.Add(New StringConstraint() With {.MaxLength = 20})
        msg.Messagedata.Constraints.Add(New ListConstraint("L-1", "A", "B"))
        Dim file = TempFile("spec.xml")
        msg.Save(file)

        Dim back = DeliverySpecificationMessage.Load(file)

        Dim numeric = Assert.IsType(Of NumericConstraint)(back.Messagedata.Constraints(0))
        Assert.Equal(100D, numeric.MaxValue)
        Assert.Equal(msg.Messagedata.Constraints(0).Id, numeric.Id)
        Assert.Equal(20, Assert.IsType(Of StringConstraint)(back.Messagedata.Constraints(1)).MaxLength)
        Dim list = Assert.IsType(Of ListConstraint)(back.Messagedata.Constraints(2))
        Assert.Equal("L-1", list.Id)
        Assert.Equal({"A", "B"}, list.Listvalues.Select(Function(v) CStr(v.Value)))
    End Sub

    <Fact>
    Public Sub ZipPackageHoldsTheMessageAndItsDocuments()
        Dim docs As New List(Of String)
        For Each name In {"a.txt", "b.txt"}
            Dim doc = TempFile(name)
            File.WriteAllText(doc, name)
            docs.Add(doc)
        Next
        docs.Add(TempFile("missing.txt"))
        Directory.CreateDirectory(TempFile("sub"))
        File.WriteAllText(TempFile("sub/a.txt"), "sub a")
        docs.Add(TempFile("sub/a.txt"))
        Dim msg As New Galberix.Fi2express.DeliveryMessage.DeliveryMessage()
        msg.Messageheader.Messageid = "Z-1"
        Dim package = TempFile("package.zip")

        msg.ZipPackage(package, "zipped.xml", docs)

        Using zip = ZipFile.Read(package)
            Dim names = zip.EntryFileNames.OrderBy(Function(n) n).ToList()
            Assert.Equal({"Documents/a.txt", "Documents/b.txt"}, names.Take(2))
            Assert.Equal(4, names.Count)
            Assert.EndsWith("sub/a.txt", names(2))
            zip("zipped.xml").Extract(TempFile("out"), ExtractExistingFileAction.OverwriteSilently)
        End Using
        Assert.Equal("Z-1", Galberix.Fi2express.DeliveryMessage.DeliveryMessage.Load(Path.Combine(TempFile("out"), "zipped.xml")).Messageheader.Messageid)
    End Sub

    <Fi2Serializable("fi2sample")>
    Public Class Fi2Sample
        Inherits ObjectBase
        <Fi2Attribute("choice")> Public Property Choice As DocumentChoiceType = DocumentChoiceType.fi2document_document
        <Fi2Element("kind", 1)> Public Property Kind As DocumentChoiceType?
        <Fi2Element("text", 2)> Public Property Text As String
    End Class

    Public Class FileSample
        Inherits ObjectBase
        <Fi2Collection("", "sysid", 1)> Public Property SysIds As New SysIdCollection
    End Class

    Private Shared Function RoundTrip(Of T As {ObjectBase, New})(obj As T, Optional text As String = Nothing) As T
        If text Is Nothing Then
            Dim sb As New Text.StringBuilder
            Using w = Xml.XmlWriter.Create(sb)
                w.WriteStartElement("x")
                obj.WriteXml(w)
                w.WriteEndElement()
            End Using
            text = sb.ToString()
        End If
        Dim back As New T
        Using r = Xml.XmlReader.Create(New StringReader(text))
            r.MoveToContent()
            back.ReadXml(r)
        End Using
        Return back
    End Function

    <Fact>
    Public Sub ObjectsReadBackWhatTheyWriteWhateverTheirNames()
        Assert.Equal("T", RoundTrip(New Fi2Sample() With {.Text = "T"}).Text)
        Dim files As New FileSample()
        files.SysIds.Add("S-1")
        Assert.Equal("S-1", RoundTrip(files).SysIds.Single().Id)

        ' An enum attribute left out keeps its value; an enum element is read into its property.
        Dim read = RoundTrip(New Fi2Sample(), "<x><fi2sample_kind>fi2document_document</fi2sample_kind></x>")
        Assert.Equal(DocumentChoiceType.fi2document_document, read.Choice)
        Assert.Equal(DocumentChoiceType.fi2document_document, read.Kind)

        Dim map = NamedStandardBase.GetOverrides(GetType(Element), "element")
        Assert.Equal("fi2element_name", map(GetType(Element), "Names").XmlElements(0).ElementName)
        Assert.Equal("fi2element_descr", map(GetType(Element), "Descriptions").XmlElements(0).ElementName)
    End Sub

    <Fact>
    Public Sub ValidatorPassesAValidMessageAndReportsAnEmptyId()
        Dim schema = "http://www.fi2.se/schemas/1.3 " & Path.Combine(Data, "delivery.xsd")
        Dim file = TempFile("valid.xml")
        Dim log = Path.ChangeExtension(file, ".log")
        If IO.File.Exists(log) Then IO.File.Delete(log)
        Dim msg As New Galberix.Fi2express.DeliveryMessage.DeliveryMessage(schema)
        msg.Messageheader.Messageid = "V-1"
        msg.Save(file, True)
        Assert.False(Validator.ValidateFile(file))
        Assert.False(IO.File.Exists(log))

        msg.Messageheader.Messageid = ""
        file = TempFile("invalid.xml")
        msg.Save(file, True)
        Assert.True(Validator.ValidateFile(file))
        Assert.Contains("fi2messageid", IO.File.ReadAllText(Path.ChangeExtension(file, ".log")))

        ' No schemaLocation: the file cannot be checked, and that is reported.
        Dim plain As New Galberix.Fi2express.DeliveryMessage.DeliveryMessage()
        plain.Save(file)
        Assert.True(Validator.ValidateFile(file, log))
        Assert.Contains("schemat", IO.File.ReadAllText(log))
    End Sub

    <Fact>
    Public Sub LicenceStaysInForce()
        Assert.False(IBLicenseProvider.ValidateLicens())
        Dim file = TempFile("unlicensed.xml")
        Call New Galberix.Fi2express.DeliveryMessage.DeliveryMessage().Save(file)
        Assert.Contains("(UNLICENSED)", IO.File.ReadAllText(file))

        Dim forged = TempFile("forged.lic")
        IO.File.WriteAllText(forged, "<IBLicense><Customer>Anyone</Customer></IBLicense>")
        Try
            Assert.Throws(Of ComponentModel.LicenseException)(Sub() Settings.LicensePath = forged)
        Finally
            Settings.LicensePath = Nothing
        End Try
        Assert.False(IBLicenseProvider.ValidateLicens())
    End Sub

    <Fact>
    Public Sub LoadRejectsMissingAndMalformedFilesAndSkipsUnknownElements()
        Dim load = Function(f As String) Galberix.Fi2express.DeliveryMessage.DeliveryMessage.Load(f)
        Assert.Throws(Of FileNotFoundException)(Function() load(TempFile("nothing-here.xml")))

        Dim file = TempFile("malformed.xml")
        Dim unknown = TempFile("unknown.xml")
        IO.File.WriteAllText(file, "<fi2deliverymessage xmlns=""http://www.fi2.se/schemas/1.3""><fi2messageheader>")
        Assert.Throws(Of InvalidOperationException)(Function() load(file))

        IO.File.WriteAllText(unknown, "<fi2deliverymessage xmlns=""http://www.fi2.se/schemas/1.3""><fi2unknown a=""1""/>" &
                             "<fi2messageheader><fi2messageid>U-1</fi2messageid></fi2messageheader></fi2deliverymessage>")
        Assert.Equal("U-1", load(unknown).Messageheader.Messageid)
    End Sub

End Class
