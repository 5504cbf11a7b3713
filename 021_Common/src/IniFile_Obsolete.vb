#Region "Imports"

Imports Common.Diagnostics
Imports System.IO

#End Region

''' <summary>
''' Holds the whole file in memory: named sections in m_sections, plus a default section for values
''' that precede the first header. Files are read and written as ASCII. Every change sets the dirty
''' flag, and Load clears it.
''' </summary>
Public Class IniFile_Obsolete : Implements IIniFile_Obsolete

#Region "Properties"

#Region "Protected fields"

    ''' <summary>
    ''' Name of the file
    ''' </summary>
    Protected m_fileName As String

    ''' <summary>
    ''' Is the file dirty i.e. have changes been made to it
    ''' </summary>
    Protected m_isDirty As Boolean

    ''' <summary>
    ''' Encoding used to create the file
    ''' </summary>
    Protected m_encoding As System.Text.Encoding

    ''' <summary>
    ''' Default section containing values that precede the first section
    ''' </summary>
    Protected m_defaultSection As IniSection_Obsolete

    ''' <summary>
    ''' Dictionary containing the sections
    ''' </summary>
    Protected m_sections As Dictionary(Of String, IniSection_Obsolete)

#End Region

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Creates a new ini file object from a fully qualified file name
    ''' </summary>
    ''' <param name="fileName">The name of the ini file</param>
    Public Shared Function CreateNew(ByVal fileName As String) As IniFile_Obsolete
        ' Writes the file at once, truncating any existing file at that path to the current empty
        ' contents.
        Dim x As New IniFile_Obsolete(fileName)
        x.Create()
        Return x
    End Function

    ''' <summary>
    ''' Loads an ini file object from a fully qualified file name
    ''' </summary>
    ''' <param name="fileName">The name of the ini file</param>
    Public Shared Function Open(ByVal fileName As String) As IniFile_Obsolete
        ' Throws if the file is missing or unreadable.
        Dim x As New IniFile_Obsolete(fileName)
        x.Load()
        Return x
    End Function

    ''' <summary>
    ''' Create an empty ini file object without a file name
    ''' </summary>
    Public Sub New()
        m_fileName = Nothing
        ' A new object counts as changed until it is loaded.
        m_isDirty = True
        m_encoding = System.Text.Encoding.ASCII

        m_sections = _
            New Dictionary(Of String, IniSection_Obsolete)
    End Sub

    ''' <summary>
    ''' Create an empty ini file object from a fully qualified file name
    ''' </summary>
    ''' <param name="fileName">The name of the ini file</param>
    Public Sub New(ByVal fileName As String)
        m_fileName = fileName
        m_isDirty = True
        m_encoding = System.Text.Encoding.ASCII

        m_sections = _
            New Dictionary(Of String, IniSection_Obsolete)
    End Sub

#End Region

#Region "Basic load, save and create file functions"

    ''' <summary>
    ''' Loads an ini file
    ''' </summary>
    ''' <param name="fileName">The name of the ini file</param>
    Public Function Load(ByVal fileName As String) As Boolean Implements IIniFile_Obsolete.Load
        m_fileName = fileName
        m_isDirty = True
        m_sections = New Dictionary(Of String, IniSection_Obsolete)
        m_defaultSection = Nothing

        ' Returns False rather than throwing when the file is missing or unreadable.
        Return TryLoad()
    End Function

    ''' <summary>
    ''' Loads an ini file
    ''' </summary>
    ''' <param name="fileName">The name of the ini file</param>
    Public Function TryLoad(ByVal fileName As String) As Boolean
        Try
            m_fileName = fileName
            m_isDirty = True
            m_sections = New Dictionary(Of String, IniSection_Obsolete)
            m_defaultSection = Nothing

            ' Any failure, including a missing file, gives False. Sections read before the failure
            ' stay in m_sections.
            Load()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Set the dirty flag i.e. mark the file as having changes
    ''' </summary>
    Public Sub SetDirty()
        m_isDirty = True
    End Sub

    ''' <summary>
    ''' Set the dirty flag i.e. mark the file as having changes if the
    ''' supplied parameter is true
    ''' </summary>
    ''' <param name="dirty">A flag indicating if the file has changes</param>
    Public Sub SetDirty(ByVal dirty As Boolean)
        m_isDirty = dirty
    End Sub

    ''' <summary>
    ''' Gets a flag indicating whether this ini file has been modified
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return m_isDirty
        End Get
    End Property

    ''' <summary>
    ''' Gets the file name for this ini file
    ''' </summary>
    Public ReadOnly Property FileName() As String
        Get
            Return m_fileName
        End Get
    End Property

    ''' <summary>
    ''' Creates an ini file in the file system
    ''' </summary>
    Protected Sub Create()
        If Not Save() Then
            Throw New IOException("The ini file could not be created: " & m_fileName)
        End If
    End Sub

    ''' <summary>
    ''' Tries to open an ini file from the file system
    ''' </summary>
    Public Function TryLoad() As Boolean
        Try
            ' Checking first makes a missing file an ordinary False rather than an exception.
            If File.Exists(m_fileName) Then
                Load()
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Opens an ini file from the file system
    ''' </summary>
    ''' <exception type="System.IO.ErrorReadAcces"></exception>
    Public Sub Load()
        ' Reads into the existing sections without clearing them, so repeated headers, or a second
        ' call, merge into the same sections.
        Dim curSection As IniSection_Obsolete = Nothing
        Using inFile As FileStream = _
            New FileStream(m_fileName, FileMode.Open, FileAccess.Read)
            Using sr As StreamReader = _
                  New StreamReader(inFile, m_encoding)

                Do While Not sr.EndOfStream
                    Dim curLine As String = sr.ReadLine()

                    ' Lines that are blank or whitespace-only, or that are neither header, comment
                    ' nor contain "=", are dropped.
                    If Not String.IsNullOrEmpty(curLine) Then
                        curLine = curLine.Trim()
                        If curLine.StartsWith("[") AndAlso _
                            curLine.EndsWith("]") Then

                            ' Trim removes every leading and trailing bracket, so "[[a]]" becomes
                            ' section "a".
                            Dim x() As Char = {"[", "]"}
                            Dim sectionName As String = _
                                    curLine.Trim(x)

                            curSection = CreateSection(sectionName)
                        Else
                            ' Lines before any header go to the default section.
                            If curSection Is Nothing Then
                                curSection = DefaultSection
                            End If
                            ' All leading '#', quote and space characters are stripped, so "##
                            ' note" is stored as "note".
                            If curLine.StartsWith("#") Or curLine.StartsWith("'") Then
                                Dim comment As String = curLine.TrimStart("#' ".ToCharArray)
                                curSection.CreateComment(comment)
                            ElseIf curLine.Contains("=") Then
                                Dim splitter() As Char = {"="}
                                Dim x() As String = curLine.Split(splitter)
                                If x.Length = 2 Then
                                    Dim valueName As String = x(0)
                                    valueName = valueName.Trim()
                                    Dim value As String = x(1)
                                    value = value.Trim()
                                    ' Numeric text is stored exactly as read, so "007" stays "007".
                                    curSection.CreateValue(valueName, value)
                                Else
                                    ' With more than one "=" the line is split at the first one,
                                    ' so "a=b=c" gives name "a" and value "b=c".
                                    Dim idx As Integer = curLine.IndexOf("="c)
                                    Dim valueName As String = _
                                        curLine.Substring(0, idx).Trim
                                    Dim value As String = _
                                        curLine.Substring(idx + 1).Trim

                                    curSection.CreateValue(valueName, value)
                                End If
                            End If
                        End If
                    End If
                Loop

            End Using
        End Using
        ' CreateSection marks the file dirty while reading, so the flag is reset only after the
        ' whole file has been parsed.
        SetDirty(False)
    End Sub

    ''' <summary>
    ''' Tries to save the ini file to the file system
    ''' </summary>
    Public Function TrySave() As Boolean
        Try
            Save()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves the ini file to the file system
    ''' </summary>
    ''' <exception type="System.IO.ErrorWriteAcces"></exception>
    Public Function Save() As Boolean Implements IIniFile_Obsolete.Save

        ' The backup lands next to the ini file. If that copy fails, nothing is written and False
        ' is returned.
        Dim tmpFn As String = m_fileName & "." & Path.GetRandomFileName
        If File.Exists(m_fileName) Then
            Try
                File.Copy(m_fileName, tmpFn)
            Catch ex As Exception
                Return False
            End Try
        End If

        Try
            Using outFile As FileStream = _
                New FileStream(m_fileName, FileMode.OpenOrCreate, FileAccess.Write)

                ' OpenOrCreate does not truncate, so without SetLength(0) a shorter output would
                ' leave old bytes at the end.
                outFile.SetLength(0)

                Using sw As StreamWriter = _
                    New StreamWriter(outFile, m_encoding)

                    ' Default values go first, before any header, so Load puts them back into the
                    ' default section. An empty default section is skipped.
                    If DefaultSection.ValueCount > 0 Then
                        DefaultSection.WriteToSW(sw, False)
                    End If
                    For Each section As KeyValuePair(Of String, IniSection_Obsolete) In m_sections
                        section.Value.WriteToSW(sw, True)
                    Next

                End Using
            End Using
        Catch ex As Exception
            ' Restores the earlier file from the backup, and each step ignores its own failure. If
            ' no earlier file existed, the partial file is deleted and the copy fails, leaving no
            ' file.
            Try
                File.Delete(m_fileName)
            Catch ex1 As Exception
            End Try
            Try
                File.Copy(tmpFn, m_fileName)
            Catch ex1 As Exception
            End Try
            Try
                File.Delete(tmpFn)
            Catch ex1 As Exception
            End Try

            ' Failure is signalled only by False; the exception is not rethrown.
            Return False
        End Try

        ' A failure to delete the backup is ignored and the save still counts as successful.
        Try
            File.Delete(tmpFn)
        Catch ex As Exception
        End Try

        Return True
    End Function

#End Region

#Region "Create, rename and delete Sections and values"

#Region "Sections"

    ''' <summary>
    ''' Renames an existing section
    ''' </summary>
    ''' <param name="oldName">The existing section name</param>
    ''' <exception type="System.Argument"></exception>
    Public Sub RenameSection(ByVal oldName As String)
        ' Re-keys the section under its current Name, so the new name must be set on the section
        ' first. If another section already uses that name, Add throws after the old key has been
        ' removed.
        If Not oldName Is Nothing AndAlso _
                 m_sections.ContainsKey(oldName) Then
            Dim x As IniSection_Obsolete = m_sections(oldName)
            m_sections.Remove(oldName)
            SetDirty()
            m_sections.Add(x.Name, x)
        End If
    End Sub

    ''' <summary>
    ''' Creates a new section in the ini file if it does not already exist
    ''' </summary>
    ''' <param name="sectionName">The existing section name</param>
    ''' <exception type="System.Argument"></exception>
    Public Function CreateSection(ByVal sectionName As String) As IniSection_Obsolete
        ' Keys compare case-sensitively, and a Nothing name throws. The file is marked dirty only
        ' when a section is added.
        If m_sections.ContainsKey(sectionName) Then
            Return m_sections(sectionName)
        Else
            Dim x As New IniSection_Obsolete(Me)
            x.Name = sectionName
            SetDirty()
            m_sections.Add(sectionName, x)
            Return x
        End If
    End Function

    ''' <summary>
    ''' gets the default section for this Ini file
    ''' </summary>
    Protected ReadOnly Property DefaultSection() As IniSection_Obsolete
        Get
            ' Created on first use and kept out of m_sections, so Save never writes it with a
            ' header.
            If m_defaultSection Is Nothing Then
                m_defaultSection = New IniSection_Obsolete(Me)
                m_defaultSection.Name = "##DEFAULT"
            End If
            Return m_defaultSection
        End Get
    End Property

    ''' <summary>
    ''' Deletes a specific section
    ''' </summary>
    ''' <param name="sectionName">The existing section name</param>
    ''' <exception type="System.Argument"></exception>
    Public Sub DeleteSection(ByVal sectionName As String)
        If m_sections.ContainsKey(sectionName) Then
            SetDirty()
            m_sections.Remove(sectionName)
        End If
    End Sub

    ''' <summary>
    ''' Deletes all sections and all values in all sections
    ''' </summary>
    Public Sub ClearSections()
        SetDirty()
        m_sections.Clear()
    End Sub

    ''' <summary>
    ''' Deletes everything from the file
    ''' </summary>
    Public Sub Clear()
        ClearSections()
        ' This also drops the values that preceded the first header.
        m_defaultSection = New IniSection_Obsolete(Me)
    End Sub

#End Region

#Region "Values"

    ''' <summary>
    ''' Creates a value in the ini file
    ''' </summary>
    ''' <param name="sectionName">The section which contains the value we wish to create</param>
    ''' <param name="valueName">The specific value we wish to create</param>
    ''' <param name="value">The value to store</param>
    Public Sub CreateValue(ByVal sectionName As String, ByVal valueName As String, ByVal value As String)
        ' The section is created if it is missing.
        CreateSection(sectionName).CreateValue(valueName, value)
        SetDirty()
    End Sub
    Public Sub CreateValue(ByVal sectionName As String, ByVal valueName As String, ByVal value As Int64)
        CreateSection(sectionName).CreateValue(valueName, value)
        SetDirty()
    End Sub

    ''' <summary>
    ''' Deletes a specific value
    ''' </summary>
    ''' <param name="sectionName">The existing section name</param>
    ''' <param name="valueName">The existing value name</param>
    ''' <exception type="System.Argument"></exception>
    Public Sub DeleteValue(ByVal sectionName As String, _
                           ByVal valueName As String)
        If m_sections.ContainsKey(sectionName) Then
            m_sections(sectionName).DeleteValue(valueName)
            SetDirty()
        End If
    End Sub

    ''' <summary>
    ''' Gets value(s) in the ini file
    ''' </summary>
    ''' <param name="sectionName">The section which contains the value we wish to access</param>
    ''' <param name="valueName">The specific value we wish to access</param>
    ''' <param name="defaultValue">The value to return if the value is not found</param>
    ''' <returns>The value requested</returns>
    Public Function GetValue(ByVal sectionName As String, ByVal valueName As String, ByVal defaultValue As Int64) As Int64 Implements IIniFile_Obsolete.GetValue
        ' Reading through CreateSection adds a missing section and marks the file dirty, and that
        ' section is then written by the next Save. The section ValStr and ValInt64 getters do the
        ' same.
        Return CreateSection(sectionName).GetValue(valueName, defaultValue)
    End Function
    Public Function GetValue(ByVal sectionName As String, ByVal valueName As String, ByVal defaultValue As String) As String Implements IIniFile_Obsolete.GetValue
        Return CreateSection(sectionName).GetValue(valueName, defaultValue)
    End Function

    ''' <summary>
    ''' Gets value(s) in the ini file
    ''' </summary>
    ''' <param name="valueName">The specific value we wish to access</param>
    ''' <param name="defaultValue">The value to return if the value is not found</param>
    ''' <returns>The value requested</returns>
    Public Function GetValue(ByVal valueName As String, ByVal defaultValue As Int64) As Int64 Implements IIniFile_Obsolete.GetValue
        Return DefaultSection.GetValue(valueName, defaultValue)
    End Function
    Public Function GetValue(ByVal valueName As String, Optional ByVal defaultValue As String = "") As String Implements IIniFile_Obsolete.GetValue
        Return DefaultSection.GetValue(valueName, defaultValue)
    End Function

    ''' <summary>
    ''' Gets or sets value(s) in the ini file
    ''' </summary>
    ''' <param name="sectionName">The section which contains the value we wish to access</param>
    ''' <param name="valueName">The specific value we wish to access</param>
    ''' <returns>The value requested</returns>
    Public Property ValStr(ByVal sectionName As String, ByVal valueName As String) As String Implements IIniFile_Obsolete.ValStr
        Get
            Return CreateSection(sectionName).ValStr(valueName)
        End Get
        Set(ByVal value As String)
            CreateSection(sectionName).ValStr(valueName) = value
            SetDirty()
        End Set
    End Property
    Public Property ValInt64(ByVal sectionName As String, ByVal valueName As String) As Int64 Implements IIniFile_Obsolete.ValInt64
        Get
            Return CreateSection(sectionName).ValInt64(valueName)
        End Get
        Set(ByVal value As Int64)
            CreateSection(sectionName).ValInt64(valueName) = value
            SetDirty()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets value(s) in the ini file in the default section
    ''' </summary>
    ''' <param name="valueName">The specific value we wish to access</param>
    ''' <returns>The value requested</returns>
    Public Property ValStr(ByVal valueName As String) As String Implements IIniFile_Obsolete.ValStr
        Get
            Return DefaultSection.ValStr(valueName)
        End Get
        Set(ByVal value As String)
            DefaultSection.ValStr(valueName) = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets value(s) in the ini file in the default section
    ''' </summary>
    ''' <param name="valueName">The specific value we wish to access</param>
    ''' <returns>The value requested</returns>
    Public Property ValInt64(ByVal valueName As String) As Int64 Implements IIniFile_Obsolete.ValInt64
        Get
            Return DefaultSection.ValInt64(valueName)
        End Get
        Set(ByVal value As Int64)
            DefaultSection.ValInt64(valueName) = value
        End Set
    End Property

#End Region

#End Region

#Region "Text functions"

    ''' <summary>
    ''' Gets the Ini file as a string including comments
    ''' (structure will not be preserved)
    ''' </summary>
    Public Function GetAllText() As String Implements IIniFile_Obsolete.GetAllText
        Dim txt As String = ""
        Try
            ' Returns "" for both an empty and an unreadable file.
            txt = System.IO.File.ReadAllText(m_fileName, m_encoding)
        Catch ex As Exception
            txt = ""
        End Try

        Return txt
    End Function

    ''' <summary>
    ''' Sets the Ini file as a string including comments
    ''' (structure will be lost)
    ''' </summary>
    Public Function SetAllText(ByVal contents As String) As Boolean Implements IIniFile_Obsolete.SetAllText
        ' An empty tmpFn means no backup was taken because the file did not exist.
        Dim tmpFn As String = ""
        If (File.Exists(m_fileName)) Then
            tmpFn = m_fileName & "." & Path.GetRandomFileName
            Try
                File.Copy(m_fileName, tmpFn)
            Catch ex As Exception
                Return False
            End Try
        End If

        Try
            ' Uses File.WriteAllText's default UTF-8 encoding rather than m_encoding. The
            ' in-memory sections are left as they are, so call Load to pick up the new text.
            System.IO.File.WriteAllText(m_fileName, contents)
        Catch ex As Exception
            If (tmpFn <> "") Then
                Try
                    File.Delete(m_fileName)
                Catch ex1 As Exception
                End Try
                Try
                    File.Copy(tmpFn, m_fileName)
                Catch ex1 As Exception
                End Try
                Try
                    File.Delete(tmpFn)
                Catch ex1 As Exception
                End Try
            End If

            Return False
        End Try

        If (tmpFn <> "") Then
            Try
                File.Delete(tmpFn)
            Catch ex As Exception
            End Try
        End If

        Return True
    End Function

#End Region

End Class
