' Grid column whose cells are SipRTFCell instances. It holds per-column display settings (fore,
' selection and read-only colours, and whole-text bold) that the cells read while painting, and it
' pushes ReadOnly changes down to every existing cell at its index.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Reflection
Namespace Controls
Public Class SipRTFColumn
    Inherits DataGridViewColumn

    Private meReadOnlyForeColor As Color = Color.Gray
    Private meForeColor As Color = Color.Black
    Private meSelectionForeColor As Color = Color.Black
    Private meWholeTextBold As Boolean = False

    Sub New()
        ' The given cell becomes the template the grid clones for new rows.
        MyBase.New(New SipRTFCell)
    End Sub

    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            'going back to the ValueSetting (SipRTFCell) because i have to shut off certain logic according to type-define cell
            MyBase.ReadOnly = value
            ' Each cell in this column is updated, so their overridden ReadOnly setters repaint
            ' them; without a grid only the column flag changes.
            If Me.DataGridView IsNot Nothing AndAlso Me.DataGridView.Rows IsNot Nothing Then
                For Each row As DataGridViewRow In Me.DataGridView.Rows
                    If row.Cells IsNot Nothing Then
                        row.Cells(Me.Index).ReadOnly = value
                    End If
                Next
            End If
        End Set
    End Property

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            ' Accepts Nothing, a SipRTFCell, or a type derived from SipRTFCell. Any other
            ' cell type fails this check and throws.
            If Not value Is Nothing AndAlso Not GetType(SipRTFCell).IsAssignableFrom(value.GetType) Then
                Throw New System.InvalidCastException("Must be a SipRTFCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' Selected-row text colour, black by default, copied by SipRTFCell on its first paint.
    ''' </summary>
    Public Property SelectionForeColor() As Color
        Get
            Return meSelectionForeColor
        End Get
        Set(ByVal value As Color)
            meSelectionForeColor = value
        End Set
    End Property

    Public Property ForeColor() As Color
        Get
            Return meForeColor
        End Get
        Set(ByVal value As Color)
            meForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gray by default; also copied by the cell only on its first paint.
    ''' </summary>
    Public Property ReadOnlyForeColor() As Color
        Get
            Return meReadOnlyForeColor
        End Get
        Set(ByVal value As Color)
            meReadOnlyForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' When True every run in this column's cells draws bold; unlike the colours it is read on
    ''' every paint.
    ''' </summary>
    Public Property WholeTextBold() As Boolean
        Get
            Return meWholeTextBold
        End Get
        Set(ByVal value As Boolean)
            meWholeTextBold = value
        End Set
    End Property


End Class
End Namespace
