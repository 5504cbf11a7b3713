Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The images of the applicant dialogs (My/Resources/Resources.resx).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ApplicantClass2.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property appl() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("appl"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property down() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("down"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property magnifier_left() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("magnifier_left"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property up() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("up"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
