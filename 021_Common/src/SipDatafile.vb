''' <summary>
''' Abstract base for a data file bound to a path, leaving Save and Load to subclasses while
''' tracking unsaved changes and an optional autosave.
''' </summary>
Public MustInherit Class SipDataFile

    Protected m_fileName As String
    Protected m_isDirty As Boolean
    Protected m_autosave As Boolean


    Public Overridable Property FileName() As String
        Get
            Return m_fileName
        End Get
        Set(ByVal Value As String)
            m_fileName = Value
        End Set
    End Property


    Public Property IsDirty() As Boolean
        Get
            Return m_isDirty
        End Get
        Set(ByVal Value As Boolean)
            m_isDirty = Value
        End Set
    End Property

    Public Property AutoSave() As Boolean
        Get
            Return m_autosave
        End Get
        Set(ByVal Value As Boolean)
            m_autosave = Value
        End Set
    End Property

    Public MustOverride Sub Save()

    Public MustOverride Sub Load()


    ''' <summary>
    ''' With autosave on and a file name set, a change is saved at once and IsDirty is not set here.
    ''' Otherwise the change is only flagged for a later Save.
    ''' </summary>
    Public Sub SetDirty()
        If m_autosave AndAlso CanSave() Then
            Save()
        Else
            m_isDirty = True
        End If
    End Sub

    Public Function CanLoad() As Boolean
        If String.IsNullOrEmpty(m_fileName) Then Return False

        Return System.IO.File.Exists(m_fileName)
    End Function

    Public Function CanSave() As Boolean
        Return (Not String.IsNullOrEmpty(m_fileName))
    End Function


End Class
