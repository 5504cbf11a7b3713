' One task status as built by ParseTaskStatList, with its icon already decoded from base64 into
' bytes. The parameterless constructor leaves the defaults shown on each property.
Namespace Tasks
Public Class TaskStat
    Public Property ID As Long = 0
    Public Property Text As String = ""
    ''' <summary>
    ''' Icon defaults to an empty array, so a default instance never has a Nothing icon.
    ''' </summary>
    Public Property Icon As Byte() = New Byte() {}
    Public Property IsFinish As Boolean = False
    Public Property Type As TaskStatType = TaskStatType.Regular
    Public Property Color As String
    Public Property Value As Long

    Public Sub New()
    End Sub
    Public Sub New(inID As Long, inText As String, inIcon As Byte(), inIsFinish As Boolean, inType As TaskStatType, inColor As String, inValue As Long)
        ID = inID
        Text = inText
        Icon = inIcon
        IsFinish = inIsFinish
        Type = inType
        Color = inColor
        Value = inValue

    End Sub
End Class

End Namespace
