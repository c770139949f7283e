Imports System.Xml.Serialization
Imports System.Xml
Imports System.Reflection
Imports System.ComponentModel

Public MustInherit Class ObjectBase
    Implements IXmlSerializable

    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements IXmlSerializable.GetSchema
        Return Nothing
    End Function

    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Overridable Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements IXmlSerializable.ReadXml
        ' Attributes are read first, while the reader is still on the start element; the child
        ' loop below moves it off.
        Dim attrs() As Object = Me.GetType.GetCustomAttributes(GetType(Fi2SerializableAttribute), False)
        Dim elementName As String
        Dim ao As Fi2AttributeAttribute
        Dim s As String
        If attrs.Length > 0 Then
            s = DirectCast(attrs(0), Fi2SerializableAttribute).Name
        Else
            s = Me.GetType.Name.ToLower()
        End If
        Dim slist As SortedList

        slist = SkapaSorteradAttributlista(Me.GetType)
        For Each p As PropertyInfo In Me.GetType.GetProperties
            attrs = p.GetCustomAttributes(GetType(Fi2AttributeAttribute), False)
            If attrs.Length > 0 Then
                ao = DirectCast(attrs(0), Fi2AttributeAttribute)
                elementName = ao.Name
                Dim readValue As String
                Dim v As Object

                ' Every Fi2Attribute property is assigned from its attribute, whether or not the
                ' attribute was found; an enum whose attribute is missing keeps its value.
                readValue = ReadOptionalAttribute(reader, elementName)
                If p.PropertyType.IsEnum Then
                    ' Enum attributes are matched case-insensitively.
                    v = If(readValue Is Nothing, p.GetValue(Me, Nothing), [Enum].Parse(p.PropertyType, readValue, True))
                Else
                    Dim pt = p.PropertyType
                    Dim undt = Nullable.GetUnderlyingType(p.PropertyType)
                    ' For a Nullable(Of T) property, the inner type name is taken from FullName.
                    ' For example, "System.Nullable`1[[System.Double, mscorlib, ...]]" split on
                    ' "[" gives index 2 "System.Double, mscorlib, ...]]", and trimming "]" leaves
                    ' an assembly-qualified name that Type.GetType accepts.
                    If undt IsNot Nothing Then
                        Dim str = p.PropertyType.FullName
                        str = str.Split("["c)(2).Trim("]"c)
                        pt = System.Type.GetType(str)
                    End If
                    v = readValue
                    Select Case pt.Name
                        Case "Double"
                            If readValue IsNot Nothing Then
                                ' Swedish formatting is tried first, so "3,5" reads as 3.5. A text
                                ' such as "3.5" fails under sv-SE and is parsed again with en-US.
                                Try
                                    v = Double.Parse(readValue, New Globalization.CultureInfo("sv-SE"))
                                Catch ex As Exception
                                    v = Double.Parse(readValue, New Globalization.CultureInfo("en-US"))
                                End Try
                            End If
                        Case "Boolean"
                            If readValue IsNot Nothing Then
                                ' Boolean.Parse accepts only "True" or "False" in any case. A
                                ' value such as "1" throws.
                                v = Boolean.Parse(readValue)
                            End If
                        Case Else
                            v = readValue
                    End Select
                End If
                p.SetValue(Me, v, Nothing)
            End If
        Next p

        Dim attrib As Object
        ' An empty element has no children or end tag, so one Read steps past it and no content
        ' property is touched.
        If Not reader.IsEmptyElement Then
            reader.Read()
            ' Child elements are expected in ascending Order, the same sequence WriteXml produces.
            For Each attrib In slist
                Dim pair As DictionaryEntry = CType(attrib, DictionaryEntry)
                reader.MoveToContent()
                Dim p As PropertyInfo = CType(pair.Value, PropertyInfo)
                attrs = p.GetCustomAttributes(GetType(Fi2ContentAttribute), False)
                Dim contAttr As Fi2ContentAttribute
                Dim attrName As String
                If attrs.Length > 0 Then
                    contAttr = DirectCast(attrs(0), Fi2ContentAttribute)
                    attrName = ""

                    If contAttr.Name.Length > 0 Then
                        ' Names that already start with "fi2" are used unchanged. Otherwise the
                        ' type's base name is prefixed, as WriteXml does; for example, s =
                        ' "building" with Name "ids" gives "fi2building_ids".
                        If contAttr.Name.StartsWith("fi2") Then
                            attrName = contAttr.Name
                        Else
                            attrName = If(s.ToLower.StartsWith("fi2"), "", "fi2") + s + "_" + contAttr.Name
                        End If
                    End If
                    Dim attrType As String = contAttr.GetType.Name
                    Dim pt As Type = p.PropertyType
                    ' For a choice, the element's own name decides the enum member stored in the
                    ' ChoiceName property. The enum type is taken from that property's current
                    ' value, so it must not be Nothing.
                    If attrType = "Fi2ChoiceAttribute" Then
                        attrType = "Fi2ElementAttribute"
                        Dim chAttr As Fi2ChoiceAttribute = DirectCast(contAttr, Fi2ChoiceAttribute)
                        Dim choiceProperty As PropertyInfo = Me.GetType.GetProperty(chAttr.ChoiceName)
                        Dim p2 As Object = choiceProperty.GetValue(Me, Nothing)
                        Dim enumType As Type = p2.GetType()
                        attrName = reader.Name
                        Dim enumValue As Object = [Enum].Parse(enumType, attrName)
                        choiceProperty.SetValue(Me, enumValue, Nothing)
                        ' ChoiceType names a property whose value is the Type used to read this
                        ' element.
                        If chAttr.ChoiceType IsNot Nothing Then
                            Dim typeProperty As PropertyInfo = Me.GetType.GetProperty(chAttr.ChoiceType)
                            pt = typeProperty.GetValue(Me, Nothing)
                        End If
                    End If
                    Select Case attrType
                        Case "Fi2ElementAttribute"
                            Dim undt = Nullable.GetUnderlyingType(p.PropertyType)
                            If undt IsNot Nothing Then
                                Dim str = p.PropertyType.FullName
                                str = str.Split("["c)(2).Trim("]"c)
                                pt = System.Type.GetType(str)
                            End If
                            If (pt.IsEnum) Then
                                Dim v As Long
                                v = reader.ReadOptionalEnum(attrName, pt)
                                p.SetValue(Me, [Enum].ToObject(pt, v), Nothing)
                            ElseIf pt.IsPrimitive Or pt Is GetType(String) Or pt Is GetType(Date) Or pt Is GetType(Decimal) Or pt Is GetType(Object) Then
                                Dim v As Object
                                Select Case pt.Name
                                    Case "Boolean"
                                        v = reader.ReadOptionalStringElement(attrName, GetType(Boolean))
                                        p.SetValue(Me, v, Nothing)
                                    Case "DateTime"
                                        v = reader.ReadOptionalStringElement(attrName, GetType(Date))
                                        p.SetValue(Me, v, Nothing)
                                    Case "String"
                                        p.SetValue(Me, reader.ReadOptionalStringElement(attrName), Nothing)
                                    Case "Decimal"
                                        v = reader.ReadOptionalStringElement(attrName, GetType(Decimal))
                                        p.SetValue(Me, v, Nothing)
                                    Case "Int32"
                                        v = reader.ReadOptionalStringElement(attrName, GetType(Integer))
                                        p.SetValue(Me, v, Nothing)
                                    Case Else
                                        p.SetValue(Me, reader.ReadOptionalStringElement(attrName), Nothing)
                                End Select

                            Else
                                p.SetValue(Me, reader.ReadOptionalElement(attrName, pt), Nothing)
                            End If
                        Case "Fi2CollectionAttribute"
                            Dim collAttr As Fi2CollectionAttribute = DirectCast(contAttr, Fi2CollectionAttribute)
                            Dim itemName As String = ""
                            ' Without a container name, the items sit directly in the parent and
                            ' carry the prefixed item name. Inside a container, the item name is
                            ' used as given, such as "fi2_id".
                            If (attrName.Length = 0) Then
                                If (collAttr.ItemName.StartsWith("fi2")) Then
                                    itemName = collAttr.ItemName
                                Else
                                    itemName = If(s.ToLower.StartsWith("fi2"), "", "fi2") + s + "_" + collAttr.ItemName
                                End If
                            Else
                                itemName = collAttr.ItemName
                            End If
                            reader.MoveToContent()
                            ' When positioned on a wrapper element that differs from the item
                            ' name, step inside it so the reader is at the first item.
                            If reader.LocalName = attrName And (Not attrName = itemName) Then
                                reader.Read()
                                reader.MoveToContent()
                            End If
                            p.SetValue(Me, reader.ReadOptionalCollection(attrName, itemName, p.PropertyType), Nothing)
                        Case "Fi2TextAttribute"
                            Select Case p.PropertyType.Name
                                ' Double and Decimal text content is read as a typed value; all
                                ' other text is read as a string.
                                Case "Double", "Decimal"
                                    p.SetValue(Me, reader.ReadOptionalContent(p.PropertyType), Nothing)
                                Case Else
                                    p.SetValue(Me, reader.ReadOptionalContent(), Nothing)
                            End Select


                    End Select
                End If
                reader.MoveToContent()
                ' Reaching the parent's end tag ends the loop, so trailing properties with no
                ' element keep their current values.
                If reader.NodeType = XmlNodeType.EndElement Then Exit For
            Next
            ' Consumes the parent's end tag.
            reader.Read()
        Else
            reader.Read()
        End If
        reader.MoveToContent()
    End Sub

    ''' <summary>
    ''' Builds the child-element sequence keyed by Order. A property without an explicit Order gets
    ''' the previous key plus one; for example, Orders 10 then 0 give keys 10 and 11. The previous
    ''' key is the last one assigned, not the largest. Reflection does not return properties in a
    ''' fixed order, and SortedList.Add throws on a duplicate key. Two properties with equal Order,
    ''' or an auto key landing on an explicit one, therefore fail here.
    ''' </summary>
    Private Function SkapaSorteradAttributlista(ByVal typ As Type) As SortedList
        Dim maxOrder As Integer = 0
        Dim slist As New SortedList()
        For Each p As PropertyInfo In typ.GetProperties
            Dim attrs() As Attribute = p.GetCustomAttributes(GetType(Fi2ContentAttribute), False)
            If attrs.Length > 0 Then
                Dim contAttr As Fi2ContentAttribute = DirectCast(attrs(0), Fi2ContentAttribute)
                Dim attrName As String = contAttr.Name
                Dim xm As Integer = 0

                ' Only Fi2ElementAttribute and its subclasses supply an Order. Every other content
                ' attribute gets an automatic key.
                If contAttr.GetType() Is GetType(Fi2ElementAttribute) Or contAttr.GetType.IsSubclassOf(GetType(Fi2ElementAttribute)) Then
                    Dim elmAttr As Fi2ElementAttribute = DirectCast(contAttr, Fi2ElementAttribute)
                    xm = elmAttr.Order
                End If
                If (xm = 0) Then
                    If (maxOrder = 0) Then
                        xm = 1
                    Else
                        xm = maxOrder + 1
                    End If
                End If
                maxOrder = xm

                slist.Add(xm, p)
            End If
        Next
        Return slist
    End Function

    <EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Overridable Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements IXmlSerializable.WriteXml
        Dim attrs() As Object = Me.GetType.GetCustomAttributes(GetType(Fi2SerializableAttribute), False)
        Dim elementName As String
        Dim ao As Fi2AttributeAttribute
        Dim s As String
        If attrs.Length > 0 Then
            s = DirectCast(attrs(0), Fi2SerializableAttribute).Name
        Else
            s = Me.GetType.Name.ToLower()
        End If
        Dim slist As SortedList
        slist = SkapaSorteradAttributlista(Me.GetType)
        ' All attributes must be written before any child content, because XmlWriter does not
        ' allow an attribute after content.
        For Each p As PropertyInfo In Me.GetType.GetProperties
            attrs = p.GetCustomAttributes(GetType(Fi2AttributeAttribute), False)
            If attrs.Length > 0 Then
                ao = DirectCast(attrs(0), Fi2AttributeAttribute)
                elementName = ao.Name
                Dim v As Object
                v = p.GetValue(Me, Nothing)
                WriteOptionalAttribute(writer, elementName, v)
            End If
        Next p

        For Each attrib As Object In slist
            Dim pair As DictionaryEntry = CType(attrib, DictionaryEntry)
            Dim p As PropertyInfo = CType(pair.Value, PropertyInfo)
            attrs = p.GetCustomAttributes(GetType(Fi2ContentAttribute), False)
            If attrs.Length > 0 Then
                Dim specAttr As Fi2SpecifiedAttribute = DirectCast(attrs(0), Fi2SpecifiedAttribute)
                Dim attrName As String
                Select Case specAttr.GetType.Name
                    ' A choice element is named by the ToString of the enum value in the
                    ' ChoiceName property.
                    Case "Fi2ChoiceAttribute"
                        Dim chAttr As Fi2ChoiceAttribute = DirectCast(specAttr, Fi2ChoiceAttribute)
                        attrName = chAttr.ChoiceName
                        Dim choiceProperty As PropertyInfo = Me.GetType.GetProperty(attrName)
                        Dim p2 As Object = choiceProperty.GetValue(Me, Nothing)
                        Dim elementName2 As String = p2.ToString()
                        If (p.PropertyType.IsPrimitive Or p.PropertyType Is GetType(String)) Then
                            WriteOptionalStringElement(writer, elementName2, p.GetValue(Me, Nothing))
                        Else
                            WriteOptionalElement(writer, elementName2, p.GetValue(Me, Nothing))
                        End If

                    Case "Fi2ElementAttribute"
                        If specAttr.Name.ToLower.StartsWith("fi2") Then
                            attrName = specAttr.Name
                        Else
                            ' The "fi2" prefix is added only when the base name does not already
                            ' start with it.
                            attrName = If(s.ToLower.StartsWith("fi2"), "", "fi2") + s + "_" + specAttr.Name
                        End If
                        If (p.PropertyType.IsPrimitive Or p.PropertyType Is GetType(String)) Then
                            WriteOptionalStringElement(writer, attrName, p.GetValue(Me, Nothing))
                        Else
                            WriteOptionalElement(writer, attrName, p.GetValue(Me, Nothing))
                        End If
                    Case "Fi2CollectionAttribute"
                        Dim collAttr As Fi2CollectionAttribute = DirectCast(specAttr, Fi2CollectionAttribute)
                        Dim containerName As String = ""
                        ' An empty Name means no wrapper element; the items are then written with
                        ' the prefixed item name.
                        If (specAttr.Name.Length > 0) Then
                            If specAttr.Name.ToLower.StartsWith("fi2") Then
                                containerName = specAttr.Name
                            Else
                                containerName = If(s.ToLower.StartsWith("fi2"), "", "fi2") + s + "_" + specAttr.Name
                            End If
                        End If
                        Dim elmNm As String = ""
                        If containerName.Length = 0 Then
                            If collAttr.ItemName.StartsWith("fi2") Then
                                elmNm = collAttr.ItemName
                            Else
                                elmNm = If(s.ToLower.StartsWith("fi2"), "", "fi2") + s + "_" + collAttr.ItemName
                            End If
                        Else
                            elmNm = collAttr.ItemName
                        End If
                        Dim val As Object = p.GetValue(Me, Nothing)
                        If val IsNot Nothing AndAlso val.GetType.GetInterface("IList") Is Nothing Then
                            MsgBox("fel")
                        End If
                        WriteOptionalCollection(writer, containerName, elmNm, val)

                    Case "Fi2TextAttribute"
                        Dim txt = p.GetValue(Me, Nothing)
                        ' Text content is written only when the property is not Nothing.
                        If txt IsNot Nothing Then writer.WriteValue(txt)
                End Select

            End If
        Next

    End Sub

End Class
