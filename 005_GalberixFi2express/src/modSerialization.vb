Imports System.Xml
Imports System.Xml.Serialization
Imports System.Collections.ObjectModel
Imports System.Collections

''' <summary>
''' Optional elements are written only when the value is not Nothing. They are read only when the
''' reader already sits on an element with that local name. Reads must follow the same order as the
''' writes.
''' </summary>
Module modSerialization

#Region "Theory"
    ' Serialization theory steps for Optional properties (usually objects but we also do some strings and integers).
    ' 
    ' No attributes needed or used.
    ' We're doing two things.  When writing the values, we first check to see if they exist.  When reading the values, we check to 
    ' see the calling object's LocalName, to see if the next value is of this type.
    ' 
    ' Write = WriteOptionalElement(writer, "property_name", propertyname)
    ' Private Property property_name as propertytype
    ' Read = ReadOptionalElement(reader, "property_name", new propertytype)

    ' Serialization theory steps for Arrays of Optional Strings
    ' No attributes needed.
    ' We're not doing any test against the underlying objects, as it is not needed.
    ' Arrays of Optional Strings do not have local wrapping name.
    ' 
    ' Write = WriteOptionalCollection(writer, "", "property_name", propertyname)
    ' Private Property property_name(0 To X) as String
    ' Read = ReadOptionalCollection(reader, "", "property_name", property_name, GetType(List(of string)))
#End Region

#Region "Serialize"
    ''' <summary>
    ''' Nothing writes no element, while an empty string writes an empty element, so a reader can
    ''' tell absent from empty.
    ''' </summary>
    Public Sub WriteOptionalStringElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As String)
        ' Write property "name" if property "value" is not null 
        If Not value Is Nothing Then writer.WriteElementString(name, value)
    End Sub
    ''' <summary>
    ''' The switch uses the short type name, so any type other than the four listed, such as Int64,
    ''' is read as a string. When the reader is on a different element it returns Nothing and does
    ''' not move, so the caller can try the next optional name.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadOptionalStringElement(ByVal reader As XmlReader, ByVal name As String, ByVal elementType As Type) As Object
        ' Read value "name" of property "element" if property value "elementType" is of type "string" (reference)
        If reader.LocalName = name Then
            Select Case elementType.Name
                Case "Boolean"
                    ' The ReadElementContentAs calls consume the whole element and throw if the
                    ' text is not valid for that XML Schema type.
                    Return reader.ReadElementContentAsBoolean()
                Case "DateTime"
                    Return reader.ReadElementContentAsDateTime()
                Case "Decimal"
                    Return reader.ReadElementContentAsDecimal()
                Case "Int32"
                    Return reader.ReadElementContentAsInt()
                Case Else
                    Return reader.ReadElementString(name)
            End Select
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' A required element is always written. Nothing becomes an empty element, so after a round
    ''' trip it reads back as "".
    ''' </summary>
    Public Sub WriteRequiredStringElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As String)
        ' Write "required" value. If "value" is not set, write an empty string
        writer.WriteElementString(name, If(value Is Nothing, "", value))
    End Sub
    ''' <summary>
    ''' This throws if the current element is not named name, so required elements must be read in
    ''' written order.
    ''' </summary>
    Public Sub ReadRequiredStringElement(ByVal reader As XmlReader, ByVal name As String, ByRef valuePlaceHolder As String)
        ' Read "required" value. 
        valuePlaceHolder = reader.ReadElementString(name)
    End Sub
    Public Sub WriteOptionalElement(ByVal writer As XmlWriter, ByVal name As String, ByVal value As Object)
        ' Write the object if it is not nothing
        If Not value Is Nothing Then
            writer.WriteStartElement(name)
            ' These types are written as typed text by WriteValue, for example True becomes
            ' "true". Every other type must expose writexml, which is called late-bound.
            If value.GetType.IsPrimitive Or value.GetType.Name = "String" Or value.GetType.Name = "DateTime" Or value.GetType.Name = "Decimal" Then
                writer.WriteValue(value)
            Else
                value.writexml(writer)
            End If
            writer.WriteEndElement()
        End If
    End Sub
    Public Sub ReadOptionalElement(ByVal reader As XmlReader, ByVal name As String, ByVal elementObject As Object, ByVal elementType As Type)
        Dim mObj As Object
        ' Read the object if it is the object name
        If reader.LocalName = name Then
            mObj = If(elementObject, elementType.Assembly.CreateInstance(elementType.FullName))
            mObj.readxml(reader)
            reader.Read()
        End If
    End Sub
    Public Sub ReadOptionalElement(ByVal reader As XmlReader, ByVal name As String, ByVal elementObject As Object)
        ReadOptionalElement(reader, name, elementObject, elementObject.GetType())
    End Sub

    ''' <summary>
    ''' A collection that is Nothing or empty writes nothing, not even the parent wrapper.
    ''' </summary>
    Public Sub WriteOptionalCollection(ByVal writer As XmlWriter, ByVal parentName As String, ByVal elementName As String, ByVal coll As IList)
        ' Only write elements if there are elments to be written. 

        ' Write Collections () as following
        ' xml parent (Parentname attribute informs if the name should be written
        '    element_child
        '    element_child
        ' end xml parent.
        If coll Is Nothing Then Exit Sub
        If coll.Count <= 0 Then Exit Sub

        ' Write strings as as following:
        ' If the xml element itself as element_string the parent name must be empty 
        '<parentname="">
        '   <elementname>item<elementname>
        '   <elementname>item<elementname>
        ' </parentname>

        If parentName.Length > 0 Then
            writer.WriteStartElement(parentName)
        End If
        Dim value As Object
        Dim mNoElementName As Boolean
        For Each value In coll
            mNoElementName = False
            If elementName = "" Or elementName Is Nothing Then mNoElementName = True
            ' Strings and generic-typed items are written as text elements through ToString.
            If value.GetType.IsGenericType Or value.GetType Is GetType(String) Then
                If Not mNoElementName Then
                    writer.WriteElementString(elementName, value.ToString)
                End If
            Else
                ' An object item
                If Not mNoElementName Then
                    writer.WriteStartElement(elementName)
                End If
                ' Find if the object has a writexml method
                Dim method = value.GetType().GetMember("writexml", Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
                If method.Length > 0 Then
                    value.writexml(writer)
                Else
                    Dim mSerializer As XmlSerializer
                    ' XmlSerializer writes its own root element, named after the type, inside the
                    ' elementName element.
                    mSerializer = New XmlSerializer(value.GetType)
                    mSerializer.Serialize(writer, value)
                End If
                If Not mNoElementName Then
                    writer.WriteEndElement()
                End If
            End If
        Next

        If parentName.Length > 0 Then
            writer.WriteEndElement()
        End If

    End Sub
    ''' <summary>
    ''' This reads consecutive sibling elements named elementName and stops at the first other name.
    ''' Each item's readxml must move the reader past that item, or the loop never ends.
    ''' </summary>
    Public Sub ReadOptionalCollection(ByVal reader As System.Xml.XmlReader, ByVal parentName As String, ByVal elementName As String, ByVal coll As System.Collections.IList, ByVal elementType As Type)
        Dim mObj As Object
        ' Everything OK for empty names.  List of strings is ok BUT not well documented as List of strings 
        ' is OK BUT only if the parent name (the ONE NAME for the complete list) is "", empty strings.

        If parentName.Length > 0 And reader.LocalName = parentName Then
            reader.Read()
        End If
        ' If the current element has another name, no items are added.
        Do Until reader.LocalName <> elementName
            mObj = elementType.Assembly.CreateInstance(elementType.FullName)
            mObj.readxml(reader)
            coll.Add(mObj)
        Loop
        If parentName.Length > 0 Then
            reader.Read()
        End If
    End Sub
    Public Sub WriteRequiredCollection(ByVal writer As XmlWriter, ByVal parentName As String, ByVal elementName As String, ByVal coll As IList)
    End Sub
    Public Sub ReadOptionalCollection(ByVal reader As System.Xml.XmlReader, ByVal parentName As String, ByVal elementName As String, ByVal coll As System.Collections.IList)
        ' The item type is taken from the runtime type's own generic arguments. A List(Of Foo)
        ' works, but a non-generic subclass of Collection(Of T) has none and fails here.
        ReadOptionalCollection(reader, parentName, elementName, coll, coll.GetType.GetGenericArguments()(0))
    End Sub

#Region "Generic Parent/Child Functions"

    ''' <summary>
    ''' Parents are written before children, as "x_parentobject" and "x_childobject" for elementName
    ''' "x", with no wrapper. The reader below must use the same order.
    ''' </summary>
    Public Sub WriteParentChildCollections(ByVal writer As System.Xml.XmlWriter, ByVal elementName As String, ByVal parentCollection As IList, ByVal childCollection As IList)
        WriteOptionalCollection(writer, "", elementName & "_parentobject", parentCollection)
        WriteOptionalCollection(writer, "", elementName & "_childobject", childCollection)
    End Sub
    Public Sub ReadParentChildCollections(ByVal reader As System.Xml.XmlReader, ByVal elementName As String, ByVal parentCollection As IList, ByVal childCollection As System.Collections.IList)
        ReadOptionalCollection(reader, "", elementName & "_parentobject", parentCollection)
        ReadOptionalCollection(reader, "", elementName & "_childobject", childCollection)
    End Sub

#End Region

#End Region

#Region "XMLAttributes"
    ''' <summary>
    ''' Only writes the attribute attributeName if value is not null.
    ''' </summary>
    ''' <param name="attributeName">Name of the XML attribute</param>
    ''' <param name="attributeValue">Value as an object (usually string)</param>
    Public Sub WriteOptionalAttribute(ByVal writer As System.Xml.XmlWriter, ByVal attributeName As String, ByVal attributeValue As Object)
        ' The type is compared by its full name string. Nothing writes no attribute.
        If Not attributeValue Is Nothing Then
            Dim mAttributeValueType As String = attributeValue.GetType.ToString
            Select Case mAttributeValueType
                Case GetType(Boolean).ToString
                    ' Xml Booleans must be lowcase
                    attributeValue = attributeValue.ToString.ToLower
                Case GetType(Double).ToString
                    ' Xml doubles are written in the invariant culture
                    Dim mTempValue As Double
                    If Double.TryParse(attributeValue, mTempValue) Then
                        ' Invariant formatting keeps "." as the decimal separator, so 2.5 is
                        ' written "2.5" even under a culture that shows "2,5".
                        attributeValue = mTempValue.ToString("", Globalization.CultureInfo.InvariantCulture)
                    End If
            End Select
            writer.WriteAttributeString(attributeName, attributeValue)
        End If
    End Sub

    ''' <summary>
    ''' Reads an attribute into a String type property
    ''' </summary>
    ''' <param name="reader">XML Reader</param>
    ''' <param name="attributeName">Name of the XML attribute that has to be read</param>
    ''' <param name="valuePlaceHolder">A reference to the String property where the return value from the Reader goes.</param>
    Public Sub ReadOptionalAttribute(ByVal reader As XmlReader, ByVal attributeName As String, ByRef valuePlaceHolder As String)
        ' Read attribute "attribute name" to the value in the defined parameter Strings.
        valuePlaceHolder = reader(attributeName)
    End Sub

    ''' <summary>
    ''' Returns an attribute 
    ''' </summary>
    ''' <param name="reader">XML Reader</param>
    ''' <param name="name">Name of the XML attribute that has to be read</param>
    Public Function ReadOptionalAttribute(ByVal reader As XmlReader, ByVal name As String) As Object
        Return reader(name)
    End Function
#End Region

#Region "Read"
#Region "Strings"
    ''' <summary>
    ''' Reads a String element into a Variable or Property.
    ''' <seealso Href="#SerialProps">Serialize Properties and elements</seealso>
    ''' </summary>
    ''' <param name="reader">XML Reader</param>
    ''' <param name="name">Name of the Xml element</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadOptionalStringElement(ByVal reader As System.Xml.XmlReader, ByVal name As String) As String
        ' Read value "name" of property "element"
        If reader.LocalName = name Then
            Return reader.ReadElementString(name)
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "Objects"
    ''' <summary>
    ''' Unlike the Sub overloads, this returns the new instance, or Nothing when the reader is on
    ''' another element. The type needs a public parameterless constructor.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadOptionalElement(ByVal reader As System.Xml.XmlReader, ByVal name As String, ByVal elementType As System.Type) As Object
        Dim mObj As Object = Nothing
        If reader.LocalName = name Then
            mObj = elementType.Assembly.CreateInstance(elementType.FullName)
            mObj.readxml(reader)
        End If
        Return mObj
    End Function
#End Region

#Region "Collection"


    ''' <summary>
    ''' The collection is created on the first item only, so no matching items returns Nothing, not
    ''' an empty collection.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadOptionalCollection(ByVal reader As System.Xml.XmlReader, ByVal name As String, ByVal itemName As String, ByVal collectionType As Type) As Object
        Dim mOptObjColl As Object = Nothing
        Dim mObj As Object

        If If(name Is Nothing, "", name).Length > 0 And reader.LocalName = name Then
            reader.Read()
        End If
        reader.MoveToContent()

        ' The loop also stops at an end tag or any non-element node.
        Do Until reader.LocalName <> itemName Or reader.MoveToContent <> XmlNodeType.Element
            If mOptObjColl Is Nothing Then
                mOptObjColl = collectionType.Assembly.CreateInstance(collectionType.FullName)
            End If

            ' A type deriving straight from Object, such as List(Of String), reads every item as a
            ' string. Otherwise the base type must be generic, and its argument gives the item
            ' type. For ClassCollection the base is Collection(Of [Class]), so items are [Class].
            Select Case collectionType.BaseType.Name
                Case "Object"
                    Dim mRes As String = reader.ReadElementContentAsString
                    ' Skipping whitespace lets the loop test see the next element.
                    reader.MoveToContent()
                    mOptObjColl.add(mRes)
                Case Else
                    ' Create a new instance of the item in the collection.
                    ' Add a String of value as item to the String Collection.
                    mObj = collectionType.Assembly.CreateInstance(collectionType.BaseType.GetGenericArguments()(0).FullName)
                    Select Case collectionType.BaseType.GetGenericArguments()(0).FullName
                        Case GetType(String).FullName
                            Dim stringvalue As String = reader.ReadElementContentAsString
                            reader.MoveToContent()
                            mOptObjColl.Add(stringvalue)
                        Case Else
                            If mObj.GetType.GetMember("readxml", Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).Length > 0 Then
                                mObj.readxml(reader)
                            Else
                                ' Written by XmlSerializer inside the item element, as WriteOptionalCollection does.
                                reader.ReadStartElement()
                                mObj = New XmlSerializer(mObj.GetType).Deserialize(reader)
                                reader.ReadEndElement()
                                reader.MoveToContent()
                            End If
                            mOptObjColl.Add(mObj)
                    End Select
            End Select
        Loop

        ' Consumes the wrapper end tag.
        If If(name Is Nothing, "", name).Length > 0 And reader.LocalName = name Then
            reader.Read()
        End If
        Return mOptObjColl
    End Function

#End Region

#Region "Content"
    ''' <summary>
    ''' Only a Text node is read. An element or CDATA node returns Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadOptionalContent(ByVal reader As XmlReader) As Object
        If reader.MoveToContent = XmlNodeType.Text Then
            Return reader.ReadString()
        Else
            Return Nothing
        End If
    End Function
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadOptionalContent(ByVal reader As XmlReader, ByVal contentType As Type) As Object
        If reader.MoveToContent = XmlNodeType.Text Then
            Select Case contentType.Name
                Case "Double"
                    ' ReadContentAsDouble parses XML Schema format, independent of the current
                    ' culture.
                    Return reader.ReadContentAsDouble()
                Case Else
                    Return reader.ReadString()
            End Select
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "Enums"
    ''' <summary>
    ''' Names are matched case-insensitively, and an unknown name throws. An absent element returns
    ''' 0, which is the same as a member whose value is 0.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ReadOptionalEnum(ByVal reader As XmlReader, ByVal name As String, ByVal elementEnum As Type) As Long
        Dim mEnum As Long
        If reader.LocalName = name Then
            Dim en As String
            en = reader.ReadElementString()
            mEnum = System.Enum.Parse(elementEnum, en, True)
            Return mEnum
        Else
            Return 0
        End If
    End Function

#End Region
#End Region

End Module
