Imports System.ComponentModel
Public Class TextboxExt
    Inherits TextBox

    Public Sub New()
        ' The box fills its container cell, and AutoSize makes its height follow the font.
        MyBase.AutoSize = True
        Me.Dock = Windows.Forms.DockStyle.Fill
    End Sub

#Region "Textboxy enable"
    ' https://msdn.microsoft.com/en-us/library/system.windows.forms.control.backcolor%28v=vs.110%29.aspx
    ' https://www.vbforums.com/showthread.php?351694-Columns-in-DataGridView-with-long-strings-wrapped-to-multiple-lines-readonly
    ' https://social.msdn.microsoft.com/Forums/windows/en-US/4b6453bf-25d6-4ac9-a904-f97d0bdc4253/in-textbox-control-how-to-change-borderstyle-if-readonly-is-set-to-truereadonly-true-at-design?forum=winformsdatacontrols
    Private m_BackColorEnabled As System.Drawing.Color = Color.White
    Private m_TextBoxWhiteBorder As Long = 3 ' 3 pixel
    Private noEvent As Boolean = False

    Public Sub SetEnabledAdv(isEnabled As Boolean, bg As Color)
        ' Only the background colour changes; Enabled and ReadOnly stay as they are. noEvent is
        ' True only while the colour is being set.
        noEvent = True
        If isEnabled Then
            MyBase.BackColor = m_BackColorEnabled
        Else
            MyBase.BackColor = bg
        End If
        noEvent = False
    End Sub

    ''' <summary>
    ''' This stores a pixel count, which is 3 by default.
    ''' </summary>
    Public Property TextBoxWhiteBorder As Long
        Get
            Return m_TextBoxWhiteBorder
        End Get
        Set(value As Long)
            m_TextBoxWhiteBorder = value
        End Set
    End Property

#End Region


End Class
