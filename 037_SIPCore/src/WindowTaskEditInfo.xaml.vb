' Code-behind that only loads the window's markup; no other setup happens.
Option Explicit On
Option Strict On


Public Class WindowTaskEditInfo

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
