''' <summary>
''' Holds one family member's id together with its Document objects and a separate list of document
''' ids. Family and LoadKindOfDocuments loop over Documents. The DocIds list is not kept in step
''' with Documents by this class, so code that fills one must fill the other itself.
''' </summary>
Public Class Member

    ' ============================================================================
    '
    ' Class Variables (Variablen der Klasse)
    '
    ' ============================================================================
    Private mMemId As Long
    Private mDocIds As Generic.List(Of Long)
    Private mDocs As Generic.List(Of Document)


    ' ============================================================================
    '
    ' Properties (Die Properties der Klasse)
    '
    ' ============================================================================
    ''' <summary>
    ''' MemId
    ''' </summary>
    ReadOnly Property MemId() As Long
        Get
            Return mMemId
        End Get
    End Property
    ''' <summary>
    ''' Documents of  member
    ''' </summary>
    Property Documents() As Generic.List(Of Document)
        Get
            Return mDocs
        End Get
        Set(ByVal value As Generic.List(Of Document))
            mDocs = value
        End Set
    End Property
    ''' <summary>
    ''' Ids of documents of member
    ''' </summary>
    Property DocIds() As Generic.List(Of Long)
        Get
            Return mDocIds
        End Get
        Set(ByVal value As Generic.List(Of Long))
            mDocIds = value
        End Set
    End Property

    ' ============================================================================
    '
    ' Subs/Functions (Die Methoden der Klasse)
    '
    ' ============================================================================
    Sub New(ByVal memId As Long)
        ' Both lists start empty, so a new member can be looped over or filled without a null
        ' check. The setters can later replace them, even with Nothing.
        mDocs = New Generic.List(Of Document)
        mDocIds = New Generic.List(Of Long)
        Me.mMemId = memId
    End Sub

End Class
