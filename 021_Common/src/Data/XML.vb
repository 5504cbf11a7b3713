' Builds and reads a table-shaped XML format. A root element holds one element per table, each
' table holds Row elements, and each row stores its fields either as attributes (AttributeValue)
' or as child elements (TagValue). Manager keeps one XmlDocument plus a cursor made of the current
' table and the current row. Writers call AddTable, AddField, AddNew and then set Value, while
' readers load text through the string constructor or Source, pick a table with SetTable and walk
' the rows with EOF/MoveNext or Next. The storage mode is chosen at construction when writing, and
' it is read back from the SipVersion and TabVersion marker attributes when loading. The typed
' accessors all go through Value, and EntityConverter decodes character entities in string values
' or strips tag-like text.
Namespace Data
    Public Class XML
        Public Class Manager

            ''' <summary>
            ''' Nothing after Clear, when the string constructor got a null or empty string, or when
            ''' parsing failed; IsValid tests exactly this.
            ''' </summary>
            Private meXDoc As System.Xml.XmlDocument
            Private meRootNode As System.Xml.XmlNode
            ''' <summary>
            ''' Current table element, set by AddTable or SetTable and used by AddNew,
            ''' AddTabAttribute, Count and the row movers.
            ''' </summary>
            Private meActTab As System.Xml.XmlNode
            Private meActRow As System.Xml.XmlNode
            ''' <summary>
            ''' Storage mode of the whole document: chosen by the constructor when writing, derived
            ''' from the root's SipVersion attribute when loading. The Value setter decides by this
            ''' alone.
            ''' </summary>
            Private meVersion As XML.Version
            ''' <summary>
            ''' Mode found on the current table by SetTable; reads use child elements if either this
            ''' or meVersion is TagValue.
            ''' </summary>
            Private meActTabVersion As XML.Version
            ''' <summary>
            ''' Row position. Only SetTable sets -1, which marks that no row has been visited yet;
            ''' EOF and GetFieldValue use it to move to the first row on first use. After MoveNext
            ''' passes the last row it is not -1, so EOF stays True.
            ''' </summary>
            Private meRowNo As Integer
            ''' <summary>
            ''' Field names declared by AddField for the table AddTable last created; AddTable
            ''' empties the list.
            ''' </summary>
            Private meFields As New List(Of String)


            'Neu mit 13.4.2007:
            'XML mit Standard XML Werten (ev. Expl. kurze Datumswerte) erzeugen...
            Sub New()
                meXDoc = New System.Xml.XmlDocument()
                'Setzt TagValue als Standard fest:
                Init(XML.Version.TagValue)
            End Sub

            Sub New(ByVal inVersion As XML.Version)
                meXDoc = New System.Xml.XmlDocument()
                Init(inVersion)
            End Sub

            ''' <summary>
            ''' A null or empty string creates no document, so IsValid is False; a parse failure is
            ''' reported and also leaves IsValid False.
            ''' </summary>
            Sub New(ByVal inXML As String)
                If String.IsNullOrEmpty(inXML) = False Then
                    TrySetSource(inXML)
                End If
            End Sub

            Public ReadOnly Property RootNode() As System.Xml.XmlNode
                Get
                    Return meRootNode
                End Get
            End Property

            Public Sub Clear()

                ' Dropping the document makes IsValid False; meRowNo and meFields keep their
                ' values.
                meXDoc = Nothing
                meRootNode = Nothing
                meActTab = Nothing
                meActRow = Nothing
                meVersion = CType(0, XML.Version)
                meActTabVersion = CType(0, XML.Version)

            End Sub

            Private Sub Init(ByVal inVersion As XML.Version)

                meVersion = inVersion

                SetRootNode()

            End Sub

            ''' <summary>
            ''' The root is always named SipRoot. In TagValue mode it also gets SipVersion="1",
            ''' which CheckXMLVersion looks for to recognise tag mode when the text is loaded again.
            ''' </summary>
            Private Sub SetRootNode()

                meRootNode = GetNewNode("SipRoot")

                If meVersion = Version.TagValue Then
                    SetRootNodeVersion()
                End If

                meXDoc.AppendChild(meRootNode)

            End Sub
            ''' <summary>
            ''' CheckActTabVersion only checks that TabVersion exists, not its value.
            ''' </summary>
            Private Sub SetTabVersion(ByVal inTab As System.Xml.XmlNode)
                AddNodeAttribute(inTab, "TabVersion", "1")
            End Sub

            Private Sub SetRootNodeVersion()
                AddNodeAttribute(meRootNode, "SipVersion", "1")
            End Sub

            Private Function AddNode(ByVal inNode As System.Xml.XmlNode, ByVal inNodeName As String) As System.Xml.XmlNode

                Return inNode.AppendChild(GetNewNode(inNodeName))

            End Function

            Private Sub SetNodeValue(ByVal inNode As System.Xml.XmlNode, ByVal inChildNodeName As String, ByVal inChildValue As String)

                ' Throws a NullReferenceException when no child of that name exists, since
                ' GetChildNodeByName then returns Nothing.
                GetChildNodeByName(inNode, inChildNodeName).InnerText = inChildValue

            End Sub

            Private Function AddNodeAttribute(ByVal inNode As System.Xml.XmlNode, ByVal inAttributeName As String, ByVal value As String) As System.Xml.XmlNode

                Dim nodeAttr As System.Xml.XmlAttribute = meXDoc.CreateAttribute(inAttributeName)
                nodeAttr.Value = value
                inNode.Attributes.Append(nodeAttr)
                Return nodeAttr

            End Function

            Public Sub AddTabAttribute(ByVal inName As String, ByVal inVal As String)

                ' Acts on the current table and throws if no table has been added or selected.
                AddNodeAttribute(meActTab, inName, inVal)

            End Sub

            Public Function AddTable(ByVal inTabName As String) As Boolean

                Dim nodeTab As System.Xml.XmlNode = Nothing

                ' The new element is appended and then looked up again by name. The lookup returns
                ' the first child matching after trimming and lowercasing, so if the root already
                ' has a table of that name, the earlier one becomes current while the new empty
                ' one stays in the document.
                AddNode(meRootNode, inTabName)
                ' Field declarations belong to one table, so each new table starts with none.
                meFields.Clear()
                nodeTab = GetChildNodeByName(meRootNode, inTabName)
                If meVersion = Version.TagValue Then
                    SetTabVersion(nodeTab)
                End If

                meActTab = nodeTab

                Return True

            End Function

            Private Function GetAttribute(ByVal inNode As System.Xml.XmlNode, ByVal inAttributeName As String) As System.Xml.XmlAttribute

                'Try to get an attribute by total or relaxed match..
                Dim attr As System.Xml.XmlAttribute = inNode.Attributes(inAttributeName)  'try exact match first..
                ' An exact, case-sensitive lookup comes first; only if it misses are all
                ' attributes scanned with a lowercase comparison, so "sipversion" finds
                ' "SipVersion". Nothing is returned if neither matches.
                If attr Is Nothing Then
                    For Each xAttr As System.Xml.XmlAttribute In inNode.Attributes
                        If xAttr.Name.ToLower.Equals(inAttributeName.ToLower) Then
                            Return xAttr
                        End If
                    Next
                End If
                Return attr

            End Function

            Private Function CreateAttribute(ByVal inNode As System.Xml.XmlNode, ByVal inAttributeName As String) As System.Xml.XmlAttribute
                Dim attr As System.Xml.XmlAttribute = meXDoc.CreateAttribute(inAttributeName)
                inNode.Attributes.Append(attr)
                Return attr
            End Function

            Private Function GetChildNodeByName(ByVal inNode As System.Xml.XmlNode, ByVal inChildNodeName As String) As System.Xml.XmlNode

                ' Nothing is returned when no child matches. Names are compared after trimming and
                ' lowercasing, and the first match in document order wins, so a later sibling with
                ' the same name is never found.
                GetChildNodeByName = Nothing

                For Each xChildNode As System.Xml.XmlNode In inNode.ChildNodes
                    If xChildNode.Name.Trim.ToLower.Equals(inChildNodeName.Trim.ToLower) Then
                        Return xChildNode
                    End If
                Next

            End Function


            Private Function GetNewAttribute(ByVal inAttrName As String) As System.Xml.XmlNode
                Return meXDoc.CreateNode(System.Xml.XmlNodeType.Attribute, inAttrName, "")
            End Function

            Private Function GetNewNode(ByVal inNodeName As String) As System.Xml.XmlNode

                Return meXDoc.CreateNode(System.Xml.XmlNodeType.Element, inNodeName, "")

            End Function


            Public Sub AddNew()

                ' Throws if there is no current table. The new row becomes current, and each
                ' declared field is written as empty through the Value setter. As a result, every
                ' row carries all declared attributes or child elements even when no value is set
                ' later.
                Dim xNewNode As System.Xml.XmlNode = AddNode(meActTab, "Row")
                meActRow = xNewNode
                For Each fieldName As String In meFields
                    Value(fieldName) = ""
                Next

            End Sub

            ''' <summary>
            ''' Declares a field of the table just added: every row AddNew makes from then on holds
            ''' it, empty until a value is set.
            ''' </summary>
            Public Sub AddField(ByVal inFieldName As String)
                meFields.Add(inFieldName)
            End Sub

            ''' <summary>
            ''' Row-by-row reading: after SetTable the first row is current, so EOF is True only for
            ''' an empty table or after MoveNext has passed the last row.
            ''' </summary>
            Public ReadOnly Property EOF() As Boolean
                Get
                    If meActRow Is Nothing AndAlso meRowNo = -1 AndAlso meActTab IsNot Nothing Then MoveFirst()
                    Return meActRow Is Nothing
                End Get
            End Property

            Public Sub MoveNext()
                ' At the end of the table this does nothing, so repeated calls stay at EOF rather
                ' than throwing.
                If EOF Then Exit Sub
                meRowNo += 1
                meActRow = meActRow.NextSibling
            End Sub

            ''' <summary>
            ''' Throws if no table is current; for an empty table the row becomes Nothing, so EOF is
            ''' True.
            ''' </summary>
            Public Sub MoveFirst()

                'Added 13.4.2007
                meRowNo = 1
                meActRow = meActTab.FirstChild

            End Sub

            ''' <summary>
            ''' Throws when there is no current row. From the first row it moves to Nothing, and EOF
            ''' then reports True.
            ''' </summary>
            Public Sub MovePrevious()
                'Added 15.5.2019
                meRowNo -= 1
                meActRow = meActRow.PreviousSibling
            End Sub

            ''' <summary>
            ''' meRowNo counts every child node of the table, so it matches the last row's position
            ''' only when all children are rows.
            ''' </summary>
            Public Sub MoveLast()

                'Added 13.4.2007
                meRowNo = meActTab.ChildNodes.Count
                meActRow = meActTab.LastChild

            End Sub

            ''' <summary>
            ''' Suited to While oXM.Next loops: with no current row it starts at the first child,
            ''' otherwise it advances, and the result tells whether a row is now current. Because it
            ''' starts over whenever the row is Nothing, a Next after the end returns to the first
            ''' row. If EOF or a one-argument Value read ran first after SetTable, the first row is
            ''' already current and Next moves to the second.
            ''' </summary>
            Public Function [Next]() As Boolean

                'Added 13.4.2007
                If meActRow Is Nothing Then
                    meRowNo = 0
                    meActRow = meActTab.FirstChild
                Else
                    'move to next row..
                    meRowNo += 1
                    meActRow = meActRow.NextSibling
                End If

                Return (meActRow IsNot Nothing)

            End Function

            ''' <summary>
            ''' Default property, so oXM("Name") reads here; failures such as a missing current row
            ''' are reported and give "".
            ''' </summary>
            Default Public ReadOnly Property ValXml(ByVal inFieldName As String) As String

                Get

                    Try
                        ' In tag mode InnerXml keeps markup and escapes. For example, a stored
                        ' "a&b" comes back as "a&amp;b". In attribute mode the plain value is
                        ' returned.
                        Return GetFieldValue(inFieldName, True)      'You allways want here that HTML overhead will be returned !! 28.05.09
                    Catch ex As Exception
                        Common.Diagnostics.ErrorReporting.ReportError(ex)
                        Return ""
                    End Try

                End Get

            End Property

            ''' <summary>
            ''' Absent fields give "", and failures (for example no current row, which makes the
            ''' lookup throw) are reported and also give "".
            ''' </summary>
            Public Property Value(ByVal inFieldName As String) As String

                'Once called this property will always ask the current version..
                Get

                    Try
                        Return GetFieldValue(inFieldName, False)
                    Catch ex As Exception
                        Common.Diagnostics.ErrorReporting.ReportError(ex)
                        Return ""
                    End Try

                End Get

                Set(ByVal value As String)

                    Try

                        ' Writes use meVersion alone, while reads in GetFieldValue also accept a
                        ' table marked with TabVersion.
                        If meVersion = Version.AttributeValue Then

                            ' An existing attribute is found case-insensitively and overwritten,
                            ' so a name differing only in case updates that attribute instead of
                            ' adding another.
                            Dim xAttribute As System.Xml.XmlAttribute = GetAttribute(meActRow, inFieldName)

                            If xAttribute Is Nothing Then
                                xAttribute = CreateAttribute(meActRow, inFieldName)
                            End If

                            xAttribute.Value = value

                        Else

                            Dim xNode As System.Xml.XmlNode = GetChildNodeByName(meActRow, inFieldName)

                            If xNode Is Nothing Then
                                ' New child elements go under the current row. InnerText then
                                ' stores the value as text, escaping markup characters.
                                xNode = AddNode(ActRow, inFieldName)
                            End If

                            xNode.InnerText = value

                        End If

                    Catch ex As Exception
                        Common.Diagnostics.ErrorReporting.ReportError(ex)
                    End Try

                End Set

            End Property
            ''' <summary>
            ''' The default applies only when the field is absent; on an exception the getter still
            ''' returns "". Unlike the one-argument form, this path does not move to the first row
            ''' after SetTable, so EOF, Next or a one-argument read must come first.
            ''' </summary>
            Public Property Value(ByVal inFieldName As String, ByVal defaultValue As String) As String

                'Once called this property will always ask the current version..
                Get

                    Try
                        Return GetFieldValue(inFieldName, False, defaultValue)
                    Catch ex As Exception
                        Common.Diagnostics.ErrorReporting.ReportError(ex)
                        Return ""
                    End Try

                End Get

                Set(ByVal newValue As String)
                    Me.Value(inFieldName) = newValue
                End Set

            End Property
            Private Function GetFieldValue(ByVal inFieldName As String, ByVal returnXml As Boolean) As String
                If meActRow Is Nothing AndAlso meRowNo = -1 AndAlso meActTab IsNot Nothing Then MoveFirst() ' after SetTable the first row is current

                ' Child elements are read if either the document or the current table is marked as
                ' tag mode; otherwise the field is an attribute of the row. A field absent in the
                ' chosen form gives "".
                If meVersion = Version.TagValue Or meActTabVersion = Version.TagValue Then

                    Dim xNode As System.Xml.XmlNode = GetChildNodeByName(meActRow, inFieldName)

                    If xNode IsNot Nothing Then
                        If returnXml Then
                            Return xNode.InnerXml
                        Else
                            Return xNode.InnerText
                        End If
                    End If

                Else

                    Dim xAttr As System.Xml.XmlAttribute = GetAttribute(meActRow, inFieldName)

                    If xAttr IsNot Nothing Then
                        Return xAttr.Value
                    End If

                End If

                Return ""
            End Function
            Private Function GetFieldValue(ByVal inFieldName As String, ByVal returnXml As Boolean, ByVal defaultValue As String) As String

                If meVersion = Version.TagValue Or meActTabVersion = Version.TagValue Then

                    Dim xNode As System.Xml.XmlNode = GetChildNodeByName(meActRow, inFieldName)

                    If xNode IsNot Nothing Then
                        If returnXml Then
                            Return xNode.InnerXml
                        Else
                            Return xNode.InnerText
                        End If
                    End If

                Else

                    Dim xAttr As System.Xml.XmlAttribute = GetAttribute(meActRow, inFieldName)

                    If xAttr IsNot Nothing Then
                        Return xAttr.Value
                    End If

                End If

                Return defaultValue
            End Function
            ''' <summary>
            ''' An 8-character value is read as year, month and day at midnight, and a 14-character
            ''' value also as hours, minutes and seconds. Any other length, including an empty or
            ''' missing field, gives Date.MinValue without a report. A value of the right length
            ''' that does not parse is reported and gives the fixed fallback date in the Catch,
            ''' which differs from Date.MinValue.
            ''' </summary>
            Public Property ValDate(ByVal fieldName As String) As DateTime

                Get

                    Try

                        Dim xStr As String = Value(fieldName)

                        If xStr.Length = 8 Then
                            Return DateTime.ParseExact(xStr, "yyyyMMdd", Nothing)
                        ElseIf xStr.Length = 14 Then
                            Return DateTime.ParseExact(xStr, "yyyyMMddHHmmss", Nothing)
                        Else
                            Return Date.MinValue
                        End If

                    Catch ex As Exception
                        Common.Diagnostics.ErrorReporting.ReportError(ex)
                        Return New DateTime(1899, 1, 1)
                    End Try

                End Get

                Set(ByVal inVal As DateTime)
                    ' Always writes the 14-character form, so values read back with their time of
                    ' day.
                    Value(fieldName) = inVal.ToString("yyyyMMddHHmmss")
                End Set

            End Property
            Public Property ValStr(ByVal fieldName As String) As String
                Get
                    ' Decodes numeric entities and the five standard XML entities, so "&lt;" comes
                    ' back as "<".
                    Return EntityConverter.Convert(Value(fieldName), True)
                End Get
                Set(ByVal inVal As String)
                    Value(fieldName) = inVal
                End Set
            End Property
            Public Property ValStr(ByVal fieldName As String, ByVal defaultValue As String) As String
                Get
                    ' The default also passes through entity decoding, and this overload does not
                    ' move to the first row after SetTable.
                    Return EntityConverter.Convert(Value(fieldName, defaultValue), True)
                End Get
                Set(ByVal inVal As String)
                    Value(fieldName) = inVal
                End Set
            End Property

            Public Property ValStr(ByVal fieldName As String, ByVal convertEntities As Boolean) As String
                Get
                    ' Numeric entities are always decoded; the five named XML entities only when
                    ' convertEntities is True.
                    Return EntityConverter.Convert(Value(fieldName).ToString, convertEntities)
                End Get
                Set(ByVal inVal As String)
                    Value(fieldName) = inVal
                End Set
            End Property

            Public Property ValNum(ByVal fieldName As String) As Long
                Get

                    Try

                        Dim xStr As String = Value(fieldName)

                        ' An empty or missing field fails IsNumeric and gives 0 without a report.
                        If IsNumeric(xStr) Then
                            Return Long.Parse(xStr) 'IF SOMETHING ELSE IS RETURNED INSIDE THE XML THIS GET TRHOWS AN EXCEPTION..AND RETURNS 0!
                        Else
                            Return 0
                        End If

                    Catch ex As Exception
                        Common.Diagnostics.ErrorReporting.ReportError(ex)
                        Return 0
                    End Try

                End Get

                Set(ByVal inVal As Long)
                    Value(fieldName) = inVal.ToString
                End Set

            End Property
            Public Property ValInt(ByVal fieldName As String) As Integer
                Get

                    Try

                        Dim xStr As String = Value(fieldName)

                        ' Values beyond Integer range pass IsNumeric and then fail in
                        ' Integer.Parse, so they are reported and give 0.
                        If IsNumeric(xStr) Then
                            Return Integer.Parse(xStr) 'IF SOMETHING ELSE IS RETURNED INSIDE THE XML THIS GET TRHOWS AN EXCEPTION..AND RETURNS 0!
                        Else
                            Return 0
                        End If

                    Catch ex As Exception
                        Common.Diagnostics.ErrorReporting.ReportError(ex)
                        Return 0
                    End Try

                End Get

                Set(ByVal inVal As Integer)
                    Value(fieldName) = inVal.ToString
                End Set

            End Property

            Public Property ValBool(ByVal fieldName As String) As Boolean

                Get

                    '28012014/13 Converting boolean values properly (also zero and one)..
                    Dim xStr As String = Value(fieldName)
                    ' Only these six spellings are recognised. Any other value, including "" for a
                    ' missing field, falls through, and the getter returns Boolean's default
                    ' False.
                    If (xStr = "1") OrElse (xStr = "true") OrElse (xStr = "True") Then
                        Return True
                    ElseIf (xStr = "0") OrElse (xStr = "false") OrElse (xStr = "False") Then
                        Return False
                    End If

                End Get

                Set(ByVal inVal As Boolean)
                    ' Written in lowercase, which the getter accepts.
                    If inVal Then
                        Value(fieldName) = "true"
                    Else
                        Value(fieldName) = "false"
                    End If

                End Set

            End Property
            ''' <summary>
            ''' Convert.ToBoolean accepts only "True" or "False" in any letter case, so "1", "0" or
            ''' an empty value throw, are reported and give False.
            ''' </summary>
            Public Shared Function GetValueFromTabB(ByVal inXML As String, ByVal tabName As String, ByVal fieldName As String) As Boolean
                Try
                    GetValueFromTabB = System.Convert.ToBoolean(GetValueFromTab(inXML, tabName, fieldName))
                Catch ex As Exception
                    Common.Diagnostics.ErrorReporting.ReportError(ex)
                    Return False
                End Try

            End Function

            ''' <summary>
            ''' Convert.ToInt32 throws on an empty or non-numeric value, so a missing table or field
            ''' is reported and gives 0.
            ''' </summary>
            Public Shared Function GetValueFromTabN(ByVal inXML As String, ByVal tabName As String, ByVal fieldName As String) As Integer
                Try
                    GetValueFromTabN = System.Convert.ToInt32(GetValueFromTab(inXML, tabName, fieldName))
                Catch ex As Exception
                    Common.Diagnostics.ErrorReporting.ReportError(ex)
                    Return 0
                End Try

            End Function
            ''' <summary>
            ''' Parses the whole string on each call, takes the first row of the named table via
            ''' Next, and decodes entities through ValStr. Unparsable text, a missing table or an
            ''' empty table all give "".
            ''' </summary>
            Public Shared Function GetValueFromTab(ByVal inXML As String, ByVal tabName As String, ByVal fieldName As String) As String

                Dim oXM As New XML.Manager(inXML)
                Dim xValue As String = ""

                If oXM.IsValid Then
                    If oXM.SetTable(tabName) Then
                        If oXM.Next Then
                            xValue = oXM.ValStr(fieldName)
                        End If
                    End If
                End If

                GetValueFromTab = xValue

            End Function
            Public ReadOnly Property ActRow() As System.Xml.XmlNode
                Get
                    Return meActRow
                End Get
            End Property

            Public ReadOnly Property ActTab() As System.Xml.XmlNode
                Get
                    Return meActTab
                End Get
            End Property

            'Added 13.4.2007
            Public ReadOnly Property Count() As Long

                Get

                    ' Counts all child nodes of the table, not only Row elements; 0 when no table
                    ' is current.
                    If meActTab Is Nothing Then
                        Return 0
                    Else
                        Return meActTab.ChildNodes.Count
                    End If

                End Get

            End Property

            ''' <summary>
            ''' The row cursor is reset before the lookup, so even a failed call leaves no current
            ''' row. When the root exists but lacks the table, meActTab becomes Nothing and the
            ''' result is False. On success, the table's TabVersion is read so that tag-mode reads
            ''' work.
            ''' </summary>
            Public Function SetTable(ByVal inTabName As String) As Boolean

                'Added 13.4.2007
                meRowNo = -1
                meActRow = Nothing

                If Not (meRootNode Is Nothing) Then
                    meActTab = GetChildNodeByName(meRootNode, inTabName)
                    If Not meActTab Is Nothing Then
                        CheckActTabVersion()
                        Return True
                    End If
                End If

                Return False

            End Function

            ''' <summary>
            ''' Setting parses the text and replaces the whole document; a failure is reported and
            ''' leaves IsValid False.
            ''' </summary>
            Public Property Source() As String

                Get
                    Return meXDoc.InnerXml
                End Get

                Set(ByVal value As String)

                    TrySetSource(value)

                End Set

            End Property

            ''' <summary>
            ''' Without the root, the result holds only the tables' markup, dropping the root
            ''' element and its SipVersion marker. With more than one table, that is not a
            ''' single-rooted document.
            ''' </summary>
            Public Function GetSource(ByVal withRootNode As Boolean) As String

                If withRootNode Then
                    Return meXDoc.InnerXml
                Else
                    Return meXDoc.DocumentElement.InnerXml
                End If

            End Function

            Public ReadOnly Property IsValid() As Boolean

                Get
                    Return (Not meXDoc Is Nothing)
                End Get

            End Property

            Private Sub SetSource(ByVal inXML As String)

                ' Clearing first makes IsValid report False if LoadXml throws.
                meXDoc = Nothing
                Dim oDoc As New System.Xml.XmlDocument
                ' With no resolver, external DTDs and entities referenced by the text are not
                ' fetched.
                oDoc.XmlResolver = Nothing

                oDoc.LoadXml(inXML)

                meXDoc = oDoc

                meRootNode = meXDoc.DocumentElement

                ' The document mode comes from the loaded root; the per-table mode is read later
                ' by SetTable.
                CheckXMLVersion()

            End Sub

            Public Function TrySetSource(ByVal inXML As String) As Boolean

                Try
                    SetSource(inXML)
                    Return True
                Catch ex As Exception
                    Common.Diagnostics.ErrorReporting.ReportError(ex)
                    Return False
                End Try


            End Function

            Public ReadOnly Property XMLVersion() As Version

                Get
                    Return meVersion
                End Get

            End Property

            ''' <summary>
            ''' A root without SipVersion, looked up case-insensitively, means attribute mode; the
            ''' attribute's value is not checked.
            ''' </summary>
            Private Sub CheckXMLVersion()

                If GetAttribute(meRootNode, "SipVersion") Is Nothing Then
                    meVersion = XML.Version.AttributeValue
                Else
                    meVersion = XML.Version.TagValue
                End If


            End Sub
            Private Sub CheckActTabVersion()

                If GetAttribute(meActTab, "TabVersion") Is Nothing Then
                    meActTabVersion = XML.Version.AttributeValue
                Else
                    meActTabVersion = XML.Version.TagValue
                End If


            End Sub


            ''' <summary>
            ''' Returns quotes, apostrophes and "&amp;" unchanged, while "&lt;" and "&gt;" come out
            ''' as the text "&amp;lt;" and "&amp;gt;". For example, "a&amp;b&lt;c" becomes
            ''' "a&amp;amp;b&amp;amp;lt;c" before parsing and "a&amp;b&amp;lt;c" after.
            ''' </summary>
            Public Shared Function FormatToNonXML(ByVal inXML As String) As String

                'Try to make an ordinary stringwithout hurting parts..
                Dim tmpXml As String = ""
                Try
                    Dim xDoc As New System.Xml.XmlDocument
                    xDoc.XmlResolver = Nothing

                    ' Turns markup characters into entity text before parsing, so the input cannot
                    ' add elements under the wrapper root. "<" and ">" are escaped before "&", so they
                    ' come out as the entity text "&lt;" and "&gt;", which Objects.ToXML needs to put
                    ' the result inside an element.
                    inXML = inXML.Replace("<", "&lt;")
                    inXML = inXML.Replace(">", "&gt;")
                    inXML = inXML.Replace("&", "&amp;")
                    inXML = inXML.Replace("""", "&quot;")
                    inXML = inXML.Replace("'", "&apos;")

                    'Add a dummy root node..
                    xDoc.LoadXml("<xxx>" & inXML & "</xxx>")

                    tmpXml = xDoc.InnerText
                Catch ex As Exception
                    Common.Diagnostics.ErrorReporting.ReportError(ex)
                    ' On failure, the input is returned as already escaped by the Replace calls
                    ' above.
                    Return inXML
                End Try

                Return tmpXml

            End Function

            Public Overrides Function ToString() As String

                Try

                    ' With no document this throws, and the Catch returns a message instead of
                    ' XML.
                    Return meXDoc.InnerXml

                Catch ex As Exception

                    Common.Diagnostics.ErrorReporting.ReportError(ex)
                    Return "XML creation failed (" & ex.Message & ")"

                End Try

            End Function


        End Class


        ''' <summary>
        ''' AttributeValue stores fields as attributes of each Row, while TagValue stores them as
        ''' child elements of the Row.
        ''' </summary>
        Enum Version

            notSet = 4096
            AttributeValue = 1
            TagValue = 2

        End Enum

        Public Class EntityConverter

            'As results in the startup event are entity values which are numeric and they even are not allowed in xml
            'we need to convert XML entity values to their real string representations..

            Public Shared Function Convert(ByVal inStr As String, ByVal convertStdXMLEntities As Boolean) As String

                ' Numeric entities are decoded before the named ones. So "&amp;#65;" holds no "&#"
                ' in the first step and then becomes "&#65;" rather than "A".
                inStr = Convert(inStr)

                If convertStdXMLEntities = True Then

                    inStr = inStr.Replace("&lt;", "<")
                    inStr = inStr.Replace("&gt;", ">")
                    inStr = inStr.Replace("&amp;", "&")
                    inStr = inStr.Replace("&quot;", """")
                    inStr = inStr.Replace("&apos;", "'")

                End If

                Return inStr

            End Function

            Public Shared Function Convert(ByVal inStr As String) As String

                'Finds entities and tries to replace them with the converted character:
                Dim tmpEntity As String = ""
                Dim searchStartPos As Integer = 0
                Dim searchEndPos As Integer = 0
                Dim xCode As Integer = 0

                ' Each pass handles the first "&#" in the current text. Every pass replaces that
                ' entity with a shorter string or removes it, so the loop ends. The loop also
                ' stops at the first "&#" that has no ";" before whitespace or the end of the
                ' text, leaving that one and any later entities undecoded.
                While FindEntity(inStr, tmpEntity, searchStartPos, searchEndPos)

                    xCode = GetEntityAscCode(tmpEntity)

                    ' Codes above 0xFFFF become a surrogate pair via ConvertFromUtf32. A code of 0
                    ' or one outside the Unicode range is deleted.
                    If xCode > 0 AndAlso xCode <= &H10FFFF Then
                        Dim xChar As String = If(xCode > &HFFFF, Char.ConvertFromUtf32(xCode), System.Convert.ToChar(xCode).ToString)
                        ' String.Replace swaps every copy of this entity at once. For example,
                        ' "&#65;&#65;" becomes "AA" in a single pass.
                        inStr = inStr.Replace(tmpEntity, xChar.ToString)
                    Else
                        'Unsupported entity found - delete it
                        inStr = inStr.Replace(tmpEntity, "")

                    End If

                End While

                Return inStr

            End Function

            ''' <summary>
            ''' Expects text as FindEntity returns it, starting with "&amp;#" and ending with ";",
            ''' and returns 0 for anything it cannot read.
            ''' </summary>
            Public Shared Function GetEntityAscCode(ByVal inEntity As String) As Integer

                GetEntityAscCode = 0

                Dim xCode As Integer = 0
                Dim xStrCode As String = ""

                'Hexadecimal entity recognised..
                If inEntity.Substring(2, 1).ToLower.Equals("x") Then

                    ' Drops the leading "&#x" and the trailing ";". For example, "&#x41;" gives
                    ' "41", which parses as hex to 65.
                    xStrCode = inEntity.Substring(3, inEntity.Length - 4)

                    ' A sign or an empty code fails TryParse and leaves 0.
                    If Integer.TryParse(xStrCode, Globalization.NumberStyles.HexNumber, System.Windows.Forms.Application.CurrentCulture, xCode) Then
                        GetEntityAscCode = xCode
                    End If

                Else

                    If IsNumeric(inEntity.Substring(2, 1)) Then
                        ' Drops the leading "&#" and the trailing ";". For example, "&#65;" gives
                        ' "65". "&#;" and other non-digit forms return 0, so the caller deletes
                        ' them.
                        xStrCode = inEntity.Substring(2, inEntity.Length - 3)
                        If IsNumeric(xStrCode) Then
                            GetEntityAscCode = System.Convert.ToInt32(xStrCode)
                        End If
                    End If
                End If

            End Function

            ''' <summary>
            ''' Looks only from the first "&amp;#", and the entity runs to the next ";". Whitespace
            ''' before that ";" or reaching the end returns False. startPos and endPos are passed by
            ''' value, so the caller sees only entity and the result.
            ''' </summary>
            Public Shared Function FindEntity(ByRef inStr As String, ByRef entity As String, ByVal startPos As Integer, ByVal endPos As Integer) As Boolean

                'Diese Function spürt Standardentitäten auf..
                Dim xFind As Boolean = False
                Dim p1 As Integer = 0
                Dim xCurChar As String = ""

                p1 = inStr.IndexOf("&#")

                If p1 > -1 Then

                    Dim xChars As Char() = inStr.ToCharArray
                    For i As Integer = p1 To xChars.Length - 1

                        xCurChar = xChars(i)

                        If xCurChar = ";" Then
                            startPos = p1
                            endPos = i + 1
                            entity = inStr.Substring(startPos, endPos - startPos)
                            xFind = True
                            Exit For
                        ElseIf (xCurChar = vbCr) Or (xCurChar = vbLf) Or (xCurChar = vbTab) Or (xCurChar = " ") Then
                            Exit For
                        End If

                    Next


                End If

                Return xFind

            End Function

            Public Shared Function RemoveXMLTags(ByRef inStr As String) As String

                Dim searchStartPos As Integer = 0
                Dim p1 As Integer = -1
                Dim p2 As Integer = -1
                Dim foundTag As Boolean = False

                'replaces everything within < until > - to remove xml tags..
                Dim xStringBuilder As New Text.StringBuilder(inStr)

                foundTag = FindXMLTag(xStringBuilder, searchStartPos, p1, p2)

                While foundTag

                    ' Spans shorter than 50 characters are removed, and Replace drops every copy
                    ' of that span at once; for example, "a<b>c<b>" becomes "ac" in one pass. For
                    ' a longer span, all "<" and ">" in the text are removed instead, which leaves
                    ' no complete tag and ends the loop.
                    If p2 - p1 < 50 Then
                        xStringBuilder.Replace(xStringBuilder.ToString(p1, p2 - p1), "")
                    Else
                        xStringBuilder.Replace("<", "")
                        xStringBuilder.Replace(">", "")
                    End If

                    ' Scanning resumes where the removed span began, since the text before it
                    ' holds no complete tag.
                    searchStartPos = p1

                    If searchStartPos < 0 Then searchStartPos = 0

                    foundTag = FindXMLTag(xStringBuilder, searchStartPos, p1, p2)

                End While

                Return xStringBuilder.ToString

            End Function

            ''' <summary>
            ''' p1 follows the last "&lt;" before the first "&gt;" found from startAt, so in
            ''' "&lt;&lt;b&gt;" only "&lt;b&gt;" is taken, and a "&gt;" with no "&lt;" before it is
            ''' skipped. Without a complete pair the loop ends and the function returns False.
            ''' </summary>
            Private Shared Function FindXMLTag(ByRef str As System.Text.StringBuilder, ByVal startAt As Integer, ByRef p1 As Integer, ByRef p2 As Integer) As Boolean

                'Finds an xml tag and startAt and ends it..
                Dim tmpAsc As Integer

                p1 = -1
                p2 = -1

                For i As Integer = startAt To str.Length - 1
                    tmpAsc = System.Convert.ToInt32(str.Chars(i))
                    If tmpAsc = 60 Then 'by start tag we remember the position of found tag
                        p1 = i
                    ElseIf tmpAsc = 62 Then 'is endtag of our startTag - so we delete everything between p1 and p2 in the calling method
                        If p1 > -1 Then
                            p2 = i + 1
                            Return True
                        End If
                        'Else - ignore greater as's
                    End If
                Next

            End Function

        End Class


    End Class

End Namespace
