Imports System.Collections.Generic
Imports System.Text
Imports System.IO

''' <summary>
''' Keeps an INI file in memory: a nameless default section for values before the first header, plus
''' named sections keyed by their exact, case-sensitive name. Changes mark the file dirty, and Load
''' clears the flag once reading is done.
''' </summary>
Public Class IniFile
    Implements IIniFile

#Region " Vars "

    Protected m_fileName As String
    Protected m_isDirty As Boolean
    Protected m_encoding As Encoding
    Protected m_defaultSection As IniSection
    Protected m_sections As Dictionary ( Of String, IniSection )

#End Region

#Region " Public methods "

    ''' <summary>
    ''' Writes the file straight away, even when it is empty. The Boolean from Save is dropped, so a
    ''' failed write still returns the object.
    ''' </summary>
    Public Shared Function CreateNew ( fileName As String ) As IniFile
        ' Create IniFile
        Dim _f As New IniFile ( fileName )
        
        ' Write file
        _f.Create ( )

        Return _f
    End Function

    ''' <summary>
    ''' Load throws when the file is missing or unreadable, so Open returns no object in that case.
    ''' </summary>
    Public Shared Function Open ( fileName As String ) As IniFile
        Dim _f As New IniFile ( fileName )
        _f.Load ( )
        Return _f
    End Function

    Public Sub New ( )
        m_fileName = Nothing
        m_isDirty = True
        ' ASCII is used for reading and for Save, so characters outside it read and write as "?".
        m_encoding = ASCIIEncoding.ASCII
        m_sections = New Dictionary ( Of String, IniSection ) ( )
    End Sub

    Public Sub New ( fileName As String )
        m_fileName = fileName
        m_isDirty = True
        m_encoding = ASCIIEncoding.ASCII
        m_sections = New Dictionary ( Of String, IniSection ) ( )
    End Sub

    ''' <summary>
    ''' Returns False instead of throwing when the file is missing or cannot be read.
    ''' RemoteConfigFile.Open relies on this False.
    ''' </summary>
    Public Function Load ( fileName As String ) As Boolean Implements IIniFile.Load
        m_fileName = fileName
        m_isDirty = True
        ' Sections are dropped so a reload does not merge with earlier content.
        m_sections = New Dictionary ( Of String, IniSection ) ( )
        m_defaultSection = Nothing
        Return TryLoad()
    End Function

    ''' <summary>
    ''' Unlike TryLoad(), this skips the existence check and reports a missing file through the
    ''' caught exception.
    ''' </summary>
    Public Function TryLoad ( fileName As String ) As Boolean
        Try
            m_fileName = fileName
            m_isDirty = True
            m_sections = New Dictionary ( Of String, IniSection ) ( )
            m_defaultSection = Nothing

            Load ( )
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub SetDirty ( )
        m_isDirty = True
    End Sub

    Public Sub SetDirty ( dirty As Boolean )
        m_isDirty = dirty
    End Sub

    Public ReadOnly Property IsDirty ( ) As Boolean
        Get
            Return m_isDirty
        End Get
    End Property

    Public ReadOnly Property FileName ( ) As String
        Get
            Return m_fileName
        End Get
    End Property

#End Region

#Region " Protected methods "

    Protected Sub Create ( )
        Save ( )
    End Sub

    ''' <summary>
    ''' The existence check lets a missing file give False without an exception.
    ''' </summary>
    Public Function TryLoad ( ) As Boolean
        Try
            If File.Exists ( m_fileName ) Then
                Load ( )
                Return True
            End If

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Throws FileNotFoundException when the file is missing (FileMode.Open). Content is added to
    ''' what is already in memory, and a section or value already present keeps its entry.
    ''' </summary>
    Public Sub Load ( )
        Dim currSection As IniSection = Nothing

        Using fs As New FileStream ( m_fileName, FileMode.Open, FileAccess.Read )
            Using sr As New StreamReader ( fs, m_encoding )
                While Not sr.EndOfStream
                    Dim line As String = sr.ReadLine ( )
                    ' Blank lines are skipped, so they are not preserved; Save adds its own
                    ' spacing.
                    If String.IsNullOrEmpty ( line ) Then Continue While

                    ' Trim whitespaces and tabs
                    line = line.Trim ( )

                    ' Check if this is a section
                    If line.StartsWith ( "[" ) AndAlso line.EndsWith ( "]" ) Then
                        ' Read section name
                        Dim trimChars ( ) As Char = {"["c, "]"c}
                        ' Trim strips every leading and trailing bracket, so "[[net]]" gives
                        ' "net". Spaces inside the brackets stay, so "[ net ]" gives " net ".
                        Dim sectionName As String = line.Trim ( trimChars )

                        ' A repeated header returns the existing section, so its values merge with
                        ' the earlier block.
                        currSection = CreateSection ( sectionName )
                    Else
                        If currSection Is Nothing Then
                            ' Lines before the first header belong to the nameless default
                            ' section.
                            currSection = DefaultSection
                        End If

                        ' Is this a comment line?
                        If line.StartsWith ( "#" ) Or line.StartsWith ( "'" ) Then
                            ' Create comment
                            Dim trimChars ( ) As Char = {"#"c, "'"c, " "c}
                            ' All leading '#', ''' and spaces are removed, so "## note" is stored
                            ' as "note" and written back as "#note".
                            Dim comment As String = line.TrimStart ( trimChars )
                            currSection.CreateComment ( comment )
                        Else
                            ' A value; is there an "="?
                            If line.Contains ( "=" ) Then
                                ' Split line
                                Dim splitChars ( ) As Char = {"="c}
                                ' Lines that are neither comments nor contain "=" never reach here
                                ' and are dropped without error.
                                Dim asStr ( ) As String = line.Split ( splitChars )
                                ' With exactly one "=", name and value are the two halves.
                                ' Otherwise the Else splits at the first "=", so "url = a=b" keeps
                                ' "a=b" as the value.
                                If asStr.Length = 2 Then
                                    Dim valueName As String = asStr ( 0 )
                                    valueName = valueName.Trim ( )

                                    Dim valueStr As String = asStr ( 1 )
                                    valueStr = valueStr.Trim ( )

                                    ' Numeric text is stored exactly as read, so "007" stays
                                    ' "007" and "+5" stays "+5". CreateValue lowercases the name,
                                    ' and a duplicate name keeps its first value; later lines with
                                    ' the same name are ignored.
                                    currSection.CreateValue ( valueName, valueStr )
                                Else
                                    Dim idx As Integer = line.IndexOf ( "="c )
                                    Dim valueName As String = line.Substring ( 0, idx ).Trim ( )
                                    Dim valueStr As String = line.Substring ( idx + 1 ).Trim ( )

                                    currSection.CreateValue ( valueName, valueStr )
                                End If
                            End If
                        End If
                    End If
                End While
            End Using
        End Using

        ' At this point, nothing was edited 
        SetDirty ( False )
    End Sub

    ''' <summary>
    ''' Save already turns its own write errors into False; this also catches anything thrown
    ''' outside those handlers.
    ''' </summary>
    Public Function TrySave ( ) As Boolean
        Try
            Save ( )
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' On failure the previous contents are restored from a copy and False is returned. True means
    ''' the whole file was written.
    ''' </summary>
    Public Function Save ( ) As Boolean Implements IIniFile.Save
        ' We need some protection for when the program crashes or power is suddenly lost during the writing of the INI file.
        ' First: copy the current INI file to a temporary file. If writing fails, then we can copy this temporary file
        ' back again to "fileName".
        Dim tempFilename As String = m_fileName & "." & Path.GetRandomFileName ( )

        ' Without an existing file no copy is made. If that first write then fails, the restore
        ' copy fails quietly and no file remains.
        If File.Exists ( m_fileName ) Then
            Try
                ' The copy lands next to the INI file, not in the process's current directory.
                File.Copy ( m_fileName, tempFilename )
            Catch ex As Exception
                ' If the backup cannot be made, the file is left untouched.
                Return False
            End Try
        End If

        Try
            Using fs As New FileStream ( m_fileName, FileMode.OpenOrCreate, FileAccess.Write )
                ' OpenOrCreate does not truncate. SetLength(0) stops a shorter new text from
                ' leaving old bytes at the end.
                fs.SetLength ( 0 )
                Using sw As New StreamWriter ( fs, m_encoding )
                    ' Default section has no name so ...
                    If DefaultSection.ValueCount > 0 Then
                        ' Written first and without a header, since on reload only lines before
                        ' the first header go back into the default section.
                        DefaultSection.WriteToSW ( sw, False )
                    End If

                    ' ... other values belong to a named section
                    For Each kvp As KeyValuePair ( Of String, IniSection ) In m_sections
                        kvp.Value.WriteToSW ( sw, True )
                    Next
                End Using
            End Using
        Catch ex As Exception
            ' Delete fileName file
            Try
                ' The partly written file is removed first, because File.Copy without overwrite
                ' fails on an existing target.
                File.Delete ( m_fileName )
            Catch ex2 As Exception
            End Try

            ' Try to restore the temporary filename
            Try
                File.Copy ( tempFilename, m_fileName )
            Catch ex2 As Exception
            End Try

            ' Delete the temporary file
            Try
                File.Delete ( tempFilename )
            Catch ex2 As Exception
            End Try

            Return False
        End Try

        ' Delete the temporary file
        Try
            ' A backup that cannot be deleted is left behind; the save still counts as done.
            File.Delete ( tempFilename )
        Catch ex2 As Exception
            ' Ignore
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Called by IniSection.Name after the new name is set, and re-keys the entry under its current
    ''' Name. An unknown oldName, such as "" on a section's first naming, does nothing. A new name
    ''' already in use makes Add throw after the old key is gone.
    ''' </summary>
    Public Sub RenameSection ( oldName As String )
        If oldName Is Nothing Then Return

        ' Get section
        If Not m_sections.ContainsKey ( oldName ) Then Return
        Dim valObj As IniSection = m_sections ( oldName )

        ' Remove
        m_sections.Remove ( oldName )

        ' Is the file dirty?
        SetDirty ( )

        ' Add again
        m_sections.Add ( valObj.Name, valObj )
    End Sub

#End Region

#Region " Section-related methods "

    ''' <summary>
    ''' Returns the existing section unchanged when the name is known. Section names match
    ''' case-sensitively, unlike value names.
    ''' </summary>
    Public Function CreateSection ( sectionName As String ) As IniSection
        ' Does the section exist?
        If m_sections.ContainsKey ( sectionName ) Then Return m_sections ( sectionName )

        ' Add it
        Dim _s As New IniSection ( Me )
        ' Name is set before Add, so the setter's RenameSection call has nothing to re-key and the
        ' section is stored once, below.
        _s.Name = sectionName

        ' Is the file dirty?
        SetDirty ( )

        m_sections.Add ( sectionName, _s )

        Return _s
    End Function

    ''' <summary>
    ''' Created on first use and never stored in m_sections, so DeleteSection and ClearSections do
    ''' not touch it. "##DEFAULT" is only a label and is never written.
    ''' </summary>
    Protected ReadOnly Property DefaultSection ( ) As IniSection
        Get
            If m_defaultSection Is Nothing Then
                m_defaultSection = New IniSection ( Me )
                m_defaultSection.Name = "##DEFAULT"
            End If

            Return m_defaultSection
        End Get
    End Property

    Public Sub DeleteSection ( sectionName As String )
        If m_sections.ContainsKey ( sectionName ) Then
            ' Is the file dirty?
            SetDirty ( )
            m_sections.Remove ( sectionName )
        End If
    End Sub

    Public Sub ClearSections ( )
        SetDirty ( )
        m_sections.Clear ( )
    End Sub

    ''' <summary>
    ''' Also leaves an empty default section, so values before any header are gone too.
    ''' </summary>
    Public Sub Clear ( )
        ClearSections ( )
        m_defaultSection = New IniSection ( Me )
    End Sub

#End Region

#Region " CreateValue(), DeleteValue() & GetValue() methods "

    ''' <summary>
    ''' An existing value keeps its old content; only a missing value is created. The file is marked
    ''' dirty either way.
    ''' </summary>
    Public Sub CreateValue ( sectionName As String, valueName As String, value As String )
        Dim sect As IniSection = CreateSection ( sectionName )
        sect.CreateValue ( valueName, value )

        ' Is the file dirty?
        SetDirty ( )
    End Sub

    ''' <summary>
    ''' CStr gives plain digits for a Long, e.g. 8080 becomes "8080".
    ''' </summary>
    Public Sub CreateValue ( sectionName As String, valueName As String, value As Long )
        Dim sect As IniSection = CreateSection ( sectionName )
        sect.CreateValue ( valueName, CStr ( value ) )

        ' Is the file dirty?
        SetDirty ( )
    End Sub

    ''' <summary>
    ''' Marks the file dirty whenever the section exists, even if the value does not.
    ''' </summary>
    Public Sub DeleteValue ( sectionName As String, valueName As String )
        If m_sections.ContainsKey ( sectionName ) Then
            Dim sect As IniSection = m_sections ( sectionName )
            sect.DeleteValue ( valueName )

            ' Is the file dirty?
            SetDirty ( )
        End If
    End Sub

    ''' <summary>
    ''' Reading has side effects: a missing section and a missing value are both created, the value
    ''' holding defaultValue, and the file becomes dirty. An existing value that is not a number
    ''' throws FormatException.
    ''' </summary>
    Public Function GetValue ( sectionName As String, valueName As String, defaultValue As Long ) As Long Implements IIniFile.GetValue
        Dim sect As IniSection = CreateSection ( sectionName )
        Return sect.GetValue ( valueName, defaultValue )
    End Function

    Public Function GetValue ( sectionName As String, valueName As String, defaultValue As String ) As String Implements IIniFile.GetValue
        Dim sect As IniSection = CreateSection ( sectionName )
        Return sect.GetValue ( valueName, defaultValue )
    End Function

    ''' <summary>
    ''' Same rules as the sectioned form, applied to the default section.
    ''' </summary>
    Public Function GetValue ( valueName As String, defaultValue As Long ) As Long Implements IIniFile.GetValue
        Return DefaultSection.GetValue ( valueName, defaultValue )
    End Function

    Public Function GetValue ( valueName As String, Optional defaultValue As String = "" ) As String Implements IIniFile.GetValue
        Return DefaultSection.GetValue ( valueName, defaultValue )
    End Function

#End Region

#Region " Properties "

    ''' <summary>
    ''' The getter creates a missing section, which marks the file dirty, and a missing value reads
    ''' as "". The setter only changes an existing value and never creates one, yet still marks the
    ''' file dirty.
    ''' </summary>
    Public Property ValStr ( sectionName As String, valueName As String ) As String Implements IIniFile.ValStr
        Get
            Dim sect As IniSection = CreateSection ( sectionName )
            Return sect.ValStr ( valueName )
        End Get

        Set ( value As String )
            Dim sect As IniSection = CreateSection ( sectionName )
            sect.ValStr ( valueName ) = value

            ' Is the file dirty?
            SetDirty ( )
        End Set
    End Property

    ''' <summary>
    ''' Same rules as ValStr. A missing value reads as 0, and non-numeric text throws
    ''' FormatException.
    ''' </summary>
    Public Property ValInt64 ( sectionName As String, valueName As String ) As Long Implements IIniFile.ValInt64
        Get
            Dim sect As IniSection = CreateSection ( sectionName )
            Return sect.ValInt64 ( valueName )
        End Get

        Set ( value As Long )
            Dim sect As IniSection = CreateSection ( sectionName )
            sect.ValInt64 ( valueName ) = value

            ' Is the file dirty?
            SetDirty ( )
        End Set
    End Property

    ''' <summary>
    ''' Only an existing value is changed; the setter never adds one.
    ''' </summary>
    Public Property ValStr ( valueName As String ) As String Implements IIniFile.ValStr
        Get
            Return DefaultSection.ValStr ( valueName )
        End Get

        Set ( value As String )
            DefaultSection.ValStr ( valueName ) = value
        End Set
    End Property

    Public Property ValInt64 ( valueName As String ) As Long Implements IIniFile.ValInt64
        Get
            Return DefaultSection.ValInt64 ( valueName )
        End Get

        Set ( value As Long )
            DefaultSection.ValInt64 ( valueName ) = value
        End Set
    End Property

#End Region

#Region " Text methods "

    ''' <summary>
    ''' Returns "" on any read error, so a missing file and an empty one look the same. Reads the
    ''' raw text and leaves the parsed sections alone.
    ''' </summary>
    Public Function GetAllText ( ) As String Implements IIniFile.GetAllText
        Dim fileContents As String = ""

        Try
            fileContents = File.ReadAllText ( m_fileName, m_encoding )
        Catch ex As Exception
            Return ""
        End Try

        Return fileContents
    End Function

    ''' <summary>
    ''' Replaces the file text wholesale without reparsing, so sections in memory keep their old
    ''' content until Load runs. File.WriteAllText without an encoding writes UTF-8, while Load and
    ''' GetAllText read with m_encoding.
    ''' </summary>
    Public Function SetAllText ( contents As String ) As Boolean Implements IIniFile.SetAllText
        Dim tempFilename As String = ""

        If File.Exists ( m_fileName ) Then
            tempFilename = m_fileName & "." & Path.GetRandomFileName ( )
            Try
                File.Copy ( m_fileName, tempFilename )
            Catch ex As Exception
                Return False
            End Try
        End If

        Try
            File.WriteAllText ( m_fileName, contents )
        Catch ex As Exception
            ' Restore
            If tempFilename <> "" Then
                ' An empty tempFilename means no file existed before, so there is nothing to
                ' restore.
                Try
                    File.Delete ( m_fileName )
                Catch
                End Try

                Try
                    File.Copy ( tempFilename, m_fileName )
                Catch
                End Try

                Try
                    File.Delete ( tempFilename )
                Catch
                End Try

            End If

            Return False
        End Try

        If tempFilename <> "" Then
            Try
                File.Delete ( tempFilename )
            Catch
            End Try
        End If

        Return True
    End Function

#End Region

End Class

''' <summary>
''' Holds the values and comments of one section. Value keys are lowercased names; comment keys are
''' "##Comment" plus a counter.
''' </summary>
Public Class IniSection

#Region " Vars "

    Protected m_name As String = ""
    Protected m_iniFile As IniFile
    Protected m_commentCnt As Integer = 0
    Protected m_values As Dictionary ( Of String, IniValue )

#End Region

#Region " Constructor "

    Public Sub New ( iniFile As IniFile )
        m_iniFile = iniFile
        m_values = New Dictionary ( Of String, IniValue ) ( )
    End Sub

#End Region

#Region " Properties "

    Public Property Name ( ) As String
        Get
            Return m_name
        End Get

        Set ( value As String )
            ' The old name is passed so IniFile can re-key this section; a section not in the
            ' file's dictionary is left as it is.
            Dim oldName As String = m_name
            m_name = value
            m_iniFile.RenameSection ( oldName )
        End Set
    End Property

#End Region

#Region " Methods "

    Public Sub SetDirty ( )
        m_iniFile.SetDirty ( )
    End Sub

    ''' <summary>
    ''' Saves all contents of this section to the StreamWriter.
    ''' </summary>
    ''' <param name="sw">StreamWriter to write contents to.</param>
    Public Sub WriteToSW ( sw As StreamWriter, writeSectionName As Boolean )
        Dim prevWasComment As Boolean = False

        ' Write section name
        If writeSectionName Then
            sw.WriteLine ( "[" + m_name + "]" )
        End If

        ' Write every value on a separate line, e.g. "valname = value"
        For Each kvp As KeyValuePair ( Of String, IniValue ) In m_values
            ' A blank line goes before a comment only when the entry before it did not add one.
            ' Three comments in a row therefore write: blank, #a, #b, blank, #c.
            If kvp.Value.IsComment And Not prevWasComment Then
                sw.WriteLine ( "" )
                prevWasComment = True
            Else
                prevWasComment = False
            End If

            sw.WriteLine ( kvp.Value.ToLine ( ) )
        Next

        ' Write line to add extra spacing
        sw.WriteLine ( "" )
    End Sub

    ''' <summary>
    ''' Checks whether a value exists.
    ''' </summary>
    ''' <param name="valueName">Name of the value.</param>
    ''' <returns>True if found. False if not.</returns>
    Public Function ValueExists ( valueName As String ) As Boolean
        ' Lowercasing makes lookups case-insensitive, and a Nothing name throws
        ' NullReferenceException. Comment keys keep an upper-case "C", so a lookup by name never
        ' matches a comment.
        valueName = valueName.ToLower ( )

        Return m_values.ContainsKey ( valueName )
    End Function

    ''' <summary>
    ''' Retrieves an IniValue object that represents the value name.
    ''' </summary>
    ''' <param name="valueName">Name of the value.</param>
    ''' <returns>An IniValue object.</returns>
    Public Function [GetValue] ( valueName As String ) As IniValue
        valueName = valueName.ToLower ( )

        ' Throws KeyNotFoundException when the name is missing.
        Return m_values ( valueName )
    End Function

    ''' <summary>
    ''' Returns the value count for this section.
    ''' </summary>
    Public ReadOnly Property ValueCount ( ) As Integer
        Get
            Return m_values.Count
        End Get
    End Property

    ''' <summary>
    ''' Creates a value. If the value exists already, then the existing value is returned unchanged.
    ''' </summary>
    ''' <param name="valueName">Name of value.</param>
    ''' <param name="value">Value.</param>
    ''' <returns>Returns the IniValueString object that belongs to this value.</returns>
    Public Function CreateValue ( valueName As String, value As String ) As IniValueString
        ' The first CreateValue call wins: a duplicate name returns the stored object and ignores
        ' the new value.
        valueName = valueName.ToLower ( )

        If ValueExists ( valueName ) Then
            Return TryCast ( GetValue ( valueName ), IniValueString )
        End If

        ' Create value
        Dim _i As New IniValueString ( Me )
        ' The first Name assignment passes Nothing to RenameValue, which returns at once, so the
        ' value is only added by the Add below.
        _i.Name = valueName
        _i.Value = value

        ' Is the file dirty?
        SetDirty ( )

        m_values.Add ( valueName, _i )

        Return _i
    End Function

    ''' <summary>
    ''' Creates a comment.
    ''' </summary>
    ''' <param name="text">Comment.</param>
    ''' <returns>Returns the IniComment object that belongs to this value.</returns>
    Public Function CreateComment ( text As String ) As IniComment
        ' Create comment
        Dim _i As New IniComment ( Me )
        ' Comments do not mark the file dirty and get no Name.
        _i.Text = text

        ' Increment comment count. Then set a name
        m_commentCnt = m_commentCnt + 1
        ' The counter only grows, so each comment key in a section stays unique even after
        ' deletes.
        m_values.Add ( "##Comment" + m_commentCnt.ToString ( ), _i )

        Return _i
    End Function

    ''' <summary>
    ''' Renames the value with the specified name
    ''' </summary>
    ''' <param name="oldname">Old name of value.</param>
    Public Sub RenameValue ( oldname As String )
        ' The new key is Name exactly as set, not lowercased. Lookups lowercase their argument, so
        ' only a lowercase Name stays reachable. A name already in use makes Add throw after the
        ' old key is removed.
        If oldname Is Nothing Then Return

        ' Try to grab value
        If Not m_values.ContainsKey ( oldname ) Then Return

        Dim valObj As IniValue = m_values ( oldname )

        ' Remove
        m_values.Remove ( oldname )

        ' Is the file dirty?
        SetDirty ( )

        ' Add again
        m_values.Add ( valObj.Name, valObj )
    End Sub

    ''' <summary>
    ''' Deletes a value.
    ''' </summary>
    ''' <param name="valueName">Name of value.</param>
    Public Sub DeleteValue ( valueName As String )
        ' Marks the file dirty only when the value exists.
        If ValueExists ( valueName ) Then
            ' Is the file dirty?
            SetDirty ( )

            m_values.Remove ( valueName.ToLower ( ) )
        End If
    End Sub

#End Region

#Region " GetValue() methods "

    ''' <summary>
    ''' Attempts to get the IniValue object belonging to valueName. If valueName does not exist, then this function
    ''' will return false and leave valobj unchanged.
    ''' </summary>
    ''' <param name="valueName">Value name to look for.</param>
    ''' <param name="valobj">Reference to IniValue object.</param>
    ''' <returns>True if value exists. False if not.</returns>
    Public Function TryGetValObj ( valueName As String, ByRef valobj As IniValue ) As Boolean
        If ValueExists ( valueName ) Then
            valobj = GetValue ( valueName )
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Attempts to get the IniValueString object belonging to valueName. If valueName does not exist or is not a
    ''' IniValueString object, then this function will return false.
    ''' </summary>
    ''' <param name="valueName">Value name to look for.</param>
    ''' <param name="valStr">Reference to IniValueString object.</param>
    ''' <returns>True if value exists and is a string. False if not.</returns>
    Public Function TryGetValObj ( valueName As String, ByRef valStr As IniValueString ) As Boolean
        If ValueExists ( valueName ) Then
            valueName = valueName.ToLower ( )
            Dim valObj As IniValue = m_values ( valueName )

            ' TryCast sets valStr to Nothing for a non-string entry, so a False result can still
            ' overwrite the caller's variable.
            valStr = TryCast ( valObj, IniValueString )
            If Not valStr Is Nothing Then Return True

            Return False
        End If

        Return False
    End Function

    ''' <summary>
    ''' Default property, so section("name") reads a string. A missing or non-string value reads as
    ''' "", and the setter ignores it.
    ''' </summary>
    Default Public Property [ValStr] ( valueName As String ) As String
        Get
            Dim valObj As IniValueString = Nothing

            If TryGetValObj ( valueName, valObj ) Then
                Return valObj.Value
            End If

            Return ""
        End Get

        Set ( value As String )
            Dim valObj As IniValueString = Nothing

            If TryGetValObj ( valueName, valObj ) Then
                valObj.Value = value
            End If
        End Set
    End Property

    Public Property [ValInt64] ( valueName As String ) As Long
        Get
            Dim valObj As IniValueString = Nothing

            If TryGetValObj ( valueName, valObj ) Then
                ' Non-numeric text throws FormatException here.
                Return valObj.ValueLong
            End If

            Return 0
        End Get

        Set ( value As Long )
            Dim valObj As IniValueString = Nothing

            If TryGetValObj ( valueName, valObj ) Then
                valObj.ValueLong = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' A missing value is created with defaultValue, so the next Save writes it.
    ''' </summary>
    Public Function GetValue ( valueName As String, defaultValue As String ) As String
        Dim valObj As IniValue = Nothing

        If TryGetValObj ( valueName, valObj ) Then Return valObj.ValueStr

        CreateValue ( valueName, defaultValue )
        Return defaultValue
    End Function

    ''' <summary>
    ''' Same as the string form, but an existing non-numeric value throws FormatException instead of
    ''' returning defaultValue.
    ''' </summary>
    Public Function GetValue ( valueName As String, defaultValue As Long ) As Long
        Dim valObj As IniValueString = Nothing

        If TryGetValObj ( valueName, valObj ) Then Return valObj.ValueLong

        CreateValue ( valueName, CStr ( defaultValue ) )
        Return defaultValue
    End Function

#End Region

End Class

''' <summary>
''' Base for one line of a section; Name is its key in the owning section.
''' </summary>
Public MustInherit Class IniValue

#Region " Vars "

    Protected m_name As String
    Protected m_section As IniSection

#End Region

#Region " Constructors "

    Public Sub New ( sect As IniSection )
        m_section = sect
    End Sub

#End Region

#Region " Accessors & properties "

    Public Overridable ReadOnly Property IsComment ( ) As Boolean
        Get
            Return False
        End Get
    End Property

    Public Property Name ( ) As String
        Get
            Return m_name
        End Get

        Set ( value As String )
            Dim oldName As String = m_name
            m_name = value
            ' Re-keys the entry in the section; RenameValue does not lowercase the new name.
            m_section.RenameValue ( oldName )
        End Set
    End Property

#End Region

    Public MustOverride Function ToLine ( ) As String
    Public MustOverride Property ValueStr ( ) As String

#Region " Protected methods "

    Protected Sub SetDirty ( )
        m_section.SetDirty ( )
    End Sub

#End Region

End Class

Public Class IniValueString
    Inherits IniValue

#Region " Vars "

    Protected m_value As String

#End Region

#Region " Constructors "

    Public Sub New ( sect As IniSection )
        MyBase.New ( sect )
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Writes "name = value", e.g. "port = 8080". Load trims both sides, so spaces at the ends of a
    ''' value do not survive a reload.
    ''' </summary>
    Public Overloads Overrides Function ToLine ( ) As String
        Return m_name + " = " + m_value
    End Function

#End Region

#Region " Properties "

    Public Overloads Overrides Property ValueStr ( ) As String
        Get
            Return m_value
        End Get

        Set ( value As String )
            m_value = value

            ' Is the file dirty?
            SetDirty ( )
        End Set
    End Property

    Public Property ValueLong As Long
        Get
            ' Empty or Nothing text reads as 0 instead of throwing.
            If String.IsNullOrEmpty ( m_value ) Then Return 0

            ' Non-numeric text throws FormatException.
            Return Long.Parse ( m_value )
        End Get

        Set ( value As Long )
            ' Like Value and ValueStr, this setter marks the file dirty.
            m_value = value.ToString ( )
            SetDirty ( )
        End Set
    End Property

    Public Property Value As String
        Get
            Return m_value
        End Get

        Set ( value As String )
            m_value = value

            ' Is the file dirty?
            SetDirty ( )
        End Set
    End Property

#End Region

End Class

Public Class IniComment
    Inherits IniValue

#Region " Vars "

    Protected m_text As String = ""

#End Region

#Region " Getters & Setters "

    Public Property [Text] ( ) As String
        Get
            Return m_text
        End Get

        Set ( value As String )
            ' Does not mark the file dirty.
            m_text = value
        End Set
    End Property

#End Region

#Region " Constructors & Destructors "

    Public Sub New ( sect As IniSection )
        MyBase.New ( sect )
    End Sub

#End Region

#Region " Overridden methods "

    Public Overrides Function ToLine ( ) As String
        ' Writes "#" with no space. Load strips it again, so the text round-trips as long as it
        ' does not start with "#", "'" or a space.
        Return "#" + m_text
    End Function

    Public Overrides ReadOnly Property IsComment ( ) As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Property ValueStr ( ) As String
        Get
            Return m_text
        End Get

        Set ( value As String )
            m_text = value
        End Set
    End Property

#End Region

End Class
