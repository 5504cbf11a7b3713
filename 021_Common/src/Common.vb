' Holds process-wide shared state: one GlobalDeclarations2 instance carrying the database
' connection list, a unique-key helper, a cursor helper, screen-resolution fields and an
' ImageManager. The resolution fields start at zero until other code fills them. ImageManager
' hands out eight check-box and radio-box bitmaps from one locked, shared cache, so each image is
' loaded at most once per process and every caller gets the same Bitmap object.
Imports Common.Data.Database

Public Module GlobMain
    ''' <summary>
    ''' Initialised once for the module, so every user of Glob2 reads and writes the same fields.
    ''' </summary>
    Public Glob2 As GlobalDeclarations2 = New GlobalDeclarations2()

End Module

Public Class GlobalDeclarations2

    Public DbConnections As ConnectionList = New ConnectionList()

    Public _UniqKey As Common.Tools.UniqueKey = New Common.Tools.UniqueKey()

    Public Cursor As Tools.Cursor = New Tools.Cursor()

    ''' <summary>
    ''' Hundredths of a millimetre and twips per inch; at 96 pixels per inch, for example, one pixel
    ''' spans 1440 / 96 = 15 twips.
    ''' </summary>
    Public Const HMM_PER_INCH = 2540
    Public Const TWIPS_PER_INCH = 1440
    Public TWIPS_PER_PIXEL_H As Double = 0
    Public TWIPS_PER_PIXEL_V As Double = 0
    Public PIXEL_PER_INCH_H As Integer = 0
    Public PIXEL_PER_INCH_V As Integer = 0
    Public SCREEN_MM_H As Integer = 0
    Public SCREEN_MM_V As Integer = 0
    Public SCREEN_PIXEL_H As Integer = 0
    Public SCREEN_PIXEL_V As Integer = 0
    ''' <summary>
    ''' Nothing in this class sets this flag or the fields above, which all start at zero, so
    ''' readers should check the flag first.
    ''' </summary>
    Public ResolutionSettingsSet As Boolean = False

    Private imgManager As ImageManager = New ImageManager()
    Public ReadOnly Property Image As ImageManager
        Get
            Return imgManager
        End Get
    End Property


End Class

Public Class ImageManager
    Private Shared sh_LockObject As Object = New Object()
    ''' <summary>
    ''' Shared by every ImageManager instance; the Integer enum keys widen to Long here.
    ''' </summary>
    Private Shared sh_resImgLst As Dictionary(Of Long, Bitmap) = New Dictionary(Of Long, Bitmap)()

    Public ReadOnly Property CheckBoxUncheckedNorm As Bitmap
        Get
            Return GetImage(ImageKey.CheckBoxUncheckedNorm)
        End Get
    End Property

    Public ReadOnly Property CheckBoxUncheckedAct As Bitmap
        Get
            Return GetImage(ImageKey.CheckBoxUncheckedAct)
        End Get
    End Property

    Public ReadOnly Property CheckBoxCheckedNorm As Bitmap
        Get
            Return GetImage(ImageKey.CheckBoxCheckedNorm)
        End Get
    End Property

    Public ReadOnly Property CheckBoxCheckedAct As Bitmap
        Get
            Return GetImage(ImageKey.CheckBoxCheckedAct)
        End Get
    End Property

    Public ReadOnly Property RadioBoxUncheckedNorm As Bitmap
        Get
            Return GetImage(ImageKey.RadioBoxUncheckedNorm)
        End Get
    End Property

    Public ReadOnly Property RadioBoxUncheckedAct As Bitmap
        Get
            Return GetImage(ImageKey.RadioBoxUncheckedAct)
        End Get
    End Property

    Public ReadOnly Property RadioBoxCheckedNorm As Bitmap
        Get
            Return GetImage(ImageKey.RadioBoxCheckedNorm)
        End Get
    End Property

    Public ReadOnly Property RadioBoxCheckedAct As Bitmap
        Get
            Return GetImage(ImageKey.RadioBoxCheckedAct)
        End Get
    End Property

    ''' <summary>
    ''' The lock makes the check and the Add one step, so two threads asking for the same key cannot
    ''' both Add it, which would throw on the duplicate. The cached Bitmap itself is returned, so
    ''' changing or disposing it affects every later caller.
    ''' </summary>
    Private Shared Function GetImage(k As ImageKey) As Bitmap
        SyncLock sh_LockObject
            If Not sh_resImgLst.ContainsKey(k) Then
                sh_resImgLst.Add(k, GetImageFromResources(k))
            End If

            Return sh_resImgLst(k)
        End SyncLock
    End Function

    Private Shared Function GetImageFromResources(k As ImageKey) As Bitmap
        If k = ImageKey.CheckBoxUncheckedNorm Then
            Return My.Resources.CheckBoxUncheckedNorm
        ElseIf k = ImageKey.CheckBoxUncheckedAct Then
            Return My.Resources.CheckBoxUncheckedAct
        ElseIf k = ImageKey.CheckBoxCheckedNorm Then
            Return My.Resources.CheckBoxCheckedNorm
        ElseIf k = ImageKey.CheckBoxCheckedAct Then
            Return My.Resources.CheckBoxCheckedAct
        ElseIf k = ImageKey.RadioBoxUncheckedNorm Then
            Return My.Resources.RadioBoxUncheckedNorm
        ElseIf k = ImageKey.RadioBoxUncheckedAct Then
            Return My.Resources.RadioBoxUncheckedAct
        ElseIf k = ImageKey.RadioBoxCheckedNorm Then
            Return My.Resources.RadioBoxCheckedNorm
        ElseIf k = ImageKey.RadioBoxCheckedAct Then
            Return My.Resources.RadioBoxCheckedAct
        Else
            ' A key with no branch gets a blank 16 by 16 bitmap, which GetImage caches like any
            ' other.
            Return New Bitmap(16, 16)
        End If
    End Function

    Private Enum ImageKey As Integer
        CheckBoxUncheckedNorm = 1
        CheckBoxUncheckedAct = 2
        CheckBoxCheckedNorm = 3
        CheckBoxCheckedAct = 4
        RadioBoxUncheckedNorm = 5
        RadioBoxUncheckedAct = 6
        RadioBoxCheckedNorm = 7
        RadioBoxCheckedAct = 8
    End Enum
End Class
