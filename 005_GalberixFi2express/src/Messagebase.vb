Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Reflection.Assembly

''' <summary>
''' Names IBLicenseProvider as the license provider. The constructor also calls it directly.
''' </summary>
<LicenseProviderAttribute(GetType(IBLicenseProvider))> _
Public MustInherit Class Messagebase

    Private mMessageHeader As New Messageheader
    Private mSchemaLocation As String
    Private mNamespaces As Fi2NamespaceCollection

    Private mTargetNamespace As String = "http://www.fi2.se/schemas/1.3"
    Private mXsiNamespace As String = "http://www.w3.org/2001/XMLSchema-instance"

    Private Shared logPath As String = Nothing
    Private Shared memStream As MemoryStream
    Private Shared logWriter As StreamWriter
    Private Shared logCount As Integer = 0
    Private mStylesheetUrl As String

    ''' <summary>
    ''' The Boolean result is not used, so construction goes ahead without a license. It still
    ''' throws if a license file exists but cannot be decrypted or parsed.
    ''' </summary>
    Sub New()
        ' Här skall licens valideras
        IBLicenseProvider.ValidateLicens()

        mNamespaces = New Fi2NamespaceCollection()
    End Sub

    ''' <summary>
    ''' Registers the "xsi" prefix so the schemaLocation attribute is written with a declared
    ''' prefix.
    ''' </summary>
    Sub New(ByVal schemaLocation As String)
        Me.New()
        mSchemaLocation = schemaLocation
        mNamespaces.Add("xsi", mXsiNamespace)
    End Sub

    <XmlElementAttribute("fi2messageheader")> _
    Public Property Messageheader As Messageheader
        Get
            Return mMessageHeader
        End Get
        Set(ByVal value As Messageheader)
            mMessageHeader = value
        End Set
    End Property

    <XmlAttributeAttribute("schemaLocation", Namespace:="http://www.w3.org/2001/XMLSchema-instance")> _
    Public Property SchemaLocation As String
        Get
            Return mSchemaLocation
        End Get
        Set(ByVal value As String)
            ' Checked first because the keyed collection throws on a duplicate prefix, and the
            ' schema-location constructor has already added "xsi".
            If Not mNamespaces.Contains("xsi") Then
                mNamespaces.Add("xsi", mXsiNamespace)
            End If

            mSchemaLocation = value
        End Set
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property Namespaces As Fi2NamespaceCollection
        Get
            Return mNamespaces
        End Get
    End Property

    <XmlIgnore()> _
    Public Property StylesheetUrl As String
        Get
            Return mStylesheetUrl
        End Get
        Set(ByVal value As String)
            mStylesheetUrl = value
        End Set
    End Property

    ''' <summary>
    ''' Saves without writing a validation log.
    ''' </summary>
    Public Sub Save(ByVal filename As String)
        Save(filename, False)
    End Sub


    Public Sub Save(ByVal filename As String, ByVal enableLog As Boolean)
        SerializeMessage(filename, mStylesheetUrl, enableLog)
    End Sub

    ''' <summary>
    ''' objectType must be the concrete message type. A type that is not a Messagebase fails
    ''' when the result is converted on return.
    ''' </summary>
    Public Shared Function Load(ByVal filename As String, ByVal objectType As Type) As Messagebase
        Return DeserializeMessage(filename, objectType)
    End Function


    ''' <summary>
    ''' Serializes into memory first so the comment and stylesheet instruction can be placed in
    ''' the DOM before writing. The target file is created only to save the finished document.
    ''' </summary>
    Private Sub SerializeMessage(ByVal filename As String, Optional ByVal stylesheet As String = Nothing, Optional ByVal enableLog As Boolean = False)
        Dim ms As New MemoryStream()
        Dim xs As New XmlSerializer(Me.GetType())
        ' Passes the registered prefixes so the root element declares them.
        Dim xsn As New XmlSerializerNamespaces(mNamespaces.ToArray())
        xs.Serialize(ms, Me, xsn)
        ms.Position = 0

        Dim serXmlDoc As New XmlDocument
        serXmlDoc.Load(ms)

        Dim ver As System.Version = Reflection.Assembly.GetExecutingAssembly.GetName.Version
        Dim v As String = String.Join(".", CStr(ver.Major), CStr(ver.Minor), CStr(ver.Build))

        ' Reads and decrypts the license file again on every save.
        Dim license As IBLicense = IBLicenseProvider.GetLicense()

        Dim comment As XmlComment
        If license Is Nothing Then
            comment = serXmlDoc.CreateComment("Created using Fi2Express v. " & v & " © fi2 Förvaltningsinformation 2013 (UNLICENSED)")
        Else
            comment = serXmlDoc.CreateComment("Created using Fi2Express v. " & v & " © fi2 Förvaltningsinformation 2013 (Licensed to " & license.Customer & ")")
        End If
        ' Placed before the root element, after the XML declaration.
        serXmlDoc.InsertBefore(comment, serXmlDoc.DocumentElement)

        If stylesheet IsNot Nothing Then
            Dim p As XmlProcessingInstruction = _
                serXmlDoc.CreateProcessingInstruction("xml-stylesheet", _
        "type='text/xsl' href='" & stylesheet & "'")
            ' Inserted before the comment so the stylesheet instruction comes first. The URL
            ' is placed inside single quotes unescaped, so it must not contain a single quote.
            serXmlDoc.InsertBefore(p, comment)
        End If

        Using fs As New FileStream(filename, FileMode.Create)
            serXmlDoc.Save(fs)

            ' Closed before validation so the written content is complete when the file is read
            ' back.
            fs.Close()
        End Using

        If enableLog Then
            Dim fi = New FileInfo(filename)
            ' The log sits beside the saved file, e.g. out\msg.xml logs to out\msg.log.
            Dim logFilename = Path.ChangeExtension(fi.FullName, ".log")
            Validator.ValidateFile(filename, logFilename)
        End If
    End Sub

    ''' <summary>
    ''' Writes out and closes any open log first, then buffers new entries in memory until
    ''' EndLog.
    ''' </summary>
    Public Shared Sub BeginLog(ByVal path As String)
        EndLog()
        logCount = 0
        memStream = New MemoryStream
        logWriter = New StreamWriter(memStream)
        logWriter.AutoFlush = True
        logPath = path
    End Sub

    ''' <summary>
    ''' Does nothing when no log is open. Errors are swallowed so logging never stops the
    ''' caller.
    ''' </summary>
    Public Shared Sub LogWrite(ByVal txt As String)
        Try
            If logWriter IsNot Nothing Then
                ' Counts characters of the text only, not line breaks.
                logCount += txt.Length
                logWriter.Write(txt)
                logWriter.Flush()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub LogWriteLine(ByVal txt As String)
        Try
            If logWriter IsNot Nothing Then
                logCount += txt.Length
                logWriter.WriteLine(txt)
                logWriter.Flush()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The file is written only if something was logged, so an empty log creates no file.
    ''' Without BeginLog this only clears logPath.
    ''' </summary>
    Public Shared Sub EndLog()
        Try
            If logWriter IsNot Nothing Then
                ' After the auto-flushed writes the position sits at the end, so zero means
                ' nothing was logged.
                If memStream.Position > 0 Then
                    Using w As New StreamWriter(logPath, False)
                        memStream.Seek(0, SeekOrigin.Begin)
                        ' Disposing the reader also closes memStream before the explicit Close
                        ' below.
                        Using sr = New StreamReader(memStream)
                            w.Write(sr.ReadToEnd())
                        End Using
                    End Using
                End If

                Try
                    logWriter.Close()
                Catch ex As Exception

                End Try

                Try
                    memStream.Close()
                Catch ex As Exception

                End Try

                logWriter = Nothing
            End If
        Catch ex As Exception

        End Try
        logPath = Nothing
    End Sub

    ''' <summary>
    ''' Builds a location for the message: an attribute error shows the owning element with all
    ''' its attributes, and an element error shows parent (attributes)/element.
    ''' </summary>
    Public Shared Sub ValidationEventHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        Dim pos As String = ""
        ' Only XmlSchemaValidationException is expected here. Its SourceObject identifies the
        ' failing node.
        Dim ex = DirectCast(e.Exception, XmlSchemaValidationException)

        ' Exact type comparison, so nodes of derived types leave the position empty.
        If ex.SourceObject.GetType Is GetType(XmlAttribute) Then
            Dim el As XmlElement = DirectCast(ex.SourceObject, XmlAttribute).OwnerElement
            pos = el.Name
            If el.Attributes.Count > 0 Then
                pos &= " ("
                For Each attr As XmlAttribute In el.Attributes
                    pos &= attr.OuterXml & ", "
                Next
                If pos.EndsWith(", ") Then pos = pos.Substring(0, pos.Length - 2)
                pos &= ")"
            End If
        ElseIf ex.SourceObject.GetType Is GetType(XmlElement) Then
            Dim el As XmlElement = DirectCast(ex.SourceObject, XmlElement)
            If el.ParentNode IsNot Nothing Then
                pos = el.ParentNode.Name
                ' A document node has no Attributes collection, hence the check.
                If el.ParentNode.Attributes IsNot Nothing Then
                    If el.ParentNode.Attributes.Count > 0 Then
                        pos &= " ("
                        For Each attr As XmlAttribute In el.ParentNode.Attributes
                            pos &= attr.OuterXml & ", "
                        Next
                        If pos.EndsWith(", ") Then pos = pos.Substring(0, pos.Length - 2)
                        pos &= ")"
                    End If
                    pos &= "/"
                End If
            End If
            pos &= el.Name
        End If

        ' Printed to the console without a position. The log line includes it.
        Select Case e.Severity
            Case XmlSeverityType.Error
                Console.WriteLine("Error: {0}", e.Message)
                LogWriteLine(String.Format("Error: {0} - {1}", pos, e.Message))
            Case XmlSeverityType.Warning
                Console.WriteLine("Warning {0}", e.Message)
                LogWriteLine(String.Format("Warning: {0} - {1}", pos, e.Message))
        End Select
    End Sub

    ''' <summary>
    ''' The type's own attributes decide element namespaces, with an empty default namespace.
    ''' </summary>
    Friend Shared Function DeserializeMessage(ByVal filename As String, ByVal objectType As Type) As Messagebase
        Dim xs As New XmlSerializer(objectType, "")
        Using fs As New FileStream(filename, FileMode.Open), xr As New XmlTextReader(fs)
            ' Stops the reader from fetching external DTDs or entities.
            xr.XmlResolver = Nothing
            Dim ev As New XmlDeserializationEvents
            ' Unknown elements and attributes are skipped, so extra content in a file does not
            ' stop loading.
            ev.OnUnknownElement = AddressOf UnknownElement
            ev.OnUnknownAttribute = AddressOf UnknownAttribute
            ev.OnUnreferencedObject = AddressOf UnreferencedObject
            Dim o = xs.Deserialize(xr, ev)
            xr.Close()
            fs.Close()
            Return o
        End Using
    End Function

    ''' <summary>
    ''' Left empty so unknown content is ignored without notice.
    ''' </summary>
    Public Shared Sub UnknownElement(ByVal o As Object, ByVal e As System.Xml.Serialization.XmlElementEventArgs)
    End Sub

    Public Shared Sub UnknownAttribute(ByVal o As Object, ByVal e As System.Xml.Serialization.XmlAttributeEventArgs)
    End Sub

    Public Shared Sub UnreferencedObject(ByVal o As Object, ByVal e As System.Xml.Serialization.UnreferencedObjectEventArgs)
    End Sub

End Class
