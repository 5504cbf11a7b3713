' Stores window sizes and positions for SipSimpleForm in an XML file in the application data
' folder. Create builds the manager, runs Init to load or start the document, and then registers
' the manager as SipSimpleForm's PositionSaver. Load and Save rely on Init having set m_root. Each
' window is one child element of the root, named after the window, with width, height, x, y and
' ismax attributes. Save writes the whole file back after every change.
Imports System.Xml
Imports Common
Imports Common.Forms

Public Class WindowPositionManager_4SipSimpleForm
    Implements IPositionSaver
    Const WINPOS_XML As String = "windowpositions.xml"
    Protected m_fileName As String
	Protected m_xml As XmlDocument
	Protected m_root As XmlNode

    Public Shared Sub Create()
		Dim fileName As String = System.IO.Path.Combine(ExtendedInterface.AppDataPath, WINPOS_XML)
		Dim m As New INavOptions.WindowPositionManager_4SipSimpleForm(fileName)
        ' Init must run before registration, because Save uses m_root without checking it for
        ' Nothing.
        m.Init()

        Common.Forms.SipSimpleForm.PositionSaver = m
    End Sub

	Public Sub New(ByVal fileName As String)
		m_fileName = fileName
    End Sub

	Public Sub Init()
		m_xml = New XmlDocument()
		If System.IO.File.Exists(m_fileName) Then
			Try
				m_xml.Load(m_fileName)
				' The document's first child node is taken as the container of the window
				' elements.
				m_root = m_xml.FirstChild
			Catch ex As Xml.XmlException
				' If the file cannot be parsed, a new empty root is used, and the next Save
				' overwrites the file with it.
				m_root = m_xml.CreateNode(XmlNodeType.Element, "WindowPositions", Nothing)
				m_xml.AppendChild(m_root)
			End Try
		Else
			m_root = m_xml.CreateNode(XmlNodeType.Element, "WindowPositions", Nothing)
			m_xml.AppendChild(m_root)
		End If
	End Sub

	#Region "IPositionSaver"
	Public Function Load(ByVal name As String, ByRef Width As Integer, ByRef Height As Integer, ByRef x As Integer, ByRef y As Integer, ByRef isMax As Boolean) As Boolean Implements IPositionSaver.Load
		If Not m_root Is Nothing Then
			' The name match is exact and case-sensitive, and the first match wins; the out values
			' are left unchanged whenever False is returned.
			For Each node As XmlNode In m_root.ChildNodes
				If node.Name.Equals(name) Then
					Width = Integer.Parse(node.Attributes.Item("width").Value)
					Height = Integer.Parse(node.Attributes.Item("height").Value)
					x = Integer.Parse(node.Attributes.Item("x").Value)
					y = Integer.Parse(node.Attributes.Item("y").Value)
					' Only the text "1" counts as maximized, matching what Save writes.
					isMax = node.Attributes.Item("ismax").Value.Equals("1")
					Return True
				End If
			Next
		End If
		Return False
	End Function

	Public Sub Save(ByVal name As String, ByVal Width As Integer, ByVal Height As Integer, ByVal x As Integer, ByVal y As Integer, ByVal isMax As Boolean) Implements IPositionSaver.Save
		Dim n As XmlNode
		Dim pos As XmlAttribute

		Dim foundNode As XmlNode = Nothing
		For Each node As XmlNode In m_root.ChildNodes
			' The lookup here matches Load's, so a saved window is found again under the same
			' name.
			If node.Name.Equals(name) Then
				foundNode = node
				Exit For
			End If
		Next

		If foundNode Is Nothing Then
			' The window name itself becomes the element name.
			n = m_xml.CreateNode(XmlNodeType.Element, name, Nothing)

			pos = m_xml.CreateAttribute("width")
			pos.Value = Width.ToString
			n.Attributes.Append(pos)

			pos = m_xml.CreateAttribute("height")
			pos.Value = Height.ToString
			n.Attributes.Append(pos)

			pos = m_xml.CreateAttribute("x")
			pos.Value = x.ToString
			n.Attributes.Append(pos)

			pos = m_xml.CreateAttribute("y")
			pos.Value = y.ToString
			n.Attributes.Append(pos)

			pos = m_xml.CreateAttribute("ismax")
			If isMax Then
				pos.Value = "1"
			Else
				pos.Value = "0"
			End If
			n.Attributes.Append(pos)

			m_root.AppendChild(n)
		Else
			' An existing element is updated in place, using the five attributes that the
			' new-element branch writes.
			n = foundNode
			n.Attributes.Item("width").Value = Width.ToString
			n.Attributes.Item("height").Value = Height.ToString
			n.Attributes.Item("x").Value = x.ToString
			n.Attributes.Item("y").Value = y.ToString
			If isMax Then
				n.Attributes.Item("ismax").Value = "1"
			Else
				n.Attributes.Item("ismax").Value = "0"
			End If
		End If

		' The full document is saved after every call, so positions persist even if the program
		' exits without further steps.
		m_xml.Save(m_fileName)
	End Sub

    #End Region
End Class
