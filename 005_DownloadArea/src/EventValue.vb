''' <summary>
''' Payload type for ViewEvent, carrying a control name string that defaults to empty.
''' </summary>
Public Class EventValue
  Public Control As String = ""
End Class
