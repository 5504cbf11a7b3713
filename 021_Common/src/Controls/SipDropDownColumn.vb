' Defines a grid column whose cells are SipDropDownCell, with the template set in the constructor,
' plus a stored cursor and a color for read-only text.
Namespace Controls
Public Class SipDropDownColumn
    Inherits DataGridViewColumn

    ''' <summary>
    ''' ReadOnlyForeColor starts as gray and Cursor as the arrow cursor until they are set.
    ''' </summary>
    Private meReadOnlyForeColor As Color = Color.Gray
    Private meForeColor As Color = Color.Black
    Private meSelectionForeColor As Color = Color.Black
    Private meCursor As Cursor = Cursors.Arrow

    Public Sub New()
        MyBase.New(New SipDropDownCell)
    End Sub

#Region "Properties"
    Public Overrides Property CellTemplate() As System.Windows.Forms.DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridViewCell)
            ' Nothing passes this check. Any object that is not a SipDropDownCell or derived from
            ' it throws before the template is replaced.
            If (Not (value) Is Nothing) AndAlso _
                Not GetType(SipDropDownCell).IsAssignableFrom(value.GetType) Then

                Throw New InvalidCastException("Must be a SipDropDownCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property

    Public Property Cursor() As Cursor
        Get
            Return meCursor
        End Get
        Set(ByVal value As Cursor)
            meCursor = value
        End Set
    End Property

    Public Property ReadOnlyForeColor() As Color
        Get
            Return meReadOnlyForeColor
        End Get
        Set(ByVal value As Color)
            meReadOnlyForeColor = value
        End Set
    End Property

#End Region

End Class
End Namespace
