''' <summary>
''' Base for entries kept in an IniSection_Obsolete. Each entry holds its name and its owning
''' section, and marks the file dirty through that section. Setting Name stores the new name first,
''' then asks the section to move the entry from its old key.
''' </summary>
Public MustInherit Class IniValue_Obsolete

  Protected m_name As String
  Protected m_section As IniSection_Obsolete

  Public Sub New(ByVal sect As IniSection_Obsolete)
    m_section = sect
  End Sub

  Public Overridable ReadOnly Property IsComment() As Boolean
    Get
      Return False
    End Get
  End Property


  Public Property Name() As String
    Set(ByVal value As String)
      Dim oldname As String = m_name
      m_name = value
      m_section.RenameValue(oldname)
    End Set
    Get
      Name = m_name
    End Get
  End Property

  Protected Sub SetDirty()
    m_section.SetDirty()
  End Sub

  Public MustOverride Function ToLine() As String

  Public MustOverride Property ValueStr() As String
End Class
