Imports System.Xml.Schema
Imports System.Xml
Imports System.IO
''' <summary>
''' All log state is shared, so only one validation may run at a time.
''' </summary>
Public Class Validator

    ' Displays any warnings or errors.
    Public Shared Function ValidateFile(ByVal filename As String) As Boolean
        Return ValidateFile(filename, Nothing)
    End Function
    Private Shared logPath As String = Nothing
    Private Shared logCount As Integer = 0
    Private Shared memStream As MemoryStream
    Private Shared logWriter As StreamWriter
    ''' <summary>
    ''' Returns True when anything was logged (errors, warnings or a schema failure), even with no
    ''' log path. Reader and load errors propagate to the caller.
    ''' </summary>
    Public Shared Function ValidateFile(ByVal filename As String, ByVal logPath As String) As Boolean
        BeginLog(logPath)
        Using xmlr As XmlReader = XmlReader.Create(filename)
            Dim doc As New XmlDocument()
            doc.Load(xmlr)
            Dim root = doc.DocumentElement
            ' Expects "namespace location" separated by one space, and only the first pair is
            ' used. A missing attribute yields "", so the index 1 lookup throws and is logged as a
            ' failure.
            Dim schemaref As String = root.GetAttribute("xsi:schemaLocation")
            ' schemaLocation="fi2express.xsd fi2express.txt"
            Dim schemaNamespace, schemaUrl As String

            Try
                schemaNamespace = schemaref.Split(" ")(0)
                schemaUrl = schemaref.Split(" ")(1)
                doc.Schemas.Add(schemaNamespace, schemaUrl)

                Dim eventHandler As ValidationEventHandler = New ValidationEventHandler(AddressOf ValidationEventHandler)
                ' Validate the doc, passing a reference to the schema.
                doc.Validate(eventHandler)
            Catch ex As Exception
                LogWrite("Filen gick inte verifera mot schemat")
            End Try

        End Using
        Return EndLog()
    End Function


    ''' <summary>
    ''' Text is gathered in memory and written to the file only at EndLog, and only if something was
    ''' logged, so a clean file leaves any existing log untouched.
    ''' </summary>
    Private Shared Sub BeginLog(ByVal path As String)
        ' Writes out and closes a log that a previous call left open.
        EndLog()
        logCount = 0
        logPath = Nothing
        logWriter = Nothing
        If path IsNot Nothing Then
            memStream = New MemoryStream
            logWriter = New StreamWriter(memStream)
            logWriter.AutoFlush = True
            logPath = path
        End If

    End Sub
    Private Shared Sub LogWrite(ByVal txt As String)
        ' Counted even without a writer, so the result still reports problems when no log path is
        ' given.
        logCount += txt.Length
        Try
            If logWriter IsNot Nothing Then
                logWriter.Write(txt)
                logWriter.Flush()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Shared Sub LogWriteLine(ByVal txt As String)
        logCount += txt.Length
        Try
            If logWriter IsNot Nothing Then
                logWriter.WriteLine(txt)
                logWriter.Flush()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Shared Function EndLog() As Boolean
        Dim retval As Boolean = False
        If logCount > 0 Then retval = True
        Try
            If logWriter IsNot Nothing Then
                If memStream.Position > 0 Then
                    Using writer As StreamWriter = New StreamWriter(logPath, False)
                        memStream.Seek(0, SeekOrigin.Begin)
                        ' Disposing the reader also closes memStream. Each later close sits in its
                        ' own Try so that one failure does not skip the rest.
                        Using reader As New StreamReader(memStream)
                            writer.Write(reader.ReadToEnd)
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
        Return retval
    End Function


    ' Display the validation errors.
    Private Shared Sub ValidationEventHandler(ByVal sender As Object, _
    ByVal e As ValidationEventArgs)
        Dim elem As String = ""
        Dim validationEx As XmlSchemaValidationException = DirectCast(e.Exception, XmlSchemaValidationException)
        ' Names the owning element with all its attributes, e.g. item (id="1", type="a").
        If validationEx.SourceObject.GetType Is GetType(XmlAttribute) Then
            ' Validatonfel i attributet
            Dim owner = CType(validationEx.SourceObject, XmlAttribute).OwnerElement
            elem = owner.Name
            If owner.Attributes.Count > 0 Then
                elem &= " ("
                For Each attrib As XmlAttribute In owner.Attributes
                    elem &= attrib.OuterXml & ", "
                Next
                If elem.EndsWith(", ") Then
                    elem = elem.Substring(0, elem.Length - 2)
                End If
                elem &= ")"
            End If
        ElseIf validationEx.SourceObject.GetType Is GetType(XmlElement) Then
            ' Validatonfel i elementet
            Dim oelem = CType(validationEx.SourceObject, XmlElement)
            ' Builds parent (attributes)/child, e.g. list (id="2")/item.
            If oelem.ParentNode IsNot Nothing Then
                elem = oelem.ParentNode.Name

                If oelem.ParentNode.Attributes IsNot Nothing Then
                    If oelem.ParentNode.Attributes.Count > 0 Then
                        elem &= " ("

                        For Each attrib As XmlAttribute In oelem.ParentNode.Attributes
                            elem &= attrib.OuterXml & ", "
                        Next
                        If elem.EndsWith(", ") Then
                            elem = elem.Substring(0, elem.Length - 2)
                        End If
                        elem &= ")"
                    End If
                    elem &= "/"

                End If
            End If
            elem &= oelem.Name
        End If
        ' The console gets only the message, while the log also gets the location.
        Select Case e.Severity
            Case XmlSeverityType.Error
                Console.WriteLine("Error: {0}", e.Message)
                LogWriteLine(String.Format("Error: {0} - {1}", elem, e.Message))
            Case XmlSeverityType.Warning
                Console.WriteLine("Warning {0}", e.Message)
                LogWriteLine(String.Format("Warning: {0} - {1}", elem, e.Message))
        End Select
    End Sub

End Class
