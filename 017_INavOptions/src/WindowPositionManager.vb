' Persists each window's size, position and maximized state in an XML file in the user's
' application data folder. Each window is one child element of the root, named after the window,
' with width, height, x, y and ismax attributes. Create builds the manager, runs Init and
' registers it as SipSimpleForm.PositionSaver, so forms reach Load and Save through
' IPositionSaver. Init must run first, because it sets the document and root that both methods
' use.
Imports Common.Forms
Imports Common
Imports System.Xml

Public Class WindowPositionManager
    Implements IPositionSaver

    Protected m_fileName As String
    Protected m_xml As XmlDocument
    Protected m_root As XmlNode

    Public Shared Sub Create()
        Dim filename As String
        Dim manager As WindowPositionManager

        filename = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\windowpositions.xml"
        manager = New WindowPositionManager(filename)
        manager.Init()
        SipSimpleForm.PositionSaver = manager

    End Sub


    Public Sub New(ByVal fileName As String)
        m_fileName = fileName
    End Sub

    Public Sub Init()
        m_xml = New XmlDocument()
        ' With no resolver, external resources referenced by the file are not fetched while it
        ' loads.
        m_xml.XmlResolver = Nothing
        If IO.File.Exists(m_fileName) Then
            Try
                m_xml.Load(m_fileName)
                m_root = m_xml.FirstChild
            Catch ex As XmlException
                ' A malformed file is replaced by an empty root, and the next Save overwrites it
                ' on disk.
                m_root = m_xml.CreateNode(XmlNodeType.Element, "WindowPositions", Nothing)
                m_xml.AppendChild(m_root)
            End Try
        Else
            m_root = m_xml.CreateNode(XmlNodeType.Element, "WindowPositions", Nothing)
            m_xml.AppendChild(m_root)
        End If
    End Sub

    Public Function Load(ByVal name As String, ByRef Width As Integer, ByRef Height As Integer, _
                           ByRef x As Integer, ByRef y As Integer, ByRef isMax As Boolean) As Boolean Implements Common.IPositionSaver.Load

        Dim child As XmlNode

        If Not m_root Is Nothing Then

            ' Elements are matched by exact, case-sensitive name, and the first match wins.
            For Each child In m_root.ChildNodes
                If child.Name.Equals(name) Then
                    ' A missing or non-numeric attribute raises an exception to the caller rather
                    ' than returning False.
                    Width = Integer.Parse(child.Attributes("width").Value)
                    Height = Integer.Parse(child.Attributes("height").Value)
                    x = Integer.Parse(child.Attributes("x").Value)
                    y = Integer.Parse(child.Attributes("y").Value)
                    ' Only the string "1" counts as maximized; any other value reads as not
                    ' maximized.
                    isMax = child.Attributes("ismax").Value.Equals("1")
                    Return True
                End If
            Next
        End If
        ' False is returned when no element matches or no root exists, and the ByRef arguments are
        ' left unchanged.
        Return False

    End Function

    Public Sub Save(ByVal name As String, ByVal Width As Integer, ByVal Height As Integer, _
        ByVal x As Integer, ByVal y As Integer, ByVal isMax As Boolean) Implements Common.IPositionSaver.Save
        Dim child, node As XmlNode
        Dim att As XmlAttribute

        child = Nothing
        ' Requires Init to have set m_root.
        For Each node In m_root.ChildNodes
            If node.Name.Equals(name) Then
                child = node
                Exit For
            End If
        Next
        If child Is Nothing Then
            ' The window name becomes the element name, so it must be a valid XML name or
            ' CreateNode throws.
            child = m_xml.CreateNode(XmlNodeType.Element, name, Nothing)
            att = m_xml.CreateAttribute("width")
            att.Value = Width.ToString
            child.Attributes.Append(att)
            att = m_xml.CreateAttribute("height")
            att.Value = Height.ToString
            child.Attributes.Append(att)
            att = m_xml.CreateAttribute("x")
            att.Value = x.ToString
            child.Attributes.Append(att)
            att = m_xml.CreateAttribute("y")
            att.Value = y.ToString
            child.Attributes.Append(att)
            att = m_xml.CreateAttribute("ismax")
            If isMax Then
                att.Value = "1"
            Else
                att.Value = "0"
            End If
            child.Attributes.Append(att)
            m_root.AppendChild(child)
        Else
            ' An existing element is expected to carry all five attributes, as written by the
            ' branch above.
            child.Attributes("width").Value = Width.ToString
            child.Attributes("height").Value = Height.ToString
            child.Attributes("x").Value = x.ToString
            child.Attributes("y").Value = y.ToString
            If isMax Then
                child.Attributes("ismax").Value = "1"
            Else
                child.Attributes("ismax").Value = "0"
            End If
        End If
        ' The whole document is written on every call. For example, saving "Main" with 800, 600,
        ' 10, 20 and False stores width="800" height="600" x="10" y="20" ismax="0".
        m_xml.Save(m_fileName)
    End Sub

End Class
