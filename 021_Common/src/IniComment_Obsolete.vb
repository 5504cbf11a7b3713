''' <summary>
''' Represents a comment line inside an INI section. Text and ValueStr read and write the same
''' stored text, ToLine writes it after a "#", and IsComment returns True so the section's writer
''' can set comments apart. Neither setter marks the file dirty.
''' </summary>
Public Class IniComment_Obsolete
  Inherits IniValue_Obsolete

  Protected m_text As String = ""

  Public Sub New(ByVal sect As IniSection_Obsolete)
    MyBase.New(sect)
  End Sub

  Public Property Text() As String
    Get
      Return m_text
    End Get
    Set(ByVal value As String)
      m_text = value
    End Set
  End Property

  Public Overrides Function ToLine() As String
    Return "#" & m_text
  End Function

  Public Overrides ReadOnly Property IsComment() As Boolean
    Get
      Return True
    End Get
  End Property


  Public Overrides Property ValueStr() As String
    Get
      Return m_text
    End Get
    Set(ByVal value As String)
      m_text = value
    End Set
  End Property

End Class
