''' <summary>
''' Holds a named INI entry as text. ToLine writes it as "name = value". Value and ValueStr read and
''' write the same text and mark the file dirty through the section. ValueLong parses that text with
''' Long.Parse and returns 0 for empty or Nothing text. Setting ValueLong stores the number's
''' ToString.
''' </summary>
Public Class IniValueString_Obsolete
  Inherits IniValue_Obsolete

  Protected m_value As String

  Public Sub New(ByVal sect As IniSection_Obsolete)
    MyBase.New(sect)
  End Sub

  Public Overrides Function ToLine() As String
    Return m_name & " = " & m_value
  End Function

  Public Overrides Property ValueStr() As String
    Get
      Return m_value
    End Get
    Set(ByVal value As String)
      m_value = value
      SetDirty()
    End Set
  End Property

  Public Property ValueLong() As Long
    Get
      If String.IsNullOrEmpty(m_value) Then Return 0

      Return Long.Parse(m_value)
    End Get
    Set(ByVal value As Long)
      ' This setter stores the text and calls SetDirty.
      m_value = value.ToString
      SetDirty()
    End Set
  End Property

  Public Property Value() As String
    Get
      Return m_value
    End Get
    Set(ByVal value As String)
      m_value = value
      SetDirty()
    End Set
  End Property
End Class
