' Describes one comment status: its id, label, sort value, permission, icon bytes, and whether it
' is for research tasks. The icon is kept as raw bytes and turned into a System.Drawing Bitmap or
' a WPF BitmapImage only when first read, then cached. Delete and Edit send requests built by
' Status.XML.Creator to InpDocCmt through ExecuteProcess. Edit also updates the local fields and
' resets the cached images.
Imports System.Drawing

Namespace Evaluation.Status
    Public Class Model
        Private _id As Int64
        Private _text As String
        ''' <summary>
        ''' This field is Public, unlike the others, because Manager sorts statuses by looking up
        ''' this field by name.
        ''' </summary>
        Public _value As Int64
        Private _icon As Byte()
        Private _iconImage As Bitmap
        Private _iconBitmap As System.Windows.Media.Imaging.BitmapImage
        ''' <summary>
        ''' The one-argument and four-argument constructors leave this at the enum's default zero
        ''' value.
        ''' </summary>
        Private _pms As DocCmtStatPmsType
        Private _forResearchTask As Boolean = False

        Public Sub New()
            Me.New(0, "", 0, DocCmtStatPmsType.none, New Byte() {}, False)
        End Sub
        ''' <summary>
        ''' Only the id and an empty icon are set. The text stays Nothing and the value stays zero.
        ''' </summary>
        Public Sub New(ByVal inId As Int64)
            _id = inId
            _icon = New Byte() {}
        End Sub
        Public Sub New(ByVal inId As Int64, ByVal inText As String, ByVal inValue As Int64, ByVal inIcon() As Byte)
            _id = inId
            _text = inText
            _value = inValue
            _icon = inIcon
        End Sub
        Public Sub New(ByVal inId As Integer, ByVal inText As String, ByVal inValue As Integer, ByVal inPms As DocCmtStatPmsType, ByVal inIcon() As Byte, ByVal inForResearchTask As Boolean)
            _id = inId
            _text = inText
            _value = inValue
            _pms = inPms
            _icon = inIcon
            _forResearchTask = inForResearchTask
        End Sub
        ''' <summary>
        ''' Id and Value narrow Int64 fields to Integer, so a stored number outside the Integer
        ''' range makes the getter throw an overflow exception.
        ''' </summary>
        Public ReadOnly Property Id As Integer
            Get
                Return _id
            End Get
        End Property
        Public ReadOnly Property Text As String
            Get
                Return _text
            End Get
        End Property
        Public ReadOnly Property Value As Integer
            Get
                Return _value
            End Get
        End Property
        Public ReadOnly Property Pms As DocCmtStatPmsType
            Get
                Return _pms
            End Get
        End Property
        Public ReadOnly Property Icon As Byte()
            Get
                Return _icon
            End Get
        End Property
        Public ReadOnly Property IconImage As Bitmap
            Get
                ' With no icon bytes the getter returns Nothing, and the check runs again on every
                ' read.
                If _iconImage Is Nothing AndAlso _icon.Length > 0 Then
                    ' The MemoryStream is not disposed, because an Image created from a stream
                    ' needs that stream to stay open for the image's lifetime.
                    _iconImage = Bitmap.FromStream(New System.IO.MemoryStream(_icon))
                End If
                Return _iconImage
            End Get
        End Property
        Public ReadOnly Property IconBitmap As System.Windows.Media.Imaging.BitmapImage
            Get
                If _iconBitmap Is Nothing AndAlso _icon.Length > 0 Then
                    _iconBitmap = ByteToBitmap(_icon)
                End If
                Return _iconBitmap
            End Get
        End Property
        Public ReadOnly Property ForResearchTask As Boolean
            Get
                Return _forResearchTask
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing for an empty array. Otherwise BeginInit and EndInit decode the bytes
        ''' from a MemoryStream into a WPF BitmapImage.
        ''' </summary>
        Public Shared Function ByteToBitmap(ByVal b As Byte()) As System.Windows.Media.Imaging.BitmapImage
            If b.Length = 0 Then Return Nothing
            Dim bitmapImage As New System.Windows.Media.Imaging.BitmapImage()
            bitmapImage.BeginInit()
            bitmapImage.StreamSource = New System.IO.MemoryStream(b)
            bitmapImage.EndInit()
            Return bitmapImage
        End Function

        Public Sub Delete()
            Dim res As String = ""
            Dim cErr As Integer = 0
            ' Only the server is asked to remove the status. This object's fields stay as they
            ' were.
            ExecuteProcess(ServerObject.Type.InpDocCmt, XML.Creator.Delete(Id), res, cErr, False, False)
        End Sub
        ''' <summary>
        ''' Local fields are updated only when the call succeeds and cErr is 0; otherwise the result is False.
        ''' </summary>
        Public Function Edit(ByVal inName As String, ByVal inValue As Int64, ByVal inIcon As Bitmap) As Boolean
            Dim res As String = ""
            Dim cErr As Integer = 0
            If Not ExecuteProcess(ServerObject.Type.InpDocCmt, XML.Creator.Edit(Id, inName, inValue, inIcon), res, cErr, False, False) OrElse cErr <> 0 Then Return False
            _text = inName
            _value = inValue
            ' With no new icon the old bytes are kept. _iconImage is still set to Nothing below,
            ' so IconImage rebuilds from the old bytes on its next read.
            If inIcon IsNot Nothing Then
                Using oMemoryStream As New System.IO.MemoryStream()
                    inIcon.Save(oMemoryStream, System.Drawing.Imaging.ImageFormat.Png)
                    _icon = oMemoryStream.ToArray()
                End Using
            End If
            _iconImage = inIcon
            ' Clearing the WPF cache makes IconBitmap decode _icon again, so it picks up the new
            ' PNG bytes.
            _iconBitmap = Nothing
            Return True
        End Function
    End Class
End Namespace
