' Represents one code list document and maps it to XML with XmlSerializer under the root element
' 'document'. Every Load overload ends in Load(Uri): a path or URI string is checked and
' converted, and an id plus folder becomes the id's file name resolved against the folder URI.
' WriteXml goes the other way, serializing to memory, adding an optional stylesheet instruction
' and a schema location attribute, then saving indented UTF-8 to a file. CodeExistsInList loads a
' list and searches its item tree depth-first.
Imports System.Xml

''' <summary>
''' Class representing a list (classlist or valuelist)
''' </summary>
''' <remarks></remarks>
<System.Xml.Serialization.XmlRoot("document")> _
Public Class List

    ''' <summary>
    ''' Not serialized; only the listId constructor sets it, so a list returned by Load has it
    ''' Nothing.
    ''' </summary>
    Private mListId As String
    Private mReferenceLists As New ReferenceListCollection
    ''' <summary>
    ''' Stays Nothing until set, in which case the serializer writes no metadata element.
    ''' </summary>
    Private mMetadata As Metadata
    Private mValidationlist As Validationlist = New Validationlist

    ''' <summary>
    ''' Empty constructor necessary for serialization.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    Public Shared Function CodeExistsInList(ByVal code As String, ByVal listId As String, Optional ByVal stringComparison As StringComparison = System.StringComparison.OrdinalIgnoreCase) As Boolean

        ' The list is loaded by id from the default value-list folder, and this result is not
        ' cached.
        Dim l As List = List.Load(listId, ListType.Valuelist)
        Dim found As Boolean = False

        ' Only the item tree is searched, not Validationlist.Value; an empty tree gives False.
        ' Example: code 'ab' with the default OrdinalIgnoreCase matches an item whose value is
        ' 'AB'.
        For Each li As Listitem In l.Validationlist.Listitems
            found = SearchListitems(code, li, stringComparison)
            If found Then
                Exit For
            End If
        Next

        Return found

    End Function

    Private Shared Function SearchListitems(ByVal code As String, ByRef li As Listitem, ByVal stringComparison As StringComparison) As Boolean

        ' An item whose Value is Nothing makes this Equals call throw NullReferenceException.
        If li.Value.Equals(code, stringComparison) Then
            Return True
        End If

        Dim found As Boolean = False
        ' Each item is checked before its children, and the first match anywhere ends the search.
        For Each subItem As Listitem In li.Listitems
            found = SearchListitems(code, subItem, stringComparison)
            If found Then
                Return found
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Identity/list id
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property ListId() As String
        Get
            Return mListId
        End Get
        Set(ByVal value As String)
            mListId = value
        End Set
    End Property

    Private mStylesheetUrl As String
    ''' <summary>
    ''' Not in the XML data; WriteXml emits it as an xml-stylesheet instruction, and Load never
    ''' reads it back.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property StylesheetUrl() As String
        Get
            Return mStylesheetUrl
        End Get
        Set(ByVal value As String)
            mStylesheetUrl = value
        End Set
    End Property

    ''' <summary>
    ''' Constructor taking the unique list id as input parameter.
    ''' </summary>
    ''' <param name="listId"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal listId As String)
        Me.New()
        Me.mListId = listId
    End Sub

    ''' <summary>
    ''' Metadata describing the list
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("metadata")> _
    Public Property Metadata() As Metadata
        Get
            Return Me.mMetadata
        End Get
        Set(ByVal value As Metadata)
            Me.mMetadata = value
        End Set
    End Property

    ''' <summary>
    ''' Reference list
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlArray("fi2referencelist"), System.Xml.Serialization.XmlArrayItem("fi2referencelist_item")> _
    Public Property ReferenceLists() As ReferenceListCollection
        Get
            Return mReferenceLists
        End Get
        Set(ByVal value As ReferenceListCollection)
            mReferenceLists = value
        End Set
    End Property

    ''' <summary>
    ''' Validation list containing the list itself
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlElement("validationlist")> _
    Public Property Validationlist() As Validationlist
        Get
            Return Me.mValidationlist
        End Get
        Set(ByVal value As Validationlist)
            Me.mValidationlist = value
        End Set
    End Property

    ''' <summary>
    ''' Serializes the List to an xml file according to the fi2validationlist og fi2referencelist schema.
    ''' </summary>
    ''' <param name="filename">Path and filename</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WriteXml(ByVal filename As String) As Boolean

        ' Serializing to memory first lets the result be reloaded into an XmlDocument, which can
        ' then take the processing instruction and attribute the serializer itself does not write.
        Dim s As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(List))
        Dim ms As New System.IO.MemoryStream
        s.Serialize(ms, Me)
        ms.Position = 0

        Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDocument
        xmlDoc.Load(ms)

        If Me.mStylesheetUrl IsNot Nothing Then
            ' Example: a StylesheetUrl of 'list.xsl' gives <?xml-stylesheet type='text/xsl'
            ' href='list.xsl'?> placed just before the root element.
            Dim xmlStylesheet As XmlProcessingInstruction = xmlDoc.CreateProcessingInstruction("xml-stylesheet", "type='text/xsl' href='" & Me.mStylesheetUrl & "'")
            xmlDoc.InsertBefore(xmlStylesheet, xmlDoc.DocumentElement)
        End If

        ' The schema location is added in the XML Schema instance namespace, pointing to a fixed
        ' schema address, only when the root has no attribute by this name.
        If xmlDoc.DocumentElement.Attributes("noNamespaceSchemaLocation") Is Nothing Then
            Dim xmlSchemaAttribute As XmlAttribute = xmlDoc.CreateAttribute("noNamespaceSchemaLocation", "http://www.w3.org/2001/XMLSchema-instance")
            xmlSchemaAttribute.Value = "http://www.fi2.se/schemas/1.22/fi2validationlist_002.xsd"
            xmlDoc.DocumentElement.Attributes.Append(xmlSchemaAttribute)
        End If

        Dim xws As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
        xws.Encoding = System.Text.Encoding.UTF8
        xws.Indent = True

        Using f As System.IO.FileStream = New System.IO.FileStream(filename, IO.FileMode.Create)
            Using xw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(f, xws)

                xmlDoc.Save(xw)

            End Using
            f.Close()
        End Using

        Return True

    End Function

    ''' <summary>
    ''' Loading a list from an absolute uri or file path
    ''' </summary>
    ''' <param name="listpath">Path to the list, either an absolute uri or an absolute file path</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Load(ByVal listpath As String) As List
        ' A string that is not an absolute URI is taken as a file path: FileInfo is built only to
        ' reject malformed paths, and its exception is wrapped in an ArgumentException.
        If Not System.Uri.IsWellFormedUriString(listpath, UriKind.Absolute) Then
            Try
                Dim fi As System.IO.FileInfo = New IO.FileInfo(listpath)
            Catch ex As Exception
                Throw New ArgumentException("Adressen till klass-/värdelistan är inte en giltig uri", ex)
            End Try
        End If
        ' An absolute file path becomes a file: URI; a relative path passes the check above but
        ' makes this constructor throw UriFormatException.
        Return Load(New Uri(listpath))
    End Function

    ''' <summary>
    ''' Loading a list of type ListType from the default Galberix ListUri
    ''' </summary>
    ''' <param name="listId">Id/identity of list to load</param>
    ''' <param name="type">Fi2express.ListType</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Shared Function Load(ByVal listId As String, ByVal type As Galberix.Fi2express.Lists.ListType) As List
        Dim listAddress As String = ""
        ' An unlisted type leaves the address empty; the folder check then turns it into '/',
        ' which is not an absolute URI, so an ArgumentException follows.
        Select Case type
            Case ListType.Classlist
                listAddress &= "http://www.fi2.se/classlist/"
            Case ListType.Valuelist
                listAddress &= "http://www.fi2.se/valuelist/"
        End Select
        Return Load(listId, listAddress)
    End Function

    ''' <summary>
    ''' Loading a list of type ListType from a specific ListUri
    ''' </summary>
    ''' <param name="listId">Id/identity of list to load</param>
    ''' <param name="folderAddress">Uri to folder holding class or value lists</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Load(ByVal listId As String, ByVal folderAddress As String) As List
        ' Fix for when no ending slash is present in folderAddress:
        '  "http://www.fi2.se/valuelist" => "http://www.fi2.se/valuelist/"
        If Not folderAddress Is Nothing AndAlso Not folderAddress.TrimEnd().EndsWith("/") Then
            ' Without the slash, resolving 'sfk.xml' against a folder ending in 'valuelist' would
            ' replace that last segment instead of going inside it.
            folderAddress &= "/"
        End If

        ' Validate that FolderAddress is a valid Uri
        If Not System.Uri.IsWellFormedUriString(folderAddress, UriKind.Absolute) Then
            ' Also reached for a Nothing folder address, since IsWellFormedUriString returns False
            ' for it.
            Throw New ArgumentException("Parametern 'FolderAddress' är inte en giltig uri")
        End If

        Dim folderUri As Uri = New Uri(folderAddress)

        ' Add ending ".xml" to listId if not present, e.g. "sfk" => "sfk.xml"
        Dim fileName As String = listId
        ' A Nothing listId throws NullReferenceException here. The check ignores case, so
        ' 'sfk.XML' stays as is while 'sfk' becomes 'sfk.xml'.
        If Not listId.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then
            fileName &= ".xml"
        End If

        ' Now the listUri is ready
        Dim listUri As Uri = New Uri(folderUri, fileName)

        Return Load(listUri)
    End Function

    Public Shared Function Load(ByVal listUri As Uri) As List

        Dim s As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(List))
        Dim retList As List
        Using fr As New System.Xml.XmlTextReader(listUri.AbsoluteUri)
            fr.DtdProcessing = DtdProcessing.Ignore
            ' Elements the classes do not map are passed over; a duplicate key within one keyed
            ' collection makes deserialization fail.
            retList = DirectCast(s.Deserialize(fr), List)

            fr.Close()
        End Using

        Return retList
    End Function

End Class
