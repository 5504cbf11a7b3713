' Keeps a highlighting schema, a list of synonym groups that is saved to and loaded from ".inavhl"
' files, and a shared default schema that is created or loaded on first access. Group and synonym
' objects report their changes through the Friend Raise methods, which mark the schema dirty, bump
' the change counter and, when auto-save is on and a file name is set, write the whole file
' straight away. Synonyms added by a search are tracked by group and can be dropped or kept on
' save, and their styles are remembered by expression for later reuse. The schema can also be
' merged from another file, exchanged in INAVAS format and edited in a reusable dialog.
Option Explicit On
Option Strict On

Imports BeltetoTextSearch
Imports SIP.TextFormatting
Imports BELTETO.TextHighlighting

Namespace BELTETO.TextHighlighting

    Public Class Schema
        Implements BELTETO.UO.IASObject
        Implements BELTETO.UO.IUserObjectList(Of SynonymGroup)

#Region " Variables "

        Protected m_SynonymGroups As New List(Of SynonymGroup)
        ''' <summary>
        ''' Maps a synonym expression to the style it had when its search-derived group was removed,
        ''' so AddSynonymGroup can give a re-added expression its old style.
        ''' </summary>
        Protected m_oldSynonyms As New Dictionary(Of String, SIP.TextFormatting.FormatStyle)
        Protected m_name As String
        Protected m_fileName As String
        Protected m_dirty As Boolean
        Protected m_autoSave As Boolean = True
        ''' <summary>
        ''' Set to True only while Save(fileName, isUserClick) writes the file.
        ''' </summary>
        Protected m_dontReload As Boolean
        Protected m_dialog As SchemaDialog
        ''' <summary>
        ''' Shared cache behind Default, replaced by SetDefaultSchema.
        ''' </summary>
        Private Shared defaultSchema As Schema

#End Region

#Region " Overrides "

        Public Delegate Sub DefaultSchemaChangedEventHandler()

#End Region

#Region " Properties "

        Public Shared ReadOnly Property [Default]() As Schema
            Get
                ' Lazy setup: the file saved in the options wins, then the default path; if the
                ' file exists it is loaded, otherwise a numbered new file is created and saved.
                If defaultSchema Is Nothing Then
                    Dim schemaFile As String = ""
                    schemaFile = INavOptions.ExtendedInterface.Default.TextHighlightingSchemaFile
                    If (String.IsNullOrEmpty(schemaFile)) Then schemaFile = GetDefaultSchemaFile()

                    If (Not String.IsNullOrEmpty(schemaFile)) And IO.File.Exists(schemaFile) Then
                        LoadSchema(schemaFile)
                    Else
                        CreateNewSchema()
                    End If
                End If
                Return defaultSchema
            End Get
        End Property

        Public Shared Sub CreateNewSchema()
            'create new schema
            Dim file As String = GetNewFileName("Schema%%.inavhl")
            Dim sch As New Schema()
            sch.FileName = file
            sch.Save()
            SetDefaultSchema(sch)
        End Sub

        Public Shared Sub LoadSchema(ByVal fileName As String)
            ' Load returns an empty schema bound to the file name when the file does not exist.
            Dim sch As Schema = Load(fileName)
            SetDefaultSchema(sch)
        End Sub

        Public Shared Function LoadLastSchema() As Boolean
            ' Gets the highest number in the unbroken run Schema1, Schema2 and so on; an empty
            ' string means no Schema1.inavhl exists.
            Dim file = GetLastFileName("Schema%%.inavhl")
            If (Not String.IsNullOrEmpty(file)) AndAlso IO.File.Exists(file) Then
                LoadSchema(file)
                Return True
            End If
            Return False
        End Function

        Private Shared Function GetNewFileName(ByVal suggestion As String) As String
            Dim path As String = Nothing
            Dim i As Integer = 1
            Dim basePath As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
            Do
                ' The loop increments i after building each path, so the returned path is the last
                ' one tried, which does not yet exist.
                path = basePath & "\" & suggestion.Replace("%%", i.ToString)
                i += 1
            Loop While System.IO.File.Exists(path)
            Return path
        End Function

        Public Shared Event DefaultSchemaChanged As DefaultSchemaChangedEventHandler

        Public Shared Sub SetDefaultSchema(ByVal schema As Schema)
            defaultSchema = schema

            ' Stores the file name in the options, which is where Default looks first on its next
            ' lazy load.
            If Not String.IsNullOrEmpty(defaultSchema.FileName) Then _
               INavOptions.ExtendedInterface.Default.TextHighlightingSchemaFile = defaultSchema.FileName

            ' Raised for every call, even if the same schema is set again.
            RaiseEvent DefaultSchemaChanged()
        End Sub

        Public Shared Function GetDefaultSchemaFile() As String
            ' Uses the application's data folder if it exists, otherwise the user's application
            ' data folder; the file name is always default.inavhl.
            Dim basePath As String = INavOptions.ExtendedInterface.Default.AppDataPath
            If IO.Directory.Exists(basePath) Then
                Return basePath & "\" & "default.inavhl"
            End If
            basePath = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
            Return basePath & "\" & "default.inavhl"
        End Function

        Protected Shared Function GetLastFileName(ByVal suggestion As String) As String
            Dim path As String = Nothing
            Dim lastPath As String = ""
            Dim i As Integer = 1
            Dim basePath As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
            Do
                path = basePath & "\" & suggestion.Replace("%%", i.ToString)
                ' Only a file that exists is remembered, so with Schema1 and Schema2 present the
                ' loop stops at Schema3 and returns the Schema2 path; a gap ends the run.
                If (System.IO.File.Exists(path)) Then lastPath = path
                i += 1
            Loop While System.IO.File.Exists(path)
            Return lastPath
        End Function

        Public Sub New()

        End Sub

        Public Property Name() As String Implements BELTETO.UO.IASObject.Name
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        Public Property FileName() As String
            Get
                Return m_fileName
            End Get
            Set(ByVal value As String)
                m_fileName = value
            End Set
        End Property

        ''' <summary>
        ''' Counts the changes, so a text highlighted with this schema sees when to search again.
        ''' </summary>
        Public ReadOnly Property ChangeCount() As Integer
            Get
                Return m_changeCount
            End Get
        End Property
        ''' <summary>
        ''' Incremented by SetDirty and never reset, so a holder compares it with an earlier value
        ''' instead of testing for zero.
        ''' </summary>
        Protected m_changeCount As Integer

        Public ReadOnly Property Dirty() As Boolean
            Get
                Return m_dirty
            End Get
        End Property

        Public Property AutoSave() As Boolean
            Get
                Return m_autoSave
            End Get
            Set(ByVal value As Boolean)
                m_autoSave = value
            End Set
        End Property

        Public ReadOnly Property IsDefault() As Boolean
            Get
                ' Compares references, so a second schema loaded from the same file is not the
                ' default.
                Return Schema.defaultSchema Is Me
            End Get
        End Property

#End Region

#Region " Methods "

        Public Sub AddSynonymGroup(ByVal expressions() As String)
            ' comma is never changed from True, so every expression that gets through the two
            ' checks below starts a new group.
            Dim comma As Boolean = True
            Dim snGrp As SynonymGroup = Nothing
            For Each expr As String In expressions
                ' A lone "*" is skipped, as is any expression that already matches a synonym in
                ' this schema.
                If expr = "*" Then Continue For
                Dim syn As Synonym = FindMatchingSyn(expr)
                If syn IsNot Nothing Then Continue For
                If snGrp Is Nothing Or comma Then
                    ' Reuses the style last recorded for this exact expression by
                    ' RemoveSynonymsFromSearch; the dictionary key comparison is case sensitive.
                    If m_oldSynonyms.ContainsKey(expr) Then
                        snGrp = New SynonymGroupS(Me, expr, m_oldSynonyms(expr))
                    Else
                        snGrp = New SynonymGroupS(Me, expr)
                    End If
                End If
                syn = New SynonymS(snGrp, expr, False)
            Next
        End Sub

        Public Sub RemoveSynonymsFromSearch()
            Dim removedGroups As New List(Of SynonymGroup)
            ' The groups are only collected in this loop and removed in a second one, because
            ' removing from m_SynonymGroups inside its own For Each would throw.
            For Each snGrp As SynonymGroup In m_SynonymGroups
                If snGrp.IsFromSearch Then
                    removedGroups.Add(snGrp)

                    For Each sn As Synonym In snGrp.GetAllItems
                        ' Removing first lets a later removal of the same expression replace its
                        ' stored style, where Add alone would throw on a duplicate key.
                        If m_oldSynonyms.ContainsKey(sn.Expression) Then m_oldSynonyms.Remove(sn.Expression)
                        m_oldSynonyms.Add(sn.Expression, sn.Style)
                    Next
                End If
            Next

            For Each snGrp As SynonymGroup In removedGroups
                m_SynonymGroups.Remove(snGrp)
                RaiseSynonymGroupRemoved(snGrp)
            Next
        End Sub

        ''' <summary>
        ''' Returns the last match inside the first group that has any match; a case-insensitive
        ''' synonym "Foo" matches "FOO", while a case-sensitive one needs exact equality. Nothing
        ''' means no match.
        ''' </summary>
        Public Function FindMatchingSyn(ByVal expression As String) As Synonym
            Dim result As Synonym = Nothing
            For Each snGrp As SynonymGroup In m_SynonymGroups
                For Each syn As Synonym In snGrp.GetAllItems
                    If syn.CaseSensitive Then
                        If syn.Expression = expression Then result = syn
                    Else
                        If syn.Expression.ToLower = expression.ToLower Then result = syn
                    End If
                Next
                If result IsNot Nothing Then Exit For
            Next
            Return result
        End Function

        Public Sub Save()
            ' Without a file name nothing is written; isUserClick False keeps the search-derived
            ' groups in the file.
            If String.IsNullOrEmpty(m_fileName) Then Return
            Save(m_fileName, False)
        End Sub

        ''' <summary>
        ''' saves the schema
        ''' </summary>
        ''' <param name="fileName">the file name, in which the schema will be safed.</param>
        ''' <remarks></remarks>
        Public Sub Save(ByVal fileName As String, ByVal isUserClick As Boolean)
            m_dontReload = True
            If fileName Is Nothing Then Return
            Try
                ' Only an explicit user save turns search terms into normal groups before export.
                If isUserClick Then
                    ApplySearchTerms()
                End If
                Dim inavhl As New INAVHL(fileName)
                inavhl.Export(Me)
                Me.FileName = fileName
                ' The dirty flag is cleared only when export succeeds; errors are reported and not
                ' passed on to the caller.
                m_dirty = False
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
            End Try
            m_dontReload = False
        End Sub

        Private Sub ApplySearchTerms()

            ' GetAllItems returns a copy, so changes made to the group list while cloning do not
            ' disturb this loop.
            For Each grp As SynonymGroup In Me.GetAllItems
                If Not grp.IsFromSearch Then Continue For
                grp.Clone()
            Next

            ' After cloning, the search-derived originals are removed, and their styles are
            ' remembered in m_oldSynonyms.
            RemoveSynonymsFromSearch()

        End Sub

        ''' <summary>
        ''' Returns Nothing only if an exception escapes ReLoad; a missing file gives an empty
        ''' schema that will save to fileName.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String) As Schema
            Dim result As New Schema
            Try
                result.FileName = fileName
                If IO.File.Exists(fileName) Then
                    result.ReLoad()
                End If
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
                Return Nothing
            End Try
            Return result
        End Function

        Public Sub ReLoad()
            ' The array copy is needed because RemoveItem changes m_SynonymGroups while the loop
            ' runs.
            Dim arr As SynonymGroup() = m_SynonymGroups.ToArray
            ' Auto-save is turned off so the removals do not write the emptied schema over the
            ' file that is about to be read. It is set back to True afterwards, not to its earlier
            ' value.
            AutoSave = False
            For Each snGrp As SynonymGroup In arr
                Me.RemoveItem(snGrp)
            Next

            Dim inavhl As New INAVHL(m_fileName)
            Try
                ' An import failure is reported and leaves whatever part was imported, with
                ' auto-save switched back on.
                inavhl.Import(Me)
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
            End Try
            AutoSave = True
        End Sub

        Public Shared Function ImportInavas(ByVal fileName As String) As Schema
            ' The imported schema has no file name, so its changes are not auto-saved until a
            ' FileName is set.
            Dim result As New Schema()
            Try
                Dim inavas As New INAVAS(fileName)
                inavas.Import(result)
            Catch ex As Exception
                Common.Diagnostics.ErrorReporting.ReportError(ex)
                Return Nothing
            End Try
            Return result
        End Function

        Public Sub ExportInavas(ByVal fileName As String)
            Dim inavas As New INAVAS(fileName)
            ' Exports every synonym, hidden ones included.
            inavas.Export(GetSynonyms(False))
        End Sub

        Public Sub AddItem(ByVal synGrp As SynonymGroup) Implements BELTETO.UO.IUserObjectList(Of SynonymGroup).AddItem
            ' Each synonym event calls SetDirty, so with auto-save on a group of three synonyms
            ' causes three saves before the group is in the list and a fourth after it is added.
            For Each syn As Synonym In synGrp.GetAllItems
                RaiseSynonymAdded(syn)
            Next
            m_SynonymGroups.Add(synGrp)
            RaiseSynonymGroupAdded(synGrp)
        End Sub

        Public Sub RemoveItem(ByVal synGrp As SynonymGroup) Implements BELTETO.UO.IUserObjectList(Of SynonymGroup).RemoveItem
            ' Auto-save is suspended during the per-synonym events and restored before the group
            ' event, so the one save that may follow is written after the group is gone.
            Dim _autosave As Boolean = AutoSave
            AutoSave = False
            For Each syn As Synonym In synGrp.GetAllItems
                RaiseSynonymRemoved(syn)
            Next
            AutoSave = _autosave
            m_SynonymGroups.Remove(synGrp)
            RaiseSynonymGroupRemoved(synGrp)
        End Sub

        Public Overloads Default Property Item(ByVal index As Integer) As SynonymGroup Implements BELTETO.UO.IUserObjectList(Of SynonymGroup).Item
            Get
                Return m_SynonymGroups.Item(index)
            End Get
            Set(ByVal value As SynonymGroup)
                ' Replacing an item raises no events and does not mark the schema dirty.
                m_SynonymGroups.Item(index) = value
            End Set
        End Property

        Public Overridable Function GetAllItems() As SynonymGroup() Implements BELTETO.UO.IUserObjectList(Of SynonymGroup).GetAllItems
            Return m_SynonymGroups.ToArray()
        End Function

        Public Function CreateNewItem() As SynonymGroup Implements BELTETO.UO.IUserObjectList(Of SynonymGroup).CreateNewItem
            ' The new group uses a localised default name; whether it ends up in this schema
            ' depends on the SynonymGroup constructor.
            Dim newName As String = LngSelect.LocalisationDb.GetLng(2465)
            Return New SynonymGroup(Me, newName)
        End Function

        Public Overridable Function GetSynonyms(ByVal onlyVisible As Boolean) As Synonym()
            Dim result As New List(Of Synonym)
            For Each snGrp As SynonymGroup In m_SynonymGroups
                ' With onlyVisible False both checks are skipped and every synonym of every group
                ' is returned; with True a hidden group hides all of its synonyms.
                If Not snGrp.Visible And onlyVisible Then Continue For
                For Each syn As Synonym In snGrp.GetAllItems
                    If Not syn.Visible And onlyVisible Then Continue For
                    result.Add(syn)
                Next
            Next
            Return result.ToArray
        End Function

#End Region

#Region " Events "

        ''' <summary>
        ''' Private because it serves only as the interface's ItemAdded event;
        ''' RaiseSynonymGroupAdded is the only way to raise it.
        ''' </summary>
        Private Event SynonymGroupAdded(ByVal synGrp As SynonymGroup) Implements BELTETO.UO.IUserObjectList(Of SynonymGroup).ItemAdded

        Public Event SynonymGroupStyleChanged(ByVal SynonymGrp As SynonymGroup)

        Public Event SynonymGroupVisibleChanged(ByVal synGrp As SynonymGroup)

        Public Event SynonymGroupNameChanged(ByVal synGrp As SynonymGroup)

        Private Event SynonymGroupRemoved(ByVal synGrp As SynonymGroup) Implements BELTETO.UO.IUserObjectList(Of SynonymGroup).ItemRemoved

        ''' <summary>
        ''' Every group and synonym raise helper runs SetDirty before raising its event, so handlers
        ''' already see the new ChangeCount and, under auto-save, the saved file.
        ''' </summary>
        Friend Sub RaiseSynonymGroupAdded(ByVal synGrp As SynonymGroup)
            SetDirty()
            RaiseEvent SynonymGroupAdded(synGrp)
        End Sub

        Friend Sub RaiseSynonymGroupStyleChanged(ByVal SynonymGrp As SynonymGroup)
            SetDirty()
            RaiseEvent SynonymGroupStyleChanged(SynonymGrp)
        End Sub

        Friend Sub RaiseSynonymGroupVisibleChanged(ByVal synGrp As SynonymGroup)
            SetDirty()
            RaiseEvent SynonymGroupVisibleChanged(synGrp)
        End Sub

        Friend Sub RaiseSynonymGroupNameChanged(ByVal synGrp As SynonymGroup)
            SetDirty()
            RaiseEvent SynonymGroupNameChanged(synGrp)
        End Sub

        Friend Sub RaiseSynonymGroupRemoved(ByVal synGrp As SynonymGroup)
            SetDirty()
            RaiseEvent SynonymGroupRemoved(synGrp)
        End Sub

        Public Event SynonymAdded(ByVal syn As Synonym)

        Public Event SynonymVisibleChanged(ByVal syn As Synonym)

        Public Event SynonymExpressionChanged(ByVal syn As Synonym)

        Public Event SynonymMarkWholeWordChanged(ByVal syn As Synonym)

        Public Event SynonymPriorityChanged(ByVal syn As Synonym)

        Public Event SynonymRemoved(ByVal syn As Synonym)

#End Region

#Region " Methods "

        ''' <summary>
        ''' Called on every change: with auto-save on and a file name set, each single change
        ''' rewrites the whole file at once.
        ''' </summary>
        Protected Sub SetDirty()
            m_dirty = True
            m_changeCount += 1
            If Me.m_autoSave And Not String.IsNullOrEmpty(m_fileName) Then
                Save()
            End If
        End Sub

        Friend Sub RaiseSynonymAdded(ByVal syn As Synonym)
            SetDirty()
            RaiseEvent SynonymAdded(syn)
        End Sub

        Friend Sub RaiseSynonymVisibleChanged(ByVal syn As Synonym)
            SetDirty()
            RaiseEvent SynonymVisibleChanged(syn)
        End Sub

        Friend Sub RaiseSynonymExpressionChanged(ByVal syn As Synonym)
            SetDirty()
            RaiseEvent SynonymExpressionChanged(syn)
        End Sub

        Friend Sub RaiseSynonymMarkWholeWordChanged(ByVal syn As Synonym)
            SetDirty()
            RaiseEvent SynonymMarkWholeWordChanged(syn)
        End Sub

        Friend Sub RaiseSynonymPriorityChanged(ByVal syn As Synonym)
            SetDirty()
            RaiseEvent SynonymPriorityChanged(syn)
        End Sub

        Friend Sub RaiseSynonymRemoved(ByVal syn As Synonym)
            SetDirty()
            RaiseEvent SynonymRemoved(syn)
        End Sub

        ''' <summary>
        ''' Marks the schema changed without raising any event.
        ''' </summary>
        Friend Sub RaiseSynonymPositiveChanged()
            SetDirty()
        End Sub

        ''' <summary>
        ''' Only the four scalar fields are stored here; the synonym groups are not written by this
        ''' method.
        ''' </summary>
        Public Sub GetAttributes(ByVal store As BELTETO.UO.IAttributeStore) Implements BELTETO.UO.IASObject.GetAttributes
            store.SetAttribute("name", m_name)
            store.SetAttribute("fileName", m_fileName)
            store.SetAttribute("dirty", m_dirty)
            store.SetAttribute("autosave", m_autoSave)
        End Sub

        ''' <summary>
        ''' Unlike RemoveItem, this raises no synonym events and does not call SetDirty, so the
        ''' dirty flag, ChangeCount and the file stay unchanged.
        ''' </summary>
        Public Sub ClearItems() Implements BELTETO.UO.IUserObjectList(Of SynonymGroup).ClearItems
            Dim synGrps As SynonymGroup() = m_SynonymGroups.ToArray
            m_SynonymGroups.Clear()
            For Each synGrp As SynonymGroup In synGrps
                RaiseEvent SynonymGroupRemoved(synGrp)
            Next
        End Sub

        Public Function ShowDialog(ByVal showModal As Boolean) As DialogResult
            Return ShowDialog(showModal, Nothing)
        End Function

        Public Function ShowDialog(ByVal showModal As Boolean, ByVal parWnd As IWin32Window) As DialogResult
            ' A single dialog per schema is reused until it has been closed, so repeated calls
            ' bring up the same window.
            If m_dialog Is Nothing OrElse m_dialog.IsClosed Then
                m_dialog = New SchemaDialog(Me)
            End If
            If showModal Then
                Return m_dialog.ShowDialog(parWnd)
            Else
                ' In modeless mode the method falls through and returns the default
                ' DialogResult.None; failures while showing are reported and not thrown.
                Try
                    m_dialog.Visible = False
                    m_dialog.Show(parWnd)
                    m_dialog.BringToFront()
                Catch ex As Exception
                    Common.Diagnostics.ErrorReporting.ReportError(ex)
                End Try

            End If
        End Function

        Public Sub HideDialog()
            If m_dialog IsNot Nothing Then
                ' Hides without closing, so the next ShowDialog shows the same dialog instance
                ' again.
                If m_dialog.Visible Then m_dialog.Hide()
            End If
        End Sub

#End Region

#Region "various functions"

        Public ReadOnly Property Count() As Integer Implements BELTETO.UO.IUserObjectList(Of SynonymGroup).Count
            Get
                Return m_SynonymGroups.Count
            End Get
        End Property

        ''' <summary>
        ''' Merge another Schema into this.
        ''' </summary>
        ''' <param name="onlyVisible">if true, only the visible synonyms will be merged, otherwise all synonyms in the file will be marged</param>
        ''' <param name="prefix">the prefix, which will be added to the SynonymGroup name. if no name is required, put in an empty string</param>
        ''' <param name="fileName">the file, which will be imported and merged</param>
        ''' <remarks></remarks>
        Public Sub Merge(ByVal onlyVisible As Boolean, ByVal prefix As String, ByVal fileName As String)
            ' A missing file throws instead of being reported, unlike Load and ReLoad.
            If IO.File.Exists(fileName) Then
                Dim sgs As SynonymGroup()
                Dim inavhl As New INAVHL(fileName)
                ' The groups are read into separate objects and only the ones selected below are
                ' given this schema.
                sgs = inavhl.Import()
                For Each sg As SynonymGroup In sgs
                    If onlyVisible Then
                        If sg.Visible Then
                            sg.Schema = Me
                        End If
                    Else
                        sg.Schema = Me
                    End If
                    ' The prefix is applied to every imported group, including hidden ones that
                    ' were not given this schema when onlyVisible is True.
                    sg.Name = prefix & sg.Name
                Next
            Else
                Throw New Exception("Schema file not found")
            End If
        End Sub

#End Region

    End Class

End Namespace
