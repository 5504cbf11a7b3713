' Holds a named, colour-styled group of synonyms that belongs to a Schema and reports its changes
' to that schema. Both constructors build a private FormatStyle, either copied from a given style
' or taken from the SynonymGroupTemplate defaults, and then register the group with the parent
' schema through AddItem. Name, visibility, style and membership changes raise the group's own
' events and, when a schema is set, the schema's matching Raise methods. Synonyms arrive through
' the edit dialog, text parsing or drag and drop. HandleDrop can move single synonyms or whole
' groups into this one, and GetAttributes writes name, visibility and colours to an attribute
' store.
Imports UO = BELTETO.UO
Imports TF = SIP.TextFormatting
Imports UI = System.Windows.Forms
Imports System.Drawing

Namespace BELTETO.TextHighlighting

    Public Class SynonymGroup
        Implements UO.IUserObject, UO.IUserObjectList(Of Synonym), UO.IASObject, UO.IUserDropTarget

#Region " Attributes "

        ''' <summary>
        ''' Owning schema; Nothing means the group is detached, and then no schema notifications are
        ''' raised anywhere in the class.
        ''' </summary>
        Protected m_schema As Schema
        ''' <summary>
        ''' Backing list; when the first constructor receives a list it stores that same list
        ''' object, so later changes made through the caller's reference appear here too.
        ''' </summary>
        Protected m_synonyms As List(Of Synonym)
        Protected m_name As String
        Protected m_visible As Boolean

#End Region

#Region " Constructors "

        ''' <summary>
        ''' A passed-in list is used as it is, and its synonyms are not announced through ItemAdded
        ''' or RaiseSynonymAdded. The style comes from the template defaults, and schema
        ''' registration happens last, so the schema receives a fully initialised group.
        ''' </summary>
        Public Sub New(ByVal parent As Schema, ByVal name As String, Optional ByVal synonyms As List(Of Synonym) = Nothing)
            If (synonyms Is Nothing) Then
                m_synonyms = New List(Of Synonym)
            Else
                m_synonyms = synonyms
            End If
            m_name = name

            m_visible = True
            SetStyleNew(Nothing)

            If Not (parent Is Nothing) Then
                m_schema = parent
                m_schema.AddItem(Me)
            End If
        End Sub

        ''' <summary>
        ''' Initialisiert eine neue Instanz der SynonymGroup-Klasse
        ''' </summary>
        ''' <param name="parent">Schema</param>
        ''' <param name="name">Name der Synonymgruppe</param>
        ''' <param name="style">FormatStyle</param>
        Public Sub New(ByVal parent As Schema, ByVal name As String, ByVal style As TF.FormatStyle)
            m_synonyms = New List(Of Synonym)

            m_name = name
            m_visible = True

            ' The given style is copied field by field with cloned colours rather than shared, so
            ' later edits to the caller's style object do not reach this group.
            SetStyleNew(style)

            If Not (parent Is Nothing) Then
                m_schema = parent
                m_schema.AddItem(Me)
            End If
        End Sub

        ''' <summary>
        ''' Builds a fresh FormatStyle each time. MayRaiseEvent is held False while the fields are
        ''' filled and set True only at the end, because m_style is a WithEvents field whose
        ''' StyleChanged is handled below.
        ''' </summary>
        Private Sub SetStyleNew(ByVal style As TF.FormatStyle)
            m_style = New TF.FormatStyle
            m_style.MayRaiseEvent = False
            If (style Is Nothing) Then
                ' Foreground and background are decided independently: with RandomForeColor True
                ' and RandomBackColor False, the group gets a random foreground and a clone of the
                ' template background.
                If SynonymGroupTemplate.RandomForeColor Then
                    m_style.ForeColor = TF.FormatColorRandomizer.FromRandom
                Else
                    m_style.ForeColor = SynonymGroupTemplate.ForeColor.CloneColor
                End If
                If SynonymGroupTemplate.RandomBackColor Then
                    m_style.BackColor = TF.FormatColorRandomizer.FromRandom
                Else
                    m_style.BackColor = SynonymGroupTemplate.BackColor.CloneColor
                End If
                m_style.Bold = SynonymGroupTemplate.Bold
                m_style.Underlined = SynonymGroupTemplate.Underlined
                m_style.StrikeOut = SynonymGroupTemplate.Strikeout
                m_style.Italic = SynonymGroupTemplate.Italic
            Else
                m_style.ForeColor = style.ForeColor.CloneColor
                m_style.BackColor = style.BackColor.CloneColor
                m_style.Bold = style.Bold
                m_style.Underlined = style.Underlined
                m_style.StrikeOut = style.StrikeOut
                m_style.Italic = style.Italic
            End If
            m_style.MayRaiseEvent = True
        End Sub

#End Region

#Region " Properties "

        Public Property Name() As String Implements UO.IUserObject.Name, UO.IASObject.Name
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                ' Only a real change is processed; assigning the current name raises nothing. The
                ' group's own PropertyChanged fires before the schema is told.
                If m_name <> value Then
                    m_name = value
                    onPropertyChanged()

                    If Not (m_schema Is Nothing) Then
                        m_schema.RaiseSynonymGroupNameChanged(Me)
                    End If
                End If
            End Set
        End Property

        Public Function GetDisplayName() As String Implements UO.IUserObject.GetDisplayName
            Return m_name
        End Function

        Public Overridable ReadOnly Property IsFromSearch() As Boolean Implements UO.IUserObject.IsFromSearch
            Get
                Return False
            End Get
        End Property

#Region " Visible "

        ''' <summary>
        ''' true: Synonymgruppe soll dargestellt werden
        ''' false: Synonymgruppe soll nicht dargestellt werden.
        ''' </summary>
        Public Property Visible() As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                ' The test is True exactly when the new value differs, e.g. m_visible True and
                ' value False gives True = True, so the change is applied.
                If (m_visible = Not value) Then
                    m_visible = value
                    onPropertyChanged()

                    If Not (m_schema Is Nothing) Then
                        m_schema.RaiseSynonymGroupVisibleChanged(Me)
                    End If
                End If
            End Set
        End Property

#End Region

#Region " Style "

        ''' <summary>
        ''' Because the field is WithEvents, replacing it through the Style setter also moves the
        ''' StyleChanged subscription to the new object. Whole replacement and in-place edits
        ''' therefore both end in RaiseSynonymGroupStyleChanged.
        ''' </summary>
        Protected WithEvents m_style As TF.FormatStyle

        Public Property Style() As TF.FormatStyle
            Get
                Return m_style
            End Get
            Set(ByVal value As TF.FormatStyle)
                ' The comparison is by reference, so a different object with identical values
                ' still counts as a change.
                If Not (m_style Is value) Then
                    m_style = value
                    onPropertyChanged()

                    If Not (m_schema Is Nothing) Then
                        m_schema.RaiseSynonymGroupStyleChanged(Me)
                    End If
                End If
            End Set
        End Property

#End Region

#Region " Schema "

        Public Property Schema() As Schema
            Get
                Return m_schema
            End Get
            Set(ByVal value As Schema)
                ' There is no equality check: assigning the current schema removes and re-adds the
                ' group. Assigning Nothing only detaches it, which HandleDrop uses after merging a
                ' group.
                If Not (m_schema Is Nothing) Then
                    m_schema.RemoveItem(Me)
                End If

                m_schema = value

                If Not (m_schema Is Nothing) Then
                    m_schema.AddItem(Me)
                End If
            End Set
        End Property

#End Region

#End Region

#Region " Funktionen "

        ''' <summary>
        ''' The setter replaces the entry directly and raises no event; an index outside the list
        ''' throws from List.
        ''' </summary>
        Public Default Property Item(ByVal index As Integer) As Synonym Implements UO.IUserObjectList(Of Synonym).Item
            Get
                Return m_synonyms(index)
            End Get
            Set(ByVal value As Synonym)
                m_synonyms(index) = value
            End Set
        End Property

        ''' <summary>
        ''' No duplicate check. The order is list first, then the schema notification, then
        ''' ItemAdded, so handlers of either notification already see the new item in the list.
        ''' </summary>
        Public Overridable Sub AddItem(ByVal item As Synonym) Implements UO.IUserObjectList(Of Synonym).AddItem
            m_synonyms.Add(item)

            If Not (m_schema Is Nothing) Then
                m_schema.RaiseSynonymAdded(item)
            End If

            RaiseEvent ItemAdded(item)
        End Sub

#Region " IUserObjectList "

        Public Function CreateNewItem() As Synonym Implements UO.IUserObjectList(Of Synonym).CreateNewItem
            ' The synonym starts with an empty expression, and the modal dialog's result is
            ' ignored; the synonym is returned either way.
            Dim syn = New Synonym(Me, "", False)
            syn.ShowDialog(True)

            Return syn
        End Function

        Public Function AddSynonym(ByVal expression As String) As Synonym
            Return New Synonym(Me, expression, False)
        End Function

        ''' <summary>
        ''' The synonyms are parsed without a group and then joined to this one through their Group
        ''' property, which also suits the drop handler.
        ''' </summary>
        Public Sub AddSynonymsFromText(ByVal text As String)
            Dim synoms = GetSynonymsFromText(text, Nothing)

            For Each s In synoms
                s.Group = Me
            Next
        End Sub

        ''' <summary>
        ''' Fully quoted text becomes one synonym, e.g. """big red""" gives "big red", and Trim
        ''' removes every leading and trailing quote. Otherwise the text is split on the delimiter
        ''' set, e.g. "big, red (car)" gives "big", "red" and "car".
        ''' </summary>
        Public Shared Function GetSynonymsFromText(ByVal text As String, Optional ByVal grp As SynonymGroup = Nothing) As List(Of Synonym)
            Dim synoms = New List(Of Synonym)
            If (text.StartsWith("""") And text.EndsWith("""")) Then
                text = text.Trim("""".ToCharArray)

                synoms.Add(New Synonym(grp, text, False))
            Else
                ' Consecutive delimiters produce empty pieces, which the loop below skips.
                Dim delim = " ;,.:+/()[]{}\'´`""".ToCharArray

                Dim s() As String
                s = text.Split(delim)

                For Each str As String In s
                    If Not (String.IsNullOrEmpty(str)) Then
                        synoms.Add(New Synonym(grp, str, False))
                    End If
                Next
            End If

            Return synoms
        End Function

        Public Sub RemoveItem(ByVal item As Synonym) Implements UO.IUserObjectList(Of Synonym).RemoveItem
            ' Events are raised even when the item was not in the list and Remove changed nothing.
            m_synonyms.Remove(item)

            If Not (m_schema Is Nothing) Then
                m_schema.RaiseSynonymRemoved(item)
            End If

            RaiseEvent ItemRemoved(item)
        End Sub

        Public Sub ClearItems() Implements UO.IUserObjectList(Of Synonym).ClearItems
            ' The list is copied before clearing so that removal notifications can still be raised
            ' one by one for every former item while the list is already empty.
            Dim items = m_synonyms.ToArray
            m_synonyms.Clear()

            For Each s In items
                If Not (m_schema Is Nothing) Then
                    m_schema.RaiseSynonymRemoved(s)
                End If
                RaiseEvent ItemRemoved(s)
            Next
        End Sub

        Public Function GetAllItems() As Synonym() Implements UO.IUserObjectList(Of Synonym).GetAllItems
            Return m_synonyms.ToArray
        End Function

        Public ReadOnly Property SynonymCount() As Integer
            Get
                Return m_synonyms.Count
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Fires when the current style object is edited in place, as opposed to replaced through
        ''' the Style setter.
        ''' </summary>
        Private Sub m_style_StyleChanged() Handles m_style.StyleChanged
            onPropertyChanged()

            If Not (m_schema Is Nothing) Then
                m_schema.RaiseSynonymGroupStyleChanged(Me)
            End If
        End Sub

#End Region

#Region " Events "

        Public Event ItemAdded(ByVal item As Synonym) Implements UO.IUserObjectList(Of Synonym).ItemAdded
        Public Event ItemRemoved(ByVal item As Synonym) Implements UO.IUserObjectList(Of Synonym).ItemRemoved
        Public Event PropertyChanged() Implements UO.IUserObject.PropertyChanged

#End Region

        ''' <summary>
        ''' In modal mode the dialog is disposed by Using and its result returned. In modeless mode
        ''' the dialog stays open and the function falls through, returning the default
        ''' DialogResult.None.
        ''' </summary>
        Public Function ShowDialog(ByVal showModal As Boolean) As UI.DialogResult Implements UO.IUserObject.ShowDialog
            Dim dlg = New SynonymGroupDialog(Me)
            If (showModal) Then
                Using dlg
                    Return dlg.ShowDialog
                End Using
            Else
                dlg.Show()
            End If
        End Function

#Region " IATTRIBUTESTORE "

        ''' <summary>
        ''' Only name, visibility and the two colours are written; the bold, italic, underline and
        ''' strikeout flags are not stored here.
        ''' </summary>
        Public Sub GetAttributes(ByVal store As UO.IAttributeStore) Implements UO.IASObject.GetAttributes
            store.SetAttribute("name", Name)
            store.SetAttribute("visible", Visible)

            store.SetAttribute("foreColor", m_style.ForeColor.WindowsColor)
            store.SetAttribute("backColor", m_style.BackColor.WindowsColor)
        End Sub

#End Region

#Region " Implemented events "

        Protected Sub onPropertyChanged()
            RaiseEvent PropertyChanged()
        End Sub

#End Region

        ''' <summary>
        ''' When isDrop is False the call is only a probe: it sets the effect and returns True for a
        ''' supported format without changing anything. Formats are checked in the order synonyms,
        ''' groups, then text, and the first match wins.
        ''' </summary>
        Public Function HandleDrop(ByVal isDrop As Boolean, ByVal data As UI.IDataObject, ByVal keystate As Integer, ByRef effect As UI.DragDropEffects) As Boolean Implements UO.IUserDropTarget.HandleDrop
            ' mögliche Drags:

            '   m_synonyms (Funktion: Schlüsselwörter verschieben)
            If data.GetDataPresent("Synonyms") Then
                If isDrop Then
                    Dim target = DirectCast(data.GetData("Synonyms", False), List(Of Synonym))
                    For Each syn In target
                        syn.Group = Me
                    Next
                End If
                effect = UI.DragDropEffects.Move

                Return True
            End If

            '   m_synonymGroups
            If data.GetDataPresent("SynonymGroups") Then
                If isDrop Then
                    Dim target = DirectCast(data.GetData("SynonymGroups", False), List(Of SynonymGroup))

                    For Each grp In target
                        ' The target group itself is skipped so that dropping it onto itself does
                        ' not empty and detach it.
                        If Not (grp.Equals(Me)) Then
                            ' GetAllItems returns an array copy, so reassigning each synonym's
                            ' group cannot disturb this loop even if that removes it from grp's
                            ' list; the emptied group is then detached from its schema.
                            For Each syn In grp.GetAllItems
                                syn.Group = Me
                            Next
                            grp.Schema = Nothing
                        End If
                    Next
                End If
                effect = UI.DragDropEffects.Move

                Return True
            End If

            '   Text
            If data.GetDataPresent(UI.DataFormats.Text) Then
                If isDrop Then
                    Dim text As String = CStr(data.GetData(UI.DataFormats.Text))
                    If Not String.IsNullOrEmpty(text) Then
                        AddSynonymsFromText(text)
                    End If
                End If

                ' Dropped text adds new synonyms and does not move anything, hence Copy rather
                ' than Move.
                effect = UI.DragDropEffects.Copy
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Same value as SynonymCount, exposed for the list interface.
        ''' </summary>
        Public ReadOnly Property Count() As Integer Implements UO.IUserObjectList(Of Synonym).Count
            Get
                Return m_synonyms.Count
            End Get
        End Property

        ''' <summary>
        ''' The copy is created in the same schema, so the constructor registers it there alongside
        ''' the original. It receives a copied style, and each synonym clones itself with the new
        ''' group as argument.
        ''' </summary>
        Function Clone() As SynonymGroup
            Dim sg = New SynonymGroup(Me.Schema, Name, Style)

            For Each s In GetAllItems()
                s.Clone(sg)
            Next

            Return sg
        End Function

    End Class

End Namespace
