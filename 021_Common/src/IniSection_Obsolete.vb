' Keeps the entries of one INI section and sends every change to the owning file through SetDirty.
' Named values are stored under their lowercased names, so lookups ignore case, while comments get
' keys built from "##Comment" and a running counter. Renaming takes two steps: an entry's Name
' setter stores the new name, then calls RenameValue with the old one, which moves the entry to
' its new key. The section's own Name setter works the same way with the file's RenameSection.
' WriteToSW writes the entries in the dictionary's enumeration order, using each entry's ToLine.
Imports System.IO
Imports Common.Diagnostics

Public Class IniSection_Obsolete

#Region "Members"

  Protected m_name As String = ""
  Protected m_iniFile As IniFile_Obsolete
  ''' <summary>
  ''' Only used to build distinct comment keys. It is never decremented, so keys stay unique even
  ''' after entries are deleted.
  ''' </summary>
  Protected m_commentCnt As Integer = 0

  ''' <summary>
  ''' Keys are lowercased value names, or "##Comment" plus the counter. Every lookup lowercases the
  ''' name, so the capital C keeps comment keys out of reach of name lookups.
  ''' </summary>
  Protected m_values As Dictionary(Of String, IniValue_Obsolete)

#End Region


#Region "Properties"

  ''' <summary>
  ''' The new name is stored before RenameSection is called, so the file receives the old name while
  ''' this section already reports the new one.
  ''' </summary>
  Public Property Name() As String
    Set(ByVal value As String)
      Dim oldname As String = m_name
      m_name = value
      m_iniFile.RenameSection(oldname)
    End Set
    Get
      ' Assigning to the property name sets the getter's return value.
      Name = m_name
    End Get
  End Property

#End Region

#Region "Functions"

  Public Sub New(ByVal iniFile As IniFile_Obsolete)
    m_iniFile = iniFile
    m_values = New Dictionary(Of String, IniValue_Obsolete)
  End Sub

  Public Sub SetDirty()
    m_iniFile.SetDirty()
  End Sub

  ''' <summary>
  ''' Puts a blank line before the first comment of each run of comments and one after the whole
  ''' section. For example, entries a, #x, #y and b give "a = 1", "", "#x", "#y", "b = 2", "".
  ''' </summary>
  Public Sub WriteToSW(ByVal sw As StreamWriter, ByVal writeSectionName As Boolean)
    Dim klv As KeyValuePair(Of String, IniValue_Obsolete)
    Dim lastLineWasComment As Boolean = False

    If writeSectionName Then sw.WriteLine("[" & m_name & "]")
    For Each klv In m_values
      If klv.Value.IsComment And Not lastLineWasComment Then
        sw.WriteLine("")
      End If
      lastLineWasComment = klv.Value.IsComment

      sw.WriteLine(klv.Value.ToLine)
    Next
    sw.WriteLine("")
  End Sub

  Public Function ValueExists(ByVal valueName As String) As Boolean
    valueName = valueName.ToLower
    Return (m_values.ContainsKey(valueName))
  End Function

  Public Function GetValue(ByVal valueName As String) As IniValue_Obsolete
    valueName = valueName.ToLower
    ' Item throws KeyNotFoundException for a missing name, so the callers here check ValueExists
    ' first.
    Return m_values.Item(valueName)
  End Function

  Public ReadOnly Property ValueCount() As Integer
    Get
      Return m_values.Count
    End Get
  End Property

  ''' <summary>
  ''' If the name already exists, the existing entry is returned and the value argument is ignored.
  ''' The value argument is used only for a new entry.
  ''' </summary>
  Public Function CreateValue(ByVal valueName As String, ByVal value As String) As IniValueString_Obsolete
    valueName = valueName.ToLower

    Dim oldVal As IniValueString_Obsolete

    If ValueExists(valueName) Then
      oldVal = TryCast(GetValue(valueName), IniValueString_Obsolete)

    Else
      Dim newVal As New IniValueString_Obsolete(Me)
      ' m_name is still Nothing at this point, so the Name setter's RenameValue call does nothing,
      ' and the entry is added under its key below.
      newVal.Name = valueName
      newVal.Value = value
      SetDirty()
      m_values.Add(valueName, newVal)
      oldVal = newVal
    End If

    Return oldVal
  End Function

  Public Function CreateComment(ByVal text As String) As IniComment_Obsolete
    Dim newVal As New IniComment_Obsolete(Me)
    newVal.Text = text
    m_commentCnt += 1
    m_values.Add("##Comment" & m_commentCnt.ToString, newVal)
    Return newVal
  End Function

  ''' <summary>
  ''' Called by an entry's Name setter after the new name is stored. The entry is found by its old
  ''' key and re-added under its current name. A name that differs only in case removes and re-adds
  ''' the same key. If the new name is taken, the throw leaves the entry under its old key while its
  ''' own name has already changed.
  ''' </summary>
  Public Sub RenameValue(ByVal oldname As String)
    If Not oldname Is Nothing Then
      oldname = oldname.ToLower
      If m_values.ContainsKey(oldname) Then
        Dim val As IniValue_Obsolete = m_values(oldname)
        Dim newname As String = val.Name.ToLower
        If newname <> oldname AndAlso m_values.ContainsKey(newname) Then
          Throw New ArgumentException("A value named " & newname & " already exists in the section.")
        End If
        m_values.Remove(oldname)
        SetDirty()
        m_values.Add(newname, val)
      End If
    End If
  End Sub

  ''' <summary>
  ''' A missing name is ignored and does not mark the file dirty.
  ''' </summary>
  Public Sub DeleteValue(ByVal valueName As String)
    If ValueExists(valueName) Then
      SetDirty()
      m_values.Remove(valueName.ToLower)
    End If
  End Sub

  Public Function TryGetValObj(ByVal valueName As String, ByRef valobj As IniValue_Obsolete) As Boolean
    If ValueExists(valueName) Then
      valobj = GetValue(valueName)
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Returns False both when the name is missing and when the entry is not a string value.
  ''' </summary>
  Public Function TryGetValObj(ByVal valueName As String, ByRef valStr As IniValueString_Obsolete) As Boolean
    If ValueExists(valueName) Then
      valueName = valueName.ToLower
      Dim valobj As IniValue_Obsolete = m_values(valueName)
      valStr = TryCast(valobj, IniValueString_Obsolete)
      If valStr Is Nothing Then
        Return False
      Else
        Return True
      End If
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Reading a missing name returns an empty string. Writing to a missing name does nothing, so new
  ''' entries must come from CreateValue.
  ''' </summary>
  Default Public Property ValStr(ByVal valueName As String) As String
    Get
      Dim val As IniValueString_Obsolete = Nothing
      If TryGetValObj(valueName, val) Then
        Return val.Value
      Else
        Return ""
      End If
    End Get
    Set(ByVal value As String)
      Dim val As IniValueString_Obsolete = Nothing
      If TryGetValObj(valueName, val) Then
        val.Value = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Reading a missing name returns 0. An existing entry goes through ValueLong, so text that is
  ''' not a number makes Long.Parse throw.
  ''' </summary>
  Public Property ValInt64(ByVal valueName As String) As Long
    Get
      Dim val As IniValueString_Obsolete = Nothing
      If TryGetValObj(valueName, val) Then
        Return val.ValueLong
      Else
        Return 0
      End If
    End Get
    Set(ByVal value As Long)
      Dim val As IniValueString_Obsolete = Nothing
      If TryGetValObj(valueName, val) Then
        val.ValueLong = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Reading a missing name is not side-effect free: it adds the default as a new entry and marks
  ''' the file dirty.
  ''' </summary>
  Public Function GetValue(ByVal valueName As String, ByVal defaultValue As String) As String
    Dim valobj As IniValue_Obsolete = Nothing
    If TryGetValObj(valueName, valobj) Then
      Return valobj.ValueStr
    Else
      CreateValue(valueName, defaultValue)
      Return defaultValue
    End If
  End Function

  Public Function GetValue(ByVal valueName As String, ByVal defaultValue As Long) As Long
    Dim valobj As IniValueString_Obsolete = Nothing
    If TryGetValObj(valueName, valobj) Then
      Return valobj.ValueLong
    Else
      ' The Long default is converted to text for storage, so 30 is stored as "30".
      CreateValue(valueName, defaultValue)
      Return defaultValue
    End If
  End Function

#End Region

End Class
