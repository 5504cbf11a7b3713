''' <summary>
''' Lets only the last of a burst of calls through: each MayHandle waits the given time and answers
''' True only when no newer call came in meanwhile. With doEvents the wait keeps the UI thread
''' pumping messages.
''' </summary>
Public Class MultipleCallHandler_Old
    Private meCallId As Long = 0
    Private ReadOnly meDoEvents As Boolean

    Public Sub New(Optional ByVal doEvents As Boolean = True)
        meDoEvents = doEvents
    End Sub

    Public Function MayHandle(ByVal milliseconds As Integer) As Boolean
        Dim myId As Long = Threading.Interlocked.Increment(meCallId)
        Dim until As Date = Date.Now.AddMilliseconds(milliseconds)
        Do While Date.Now < until
            If meDoEvents Then Application.DoEvents()
            Threading.Thread.Sleep(10)
            If Threading.Interlocked.Read(meCallId) <> myId Then Return False
        Loop
        Return Threading.Interlocked.Read(meCallId) = myId
    End Function
End Class
