''' <summary>
''' One document of a member. DocId, CC, DocNo and Kd are fixed at construction; CC and Kd are the
''' pair matched against the kind catalogue.
''' </summary>
Public Class Document

    ' ============================================================================
    '
    ' Class Variables (Variablen der Klasse)
    '
    ' ============================================================================

    Private mDocId As Long
    ''' <summary>
    ''' Title and ShortTitle start as empty lists rather than Nothing, so callers can add without
    ''' checking.
    ''' </summary>
    Private mTitle As New Generic.List(Of String)
    Private mShortTitle As New Generic.List(Of String)
    Private mIsSelected As Boolean
    Private mCc As String
    Private mDocNo As String
    Private mKd As String
    Private mFiled As Date
    Private mPubdat As Date
    Private mGrntd As String
    Private mRs As Integer
    Private mText As String
    Private mSelX As Integer
    Private mSelY As Integer
    Private mYPos As Integer
    Private mXPos As Integer
    Private mHeight As Integer
    Private mWidth As Integer
    ''' <summary>
    ''' Starts visible. Hidden documents drop out of Family.CountTotal and Family.AllSelected.
    ''' </summary>
    Private mIsVisible As Boolean = True
    Private mShowToolTip As Boolean

    ' ============================================================================
    '
    ' Properties (Die Properties der Klasse)
    '
    ' ============================================================================
    ''' <summary>
    ''' Id of document
    ''' </summary>
    ReadOnly Property DocId() As Long
        Get
            Return mDocId
        End Get
    End Property
    ''' <summary>
    ''' Orgaization code, e.g. US, EP, GB
    ''' </summary>
    ReadOnly Property CC() As String
        Get
            Return mCc
        End Get
    End Property
    ''' <summary>
    ''' document number
    ''' </summary>
    ReadOnly Property DocNo() As String
        Get
            Return mDocNo
        End Get
    End Property
    ''' <summary>
    ''' Kind Code, e.G. A1, B1, B2
    ''' </summary>
    ReadOnly Property Kd() As String
        Get
            Return mKd
        End Get
    End Property
    ''' <summary>
    '''Publishing date
    ''' </summary>
    Property Published() As Date
        Get
            Return mPubdat
        End Get
        Set(ByVal value As Date)
            mPubdat = value
        End Set
    End Property
    ''' <summary>
    ''' Granted Date
    ''' </summary>
    Property Granted() As String
        Get
            ' Held as text, unlike Filed and Published, which are Dates and hold the default Date
            ' value until set.
            Return mGrntd
        End Get
        Set(ByVal value As String)
            mGrntd = value
        End Set
    End Property
    ''' <summary>
    ''' title of doc
    ''' </summary>
    Property Title() As Generic.List(Of String)
        Get
            Return mTitle
        End Get
        Set(ByVal value As Generic.List(Of String))
            mTitle = value
        End Set
    End Property
    ''' <summary>
    ''' short title of doc
    ''' </summary>
    Property ShortTitle() As Generic.List(Of String)
        Get
            Return mShortTitle
        End Get
        Set(ByVal value As Generic.List(Of String))
            mShortTitle = value
        End Set
    End Property
    ''' <summary>
    ''' Filing Date
    ''' </summary>
    Property Filed() As Date
        Get
            Return mFiled
        End Get
        Set(ByVal value As Date)
            mFiled = value
        End Set
    End Property
    ''' <summary>
    ''' Indicates if the document is selected
    ''' </summary>
    Property IsSelected() As Boolean
        Get
            Return mIsSelected
        End Get
        Set(ByVal value As Boolean)
            mIsSelected = value
        End Set
    End Property


    Property SelectionXValue() As Integer
        Get
            Return mSelX
        End Get
        Set(ByVal value As Integer)
            mSelX = value
        End Set
    End Property

    Property SelectionYValue() As Integer
        Get
            Return mSelY
        End Get
        Set(ByVal value As Integer)
            mSelY = value
        End Set
    End Property

    Property XPos() As Integer
        Get
            Return mXPos
        End Get
        Set(ByVal value As Integer)
            mXPos = value
        End Set
    End Property

    Property YPos() As Integer
        Get
            Return mYPos
        End Get
        Set(ByVal value As Integer)
            mYPos = value
        End Set
    End Property


    Property Height() As Integer
        Get
            Return mHeight
        End Get
        Set(ByVal value As Integer)
            mHeight = value
        End Set
    End Property

    Property Width() As Integer
        Get
            Return mWidth
        End Get
        Set(ByVal value As Integer)
            mWidth = value
        End Set
    End Property
    Property ShowToolTip() As Boolean
        Get
            Return mShowToolTip
        End Get
        Set(ByVal value As Boolean)
            mShowToolTip = value
        End Set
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
    ''' Result from ResultSet. 0 = granted; 1 = not specified; 2 = Application dead; 3 = application public; 4 = utility model
    ''' </summary>
    Property Rs() As Integer
        Get
            Return mRs
        End Get
        Set(ByVal value As Integer)
            mRs = value
        End Set
    End Property
    ''' <summary>
    ''' Text of Document
    ''' </summary>
    Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = value
        End Set
    End Property

    ' ============================================================================
    '
    ' Subs/Functions (Die Methoden der Klasse)
    '
    ' ============================================================================
    ''' <param name="docId">DocId of Document</param>
    ''' <param name="cc">Orgaization code of Document</param>
    ''' <param name="docNo">Document number</param>
    ''' <param name="kd">Kind code</param>
    Sub New(ByVal docId As Long, ByVal cc As String, ByVal docNo As String, ByVal kd As String)
        mDocId = docId
        mCc = cc
        mDocNo = docNo
        mKd = kd
        ' Repeats the field initializer, so a new document is always visible until IsVisible is
        ' set.
        mIsVisible = True
    End Sub

End Class
