''' <summary>
''' One family in the diagram, with its members and their documents, plus the layout, hover and
''' selection state used for drawing.
''' </summary>
Public Class Family

    ' ============================================================================
    '
    ' Class Variables (Variablen der Klasse)
    '
    ' ============================================================================

    'Properties to save
    Private mFamId As Long
    Private mRepraesDocId As Long

    Private mShowAllMembers As Boolean
    Private mMems As Generic.List(Of Member)
    ''' <summary>
    ''' parsing for xml
    ''' </summary>
    Private mMemIds As Generic.List(Of Long)

    'Dynamic properties
    Private mExpandX As Integer
    Private mExpandY As Integer
    Private mSelX As Integer
    Private mSelY As Integer
    Private mPosY As Integer
    Private mPosX As Integer
    Private mWidth As Integer
    Private mHeight As Integer
    Private mIsSelected As Boolean
    Private mIsVisible As Boolean
    Private mHover As Boolean

    ' ============================================================================
    '
    ' Properties (Die Properties der Klasse)
    '
    ' ============================================================================
    ''' <summary>
    ''' Members of Family. Don't use! Content attribute since the documents have to be serialized too!
    ''' </summary>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property Members() As Generic.List(Of Member)
        Get
            Return mMems
        End Get
        Set(ByVal value As Generic.List(Of Member))
            mMems = value
        End Set
    End Property
    ''' <summary>
    ''' For parsing xml
    ''' </summary>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property MemIds() As Generic.List(Of Long)
        Get
            ' MemIds is kept apart from Members, and this class does not keep the two in step.
            Return mMemIds
        End Get
        Set(ByVal value As Generic.List(Of Long))
            mMemIds = value
        End Set
    End Property
    ''' <summary>
    ''' FamilyId
    ''' </summary>
    Property FamId() As Long
        Get
            Return mFamId
        End Get
        Set(ByVal value As Long)
            mFamId = value
        End Set
    End Property
    ''' <summary>
    ''' DocId of representant
    ''' </summary>
    Property RepraesentDocId() As Long
        Get
            Return mRepraesDocId
        End Get
        Set(ByVal value As Long)
            mRepraesDocId = value
        End Set
    End Property
    ''' <summary>
    ''' if you want to show all members of a family
    ''' </summary>
    Property ShowAllMembers() As Boolean
        Get
            Return mShowAllMembers
        End Get
        Set(ByVal value As Boolean)
            mShowAllMembers = value
        End Set
    End Property
    Property IsSelected() As Boolean
        Get
            Return mIsSelected
        End Get
        Set(ByVal value As Boolean)
            mIsSelected = value
        End Set
    End Property
    ''' <summary>
    ''' x value of Position in Canvas
    ''' </summary>
    Property SelectionXValue() As Integer
        Get
            Return mSelX
        End Get
        Set(ByVal value As Integer)
            mSelX = value
        End Set
    End Property
    ''' <summary>
    ''' y value of Position in Canvas
    ''' </summary>
    Property SelectionYValue() As Integer
        Get
            Return mSelY
        End Get
        Set(ByVal value As Integer)
            mSelY = value
        End Set
    End Property
    ''' <summary>
    ''' x Value of Position to expand family to show all members
    ''' </summary>
    ReadOnly Property ExpandX() As Integer
        Get
            Return mExpandX
        End Get
    End Property
    ''' <summary>
    ''' y Value of Position to expand family to show all members
    ''' </summary>
    ReadOnly Property ExpandY() As Integer
        Get
            Return mExpandY
        End Get
    End Property
    ''' <summary>
    ''' x value of position
    ''' </summary>
    ReadOnly Property PosX() As Integer
        Get
            Return mPosX
        End Get
    End Property
    ''' <summary>
    ''' Y value of Position
    ''' </summary>
    ReadOnly Property PosY() As Integer
        Get
            Return mPosY
        End Get
    End Property
    ''' <summary>
    ''' Width of Canvas when where showing all members
    ''' </summary>
    ReadOnly Property Width() As Integer
        Get
            Return mWidth
        End Get
    End Property
    ''' <summary>
    ''' Heigth of Canvas
    ''' </summary>
    ReadOnly Property Height() As Integer
        Get
            Return mHeight
        End Get
    End Property
    ''' <summary>
    ''' To show tooltip, if movein of mouse
    ''' </summary>
    ReadOnly Property Hover() As Boolean
        Get
            Return mHover
        End Get
    End Property
    ''' <summary>
    ''' Determines if Instance is visible
    ''' </summary>
    Property IsVisible() As Boolean
        Get
            Return mIsVisible
        End Get
        Set(ByVal value As Boolean)
            mIsVisible = value
        End Set
    End Property
    ''' <summary>
    ''' All documentes
    ''' </summary>
    ReadOnly Property CountTotal() As Long
        Get
            ' Hidden documents are not counted, so this can be less than the number of documents
            ' in Members.
            Dim cnt As Long = 0
            For Each mem In mMems
                For Each doc In mem.Documents
                    If doc.IsVisible = True Then cnt += 1
                Next
            Next
            CountTotal = cnt
        End Get
    End Property
    ''' <summary>
    ''' Checks if all documents are selected
    ''' </summary>
    ReadOnly Property AllSelected() As Boolean
        Get

            ' Hidden documents are skipped, so a family with no visible documents reports True.
            For Each mem In mMems
                For Each doc In mem.Documents
                    If doc.IsSelected = False And doc.IsVisible = True Then
                        AllSelected = False
                        Exit Property
                    End If
                Next
            Next
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Checks if representant of f is selected
    ''' </summary>
    ReadOnly Property RepraesentativeSelected(ByVal f As Family) As Boolean
        Get

            ' Compares the representative id of f with the documents of this family, not those of
            ' f. If that id is not found here, or is still 0 from the constructor, the result is
            ' False.
            For Each mem In mMems
                For Each doc In mem.Documents
                    If f.RepraesentDocId = doc.DocId Then
                        If doc.IsSelected = True Then
                            RepraesentativeSelected = True
                            Exit Property
                        End If
                    End If
                Next
            Next
            RepraesentativeSelected = False
        End Get
    End Property

    ' ============================================================================
    '
    ' Subs/Functions (Die Methoden der Klasse)
    '
    ' ============================================================================

    ''' <param name="FamId">Represental ids of a family</param>
    Sub New(ByVal FamId As Long)
        mFamId = FamId
        mRepraesDocId = 0
        ' Members and MemIds start empty, not Nothing. If Members is set to Nothing, CountTotal,
        ' AllSelected, RepraesentativeSelected and AllDocs throw.
        mMems = New Generic.List(Of Member)
        mMemIds = New Generic.List(Of Long)
        mShowAllMembers = False
        mExpandX = 0
        mExpandY = 0
    End Sub
    ''' <summary>
    ''' Sets expand position 
    ''' </summary>
    ''' <param name="x">x value of expand position</param>
    ''' <param name="y">y value of expand position</param>
    Public Sub SetExpandPos(ByVal x As Integer, ByVal y As Integer)
        ' ExpandX, ExpandY, PosX, PosY, Width, Height and Hover are read-only. This method,
        ' SetPosition, SetSize and SetHover are the only writers of their fields.
        mExpandX = x
        mExpandY = y
    End Sub
    ''' <summary>
    ''' Sets width and height 
    ''' </summary>
    ''' <param name="width">Width to set</param>
    ''' <param name="height">Height to set</param>
    Public Sub SetSize(ByVal width As Integer, ByVal height As Integer)
        mWidth = width
        mHeight = height
    End Sub
    ''' <summary>
    ''' Sets Position of Control
    ''' </summary>
    ''' <param name="x">x value of Position</param>
    ''' <param name="y">y value of Position</param>
    Public Sub SetPosition(ByVal x As Integer, ByVal y As Integer)
        mPosX = x
        mPosY = y
    End Sub
    ''' <summary>
    ''' Sets hover
    ''' </summary>
    ''' <param name="hover">Boolean value which specifies if the mouse is moving in</param>
    Public Sub SetHover(ByVal hover As Boolean)
        mHover = hover
    End Sub
    ReadOnly Property AllDocs() As Generic.List(Of Document)
        Get
            ' Each call builds a new list holding the same Document objects. Changing their flags
            ' changes the family, but adding or removing items in this list does not.
            Dim docs As New Generic.List(Of Document)
            For Each mem In Members
                For Each doc In mem.Documents
                    docs.Add(doc)
                Next
            Next
            Return docs
        End Get
    End Property
End Class
