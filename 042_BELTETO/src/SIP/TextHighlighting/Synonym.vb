' Represents one highlighting search expression inside a SynonymGroup, with its pattern text and
' regex, case, whole-word, visibility, priority and positive flags. Constructors and the Group
' setter keep the group's item list in step with m_group. The display style is read from and
' written to the group, so it is shared by the group's members. Each setter acts only on a real
' change, then raises PropertyChanged (except IsPositive) and, when the group has a schema, the
' schema's matching notification. The object is exposed to the text search through ISearchExpr and
' persisted through GetAttributes.
Imports SipTextSearch
Namespace SIP.TextHighlighting
Public Class Synonym
    Implements UO.IUserObject, UO.IASObject, SipTextSearch.ISearchExpr

    ''' <summary>
    ''' Owning group, or Nothing for a detached synonym; schema notifications and the style go
    ''' through it.
    ''' </summary>
    Protected m_group As SynonymGroup
    Protected m_expression As String
    Protected m_expressionIsRegex As Boolean
    ''' <summary>
    ''' Set by no constructor, so it starts False, and Clone does not copy it.
    ''' </summary>
    Protected m_ispositive As Boolean
    Protected m_visible As Boolean
    Protected m_priority As Integer
    Protected m_caseSensitive As Boolean
    Protected m_markWholeWord As Boolean

    ''' <summary>
    ''' Case sensitivity stays False, while priority and whole-word marking come from
    ''' SynonymTemplate defaults. Registration with the parent happens only after all fields are
    ''' set.
    ''' </summary>
    Public Sub New(ByVal parent As SynonymGroup, ByVal expression As String, ByVal isRegex As Boolean)
        m_expression = expression
        m_expressionIsRegex = isRegex
        m_visible = True
        m_priority = SynonymTemplate.Priority
        m_markWholeWord = SynonymTemplate.MarkWholeWord
        If parent Is Nothing Then
            m_group = Nothing
        Else
            m_group = parent
            m_group.AddItem(Me)
        End If
    End Sub

    ''' <summary>
    ''' Takes every flag explicitly except IsPositive; Clone builds copies through it.
    ''' </summary>
    Public Sub New(ByVal parent As SynonymGroup, ByVal ex As String, ByVal exIsRegex As Boolean, ByVal isVis As Boolean, ByVal prio As Integer, ByVal caseSens As Boolean, ByVal markWhole As Boolean)

        m_group = parent
        m_expression = ex
        m_expressionIsRegex = exIsRegex
        m_visible = isVis
        m_priority = prio
        m_markWholeWord = markWhole
        m_caseSensitive = caseSens
        If Not m_group Is Nothing Then
            m_group.AddItem(Me)
        End If
    End Sub


    Public Property Group() As SynonymGroup
        Get
            Return m_group
        End Get
        Set(ByVal value As SynonymGroup)
            ' Detaches from the old group before joining the new one, so assigning the current
            ' group removes and re-adds the synonym.
            If Not m_group Is Nothing Then
                m_group.RemoveItem(Me)
            End If
            m_group = value
            If Not m_group Is Nothing Then
                m_group.AddItem(Me)
            End If
        End Set
    End Property
    Public Property Expression() As String
        Get
            Return m_expression
        End Get
        Set(ByVal value As String)
            ' Reassigning an equal expression raises nothing.
            If m_expression <> value Then
                m_expression = value
                onPropertyChanged()
                If Not m_group Is Nothing AndAlso m_group.Schema IsNot Nothing Then
                    m_group.Schema.RaiseSynonymExpressionChanged(Me)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Without a group, the getter returns a new default FormatStyle on each call and the setter is
    ''' ignored. With a group, setting it changes the style that the group's other members read as
    ''' well.
    ''' </summary>
    Public Overridable Property Style() As TextFormatting.FormatStyle
        Get
            If m_group Is Nothing Then
                Return New TextFormatting.FormatStyle
            Else
                Return m_group.Style
            End If
        End Get
        Set(ByVal value As TextFormatting.FormatStyle)
            If Not m_group Is Nothing Then
                m_group.Style = value
            End If
        End Set
    End Property
    Public Property ExpressionIsRegEx() As Boolean
        Get
            Return m_expressionIsRegex
        End Get
        Set(ByVal value As Boolean)
            ' Comparing with Not value is true only when the flag actually changes; the regex flag
            ' is reported to the schema as an expression change.
            If m_expressionIsRegex = Not value Then
                m_expressionIsRegex = value
                onPropertyChanged()
                If Not m_group Is Nothing AndAlso m_group.Schema IsNot Nothing Then
                    m_group.Schema.RaiseSynonymExpressionChanged(Me)
                End If
            End If
        End Set
    End Property
    Public Property Visible() As Boolean
        Get
            Return m_visible
        End Get
        Set(ByVal value As Boolean)
            If m_visible = Not value Then
                m_visible = value
                onPropertyChanged()
                If Not m_group Is Nothing AndAlso m_group.Schema IsNot Nothing Then
                    m_group.Schema.RaiseSynonymVisibleChanged(Me)
                End If
            End If
        End Set
    End Property
    Public Property IsPositive() As Boolean
        Get
            Return m_ispositive
        End Get
        Set(ByVal value As Boolean)
            ' Unlike the other setters this raises no PropertyChanged, and the schema notification
            ' carries no synonym.
            If m_ispositive = Not value Then
                m_ispositive = value
                If Not m_group Is Nothing AndAlso m_group.Schema IsNot Nothing Then
                    m_group.Schema.RaiseSynonymPositiveChanged()
                End If
            End If
        End Set
    End Property
    Public Property Priority() As Integer
        Get
            Return m_priority
        End Get
        Set(ByVal value As Integer)
            If m_priority <> value Then
                m_priority = value
                onPropertyChanged()
                If Not m_group Is Nothing AndAlso m_group.Schema IsNot Nothing Then
                    m_group.Schema.RaiseSynonymPriorityChanged(Me)
                End If
            End If
        End Set
    End Property
    Public Property MarkWholeWord() As Boolean
        Get
            Return m_markWholeWord
        End Get
        Set(ByVal value As Boolean)
            If m_markWholeWord = Not value Then
                m_markWholeWord = value
                onPropertyChanged()
                If Not m_group Is Nothing AndAlso m_group.Schema IsNot Nothing Then
                    m_group.Schema.RaiseSynonymMarkWholeWordChanged(Me)
                End If
            End If
        End Set
    End Property
    Public Property CaseSensitive() As Boolean
        Get
            Return m_caseSensitive
        End Get
        Set(ByVal value As Boolean)
            ' Case sensitivity changes what matches, so it is reported as an expression change
            ' rather than through its own notification.
            If m_caseSensitive = Not value Then
                m_caseSensitive = value
                onPropertyChanged()
                If Not m_group Is Nothing AndAlso m_group.Schema IsNot Nothing Then
                    m_group.Schema.RaiseSynonymExpressionChanged(Me)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Modal: the dialog is disposed by Using after closing and its result is returned. Non-modal:
    ''' the dialog is only shown and the function returns the default DialogResult, None.
    ''' </summary>
    Public Function ShowDialog(ByVal showModal As Boolean) As DialogResult Implements UO.IUserObject.ShowDialog
        Dim dlg As SynonymDialog

        dlg = New SynonymDialog(Me, m_group)
        If showModal Then
            Using dlg
                Return dlg.ShowDialog()
            End Using
        Else
            dlg.Show()
        End If
    End Function

    ''' <summary>
    ''' Writes six attributes under fixed keys; the group and IsPositive are not stored here.
    ''' </summary>
    Public Sub GetAttributes(ByVal store As UO.IAttributeStore) Implements UO.IASObject.GetAttributes
        store.SetAttribute("expression", Expression)
        store.SetAttribute("expressionIsRegex", ExpressionIsRegEx)
        store.SetAttribute("markWholeWord", MarkWholeWord)
        store.SetAttribute("caseSensitive", CaseSensitive)
        store.SetAttribute("priority", Priority)
        store.SetAttribute("visible", Visible)

    End Sub
    Protected Sub onPropertyChanged()
        RaiseEvent PropertyChanged()
    End Sub
    ''' <summary>
    ''' The expression doubles as name, display name and ToString text, so synonyms with equal
    ''' expressions cannot be told apart by name.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements UO.IUserObject.Name, UO.IASObject.Name
        Get
            Return m_expression
        End Get
    End Property
    Public Function GetDisplayName() As String Implements UO.IUserObject.GetDisplayName
        Return m_expression
    End Function

    Public Event PropertyChanged() Implements UO.IUserObject.PropertyChanged

    Public Overridable ReadOnly Property IsFromSearch() As Boolean Implements SipTextSearch.ISearchExpr.IsFromSearch, UO.IUserObject.IsFromSearch
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Private implementations hand the search engine the expression, case and whole-word flags
    ''' without adding public members.
    ''' </summary>
    Private ReadOnly Property strSrchExpr() As String Implements SipTextSearch.ISearchExpr.Expression
        Get
            Return m_expression
        End Get
    End Property

    Private ReadOnly Property blnCaseSensitive() As Boolean Implements SipTextSearch.ISearchExpr.CaseSensitive
        Get
            Return m_caseSensitive
        End Get
    End Property

    Private ReadOnly Property blnMarkWholeWord() As Boolean Implements SipTextSearch.ISearchExpr.MarkWholeWord
        Get
            Return m_markWholeWord
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return m_expression
    End Function

    ''' <summary>
    ''' Copies every field except IsPositive into a new synonym that registers itself with the given
    ''' parent, which may differ from the source's group.
    ''' </summary>
    Public Function Clone(ByVal parent As SynonymGroup) As Synonym
        Return New Synonym(parent, m_expression, m_expressionIsRegex, m_visible, m_priority, m_caseSensitive, m_markWholeWord)
    End Function
End Class
End Namespace
