Imports TF = SIP.TextFormatting

Namespace BELTETO.TextHighlighting

    ''' <summary>
    ''' A group made from the terms of the last search. Schema.RemoveSynonymsFromSearch takes
    ''' these groups out again before the terms of the next search come in.
    ''' </summary>
    Public Class SynonymGroupS
        Inherits SynonymGroup

        Public Sub New(ByVal parent As Schema, ByVal name As String)
            MyBase.New(parent, name, CType(Nothing, TF.FormatStyle))
        End Sub

        Public Sub New(ByVal parent As Schema, ByVal name As String, ByVal style As TF.FormatStyle)
            MyBase.New(parent, name, style)
        End Sub

        Public Overrides ReadOnly Property IsFromSearch() As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The style that new synonym groups start with; a random colour where Random... is set.
    ''' </summary>
    Public Class SynonymGroupTemplate
        Public Shared Property RandomForeColor As Boolean = False
        Public Shared Property RandomBackColor As Boolean = True
        Public Shared Property ForeColor As New TF.FormatColor(Color.Black)
        Public Shared Property BackColor As New TF.FormatColor(Color.Yellow)
        Public Shared Property Bold As Boolean = False
        Public Shared Property Italic As Boolean = False
        Public Shared Property Underlined As Boolean = False
        Public Shared Property Strikeout As Boolean = False
    End Class

End Namespace
