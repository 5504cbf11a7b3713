''' <summary>
''' Calls that use meUsrId send 0 until Init or the usrId constructor has set it.
''' </summary>
Public Class ExtendedInterface

    ' create common user reference
    Private meUsrId As Long = 0

    ''' <summary>
    ''' init object
    ''' </summary>
    Sub New()

    End Sub


    ''' <summary>
    ''' init object
    ''' </summary>
    ''' <param name="usrId">user id</param>
    Sub New(ByVal usrId As Long)

        Init(usrId)

    End Sub


    ''' <summary>
    ''' init object
    ''' </summary>
    ''' <param name="usrId">The user id. Is needed for server requests</param>
    Public Sub Init(ByVal usrId As Long)

        Me.meUsrId = usrId

    End Sub


    ''' <summary>
    ''' Get all comments for a family and the comments history
    ''' </summary>
    ''' <param name="memId">the member id from the comment and history lists</param>
    ''' <param name="famId">the family id from the comment and history lists</param>
    ''' <param name="usrId">responsible task number for the family</param>
    ''' <returns>List of all comments for a family</returns>
    ''' <remarks>If the user is not relevant for the family no comments will be returned</remarks>
    Public Function GetCommentHistory(ByVal memId As Long, ByVal famId As Long, ByVal usrId As Long) As FamCommentList

        ' The server knows the user from the session; usrId is not sent.
        Return ServerDocComment.GetCommentHistory(memId, famId)

    End Function


    ''' <summary>
    ''' Get all family id´s of the given member id´s
    ''' </summary>
    ''' <param name="memIds">Collection of member id´s</param>
    ''' <returns>List of matching family id´s</returns>
    ''' <remarks>no remarks</remarks>
    Public Function GetSvrTabFromMemId(ByVal memIds() As Long) As SipResultSet
        ' Uses the id stored by Init, which is 0 if Init was never called.
        Return SipUploadMember.GetServerTab(Me.meUsrId, memIds)
    End Function


    ''' <summary>
    ''' upload members
    ''' </summary>
    ''' <param name="memIds">Collection of member id´s</param>
    ''' <returns>On success nothing, otherwise failure message or error description</returns>
    ''' <remarks>no remarks</remarks>
    Public Function UploadMember(ByVal memIds() As Long) As String

        ' Callers should treat any returned text as a failure message.
        Return SipUploadMember.Upload(Me.meUsrId, memIds)

    End Function


    ''' <summary>
    '''     retrieve additional fields of the server
    ''' </summary>
    ''' <returns>additional field list of the server</returns>
    Public Function GetAddFieldList() As AdditionalFieldList

        GetAddFieldList = InAdditionalField.GetFieldList()

    End Function


End Class
