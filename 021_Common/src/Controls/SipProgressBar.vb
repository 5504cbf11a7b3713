' A panel that paints three overlaid percentage bars and centred text by handing its state to
' SipProgressBarDesigner.Draw on each paint. Setting a percent stores it and repaints. When
' OneStepTimeMS is positive, setting GrayPercent instead starts a worker thread that raises the
' gray value in steps every half second, marshalling each step to the UI thread through Invoke.
Namespace Controls
''' <summary>
''' Progress bar.
''' Control not inherit from progress bar as ComponentModel atribute is being used.
''' Therefore we have to override custom props.
''' </summary>
''' <remarks></remarks>
Public Class SipProgressBar
    Inherits Panel

    Private meGreenPercent As Integer = 0
    Private meRedPercent As Integer = 0
    Private meGrayPercent As Integer = 0
    Private meText As String = ""
    Private meOneStepTimeMS As Integer = 0
    ''' <summary>
    ''' Held while animating, so a second gray target waits until the running animation has
    ''' finished.
    ''' </summary>
    Private ReadOnly meDrawLock As New Object()

    Public Property OneStepTimeMS() As Integer
        Get
            Return meOneStepTimeMS
        End Get
        Set(ByVal value As Integer)
            meOneStepTimeMS = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return meText
        End Get
        Set(ByVal value As String)
            meText = value
            Refresh()
        End Set
    End Property

    Public Property GrayPercent() As Integer
        Get
            Return meGrayPercent
        End Get
        Set(ByVal value As Integer)
            If meOneStepTimeMS > 0 Then
                StartDynamicDrawing(value)
            Else
                If (meGrayPercent <> value) Then
                    meGrayPercent = value
                    Me.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property GreenPercent() As Integer
        Get
            Return meGreenPercent
        End Get
        Set(ByVal value As Integer)
            ' With animation on, green and red repaint even when the value is unchanged; otherwise
            ' only a change repaints.
            If meOneStepTimeMS > 0 Then
                meGreenPercent = value
                Me.Refresh()
            Else
                If (meGreenPercent <> value) Then
                    meGreenPercent = value
                    Me.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property RedPercent() As Integer
        Get
            Return meRedPercent
        End Get
        Set(ByVal value As Integer)
            If meOneStepTimeMS > 0 Then
                meRedPercent = value
                Me.Refresh()
            Else
                If (meRedPercent <> value) Then
                    meRedPercent = value
                    Me.Refresh()
                End If
            End If
        End Set
    End Property

    Private Sub SetGrayPercent(ByVal val As Integer)
        ' Invoke blocks the worker until the control's own thread has stored the value and
        ' repainted.
        Invoke(New MethodInvoker(Sub() INVOKE_SetGrayPercent(val)))
    End Sub

    Private Sub INVOKE_SetGrayPercent(ByVal val As Integer)
        meGrayPercent = val
        Refresh()
    End Sub

    Private Sub StartDynamicDrawing(ByVal newVal As Integer)
        Dim th As New Threading.Thread(AddressOf TH_StartDynamicDrawing)
        th.Start(newVal)
    End Sub

    Private Sub TH_StartDynamicDrawing(ByVal newVal As Integer)
        Try
            SyncLock meDrawLock
            Dim timeInterval As Integer = 500   'ms
            ' The step size scales the remaining distance by the half-second tick over
            ' OneStepTimeMS: going from 10 to 60 with 1000 ms gives 50/1000*500 = 25, so the bar
            ' shows 35 and then 60. Steps below 1 become 1.
            Dim nbDividers As Integer = ((newVal - meGrayPercent) / CDbl(meOneStepTimeMS)) * timeInterval
            If nbDividers < 1 Then nbDividers = 1
            ' This only raises the value: a target at or below the current gray leaves it
            ' unchanged, and the last step may pass the target.
            While meGrayPercent < newVal
                SetGrayPercent(GrayPercent + nbDividers)
                Threading.Thread.Sleep(timeInterval)
            End While
            If GrayPercent < newVal Then
                SetGrayPercent(newVal)
            End If
            End SyncLock
        Catch ex As Exception
            Diagnostics.ErrorReporting.ReportError(ex)
        End Try
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        SipProgressBarDesigner.Draw(e.Graphics, Me.ClientRectangle, meGreenPercent, meRedPercent, meGrayPercent, Color.Black, Font, Me.Text)
    End Sub
End Class
End Namespace
