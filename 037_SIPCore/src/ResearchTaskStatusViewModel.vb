' Wraps a research task status record for WPF binding and resolves its ids into task, project and
' status objects each time a property is read. Nothing is cached. The text, value, icon and color
' properties all go through TaskItemStat, which repeats the status lookup on every read. Each of
' them falls back to an empty string, zero or Nothing when no status is set. The brush uses
' ChangeLightness to derive a darker outer color from the status color.
Imports IxsaLix.Types
Imports WPFCommon
Imports System.ComponentModel

Public Class ResearchTaskStatusViewModel 
	Inherits BaseViewModel

    Public Sub New(inModel As VelneZa.Tasks.Research.ResearchTaskStatus)
        _model = inModel
    End Sub

    Private ReadOnly _model As VelneZa.Tasks.Research.ResearchTaskStatus

    Public ReadOnly Property Count() As Long
        Get
            Return _model.Count
        End Get
    End Property

    Public ReadOnly Property Task() As VelneZa.Tasks.Research.ResearchTask
        Get
            Return VelneZa.Tasks.Research.ResearchTaskManager.GetResearchTask(_model.ResTaskId)
        End Get
    End Property

    Public ReadOnly Property Project() As VelneZa.Projects.Model
        Get
            Return VelneZa.Projects.ProjectManager.GetProject(_model.ProjectId)
        End Get
    End Property

    Public ReadOnly Property TaskItemStat() As VelneZa.Tasks.TaskStat
        Get
            ' A StatId of zero or below means no status is assigned, so the status manager is not
            ' asked at all.
            If _model.StatId > 0 Then
                Return VelneZa.Tasks.TaskStatusManager.GetTaskStatus(_model.StatId)
            End If

            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Status() As String
        Get
            ' TaskItemStat is read twice here, so the status manager is queried twice per read of
            ' this property.
            If TaskItemStat IsNot Nothing Then
                Return TaskItemStat.Text
            End If

            Return ""
        End Get
    End Property

    Public ReadOnly Property StatusValue() As Long
        Get
            If TaskItemStat IsNot Nothing Then
                Return TaskItemStat.Value
            End If

            Return 0
        End Get
    End Property

    Public ReadOnly Property StatusIcon() As System.Windows.Media.ImageSource
        Get
            If TaskItemStat IsNot Nothing Then
                ' Any failure while decoding the icon bytes, including a null byte array given to
                ' the MemoryStream, ends in Nothing, so the binding never sees the exception.
                Try
                    Using img As System.Drawing.Bitmap = System.Drawing.Bitmap.FromStream(
                        New IO.MemoryStream(TaskItemStat.Icon))
                        ' The conversion runs inside the Using block, so the Bitmap is disposed
                        ' only after ConvertImgToImageSource has returned.
                        Return ImageConverter.ConvertImgToImageSource(img)
                    End Using
                Catch ex As Exception
                    Return Nothing
                End Try
            End If

            Return Nothing
        End Get
    End Property

    Public ReadOnly Property StatusColor() As System.Windows.Media.RadialGradientBrush
        Get
            If TaskItemStat Is Nothing Then
                Return Nothing
            End If

            Dim clr1 As System.Windows.Media.Color = System.Windows.Media.ColorConverter.ConvertFromString(TaskItemStat.Color)
            ' Lightness 4 gives a factor of 1.0 + 3 × (−0.6 / 9) = 0.8, so a channel of 200
            ' becomes 160 at the outer gradient stop.
            Dim clr2 As System.Windows.Media.Color = ChangeLightness(clr1, 4)

            Dim gsc As New System.Windows.Media.GradientStopCollection
            gsc.Add(New System.Windows.Media.GradientStop(clr1, 0))
            gsc.Add(New System.Windows.Media.GradientStop(clr2, 1))
            Dim brush As New System.Windows.Media.RadialGradientBrush(gsc)
            ' The origin sits just outside the top left corner, so the full status color starts
            ' there and darkens toward the far edges.
            brush.GradientOrigin = New System.Windows.Point(-0.1, -0.1)
            brush.Center = New System.Windows.Point(0.075, 0.015)
            brush.RadiusX = 1.05
            brush.RadiusY = 0.9

            Return brush
        End Get
    End Property

    ''' <summary>
    ''' Together these map lightness 1 to 10 linearly onto a channel factor of 1.0 down to 0.4, so a
    ''' higher lightness gives a darker color.
    ''' </summary>
    Const MinLightness As Integer = 1
    Const MaxLightness As Integer = 10
    Const MinLightnessCoef As Single = 1.0
    Const MaxLightnessCoef As Single = 0.4

    ''' <summary>
    ''' Clamps the lightness into 1 to 10 and scales each RGB channel by the matching factor. A
    ''' value of 0 acts as 1 and leaves the color unchanged, and 15 acts as 10.
    ''' </summary>
    Public Shared Function ChangeLightness(clr As System.Windows.Media.Color, lightness As Integer) As System.Windows.Media.Color
        If (lightness < MinLightness) Then
            lightness = MinLightness
        ElseIf (lightness > MaxLightness) Then
            lightness = MaxLightness
        End If

        ' This is the change of factor per lightness step: (0.4 − 1.0) / 9 ≈ −0.0667.
        Dim variableCoef As Single = (MaxLightnessCoef - MinLightnessCoef) / (MaxLightness - MinLightness)
        Dim lightnessCoef As Single = MinLightnessCoef + ((lightness - MinLightness) * variableCoef)

        ' FromRgb sets alpha to 255, so any transparency of the input is lost. At lightness 10 a
        ' channel of 255 becomes 102.
        Return System.Windows.Media.Color.FromRgb(clr.R * lightnessCoef, clr.G * lightnessCoef, clr.B * lightnessCoef)
    End Function
End Class
