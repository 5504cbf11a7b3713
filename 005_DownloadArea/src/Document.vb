''' <summary>
''' Identifies one document by three strings, CC, DocNo and KD, which are fixed at construction and
''' exposed read-only. DocName joins them with single spaces, and GetCC_DocNo_Kd returns the same
''' join upper-cased, so "ep 123 a1" becomes "EP 123 A1". Each instance owns its own ImageInfo, and
''' Log prefixes messages with "ImageDownload - " before writing them.
''' </summary>
Public Class Document
    Public Sub New(ByVal inCC As String, ByVal inDocNo As String, ByVal inKD As String)
        mCC = inCC
        mDocNo = inDocNo
        mKD = inKD
    End Sub

    Private mCC As String = ""
    Private mDocNo As String = ""
    Private mKD As String = ""
    Public ReadOnly Property DocName() As String
        Get
            Return mCC & " " & mDocNo & " " & mKD
        End Get
    End Property

    Public ReadOnly Property CC() As String
        Get
            Return mCC
        End Get
    End Property

    Public ReadOnly Property DocNo() As String
        Get
            Return mDocNo
        End Get
    End Property

    Public ReadOnly Property KD() As String
        Get
            Return mKD
        End Get
    End Property

    Public Function GetCC_DocNo_Kd() As String
        Return (mCC & " " & mDocNo & " " & mKD).ToUpper
    End Function

    Public ImageInfo As New ImageInfo

    Private mPatId As Integer = -1

    ' protocol
    Private Sub Log(ByVal msg As String)
        Common.Diagnostics.Log.Write("ImageDownload - " + msg)
    End Sub

End Class
