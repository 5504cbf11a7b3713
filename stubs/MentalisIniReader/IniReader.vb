' Stand-in for Org.Mentalis.Files.IniReader (outside code, not served): reads and writes one ini
' file through the ini-parser package, sections and keys case-insensitive. Only the members that
' 035_PortableUpdaterV2 calls. Compiled into that project.
Imports IniParser
Imports IniParser.Model

Namespace Global.Org.Mentalis.Files

    Public Class IniReader
        Private m_Filename As String
        Private m_Parser As New FileIniDataParser
        Private m_Encoding As New System.Text.UTF8Encoding(False)

        Public Sub New(ByVal file As String)
            m_Filename = file
            With m_Parser.Parser.Configuration
                .CaseInsensitive = True
                .AllowDuplicateKeys = True
                .OverrideDuplicateKeys = True
                .AllowDuplicateSections = True
                .SkipInvalidLines = True
            End With
        End Sub

        ''' <summary>
        ''' Gives "" for a missing section or key.
        ''' </summary>
        Public Function ReadString(ByVal section As String, ByVal key As String) As String
            Dim data As SectionData = m_Parser.ReadFile(m_Filename, m_Encoding).Sections.GetSectionData(section)
            If data Is Nothing OrElse data.Keys(key) Is Nothing Then Return ""
            Return data.Keys(key)
        End Function

        ''' <summary>
        ''' Sets the key, adding the section if needed, and rewrites the file.
        ''' </summary>
        Public Function Write(ByVal section As String, ByVal key As String, ByVal value As String) As Boolean
            Try
                Dim data As IniData = m_Parser.ReadFile(m_Filename, m_Encoding)
                If Not data.Sections.ContainsSection(section) Then data.Sections.AddSection(section)
                data(section)(key) = value
                m_Parser.WriteFile(m_Filename, data, m_Encoding)
                Return True
            Catch
                Return False
            End Try
        End Function
    End Class
End Namespace
