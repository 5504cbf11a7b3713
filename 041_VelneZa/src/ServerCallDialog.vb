' A test form that sends raw request XML to a server process chosen by number, and shows the
' return code, the response and the elapsed milliseconds. The full response is kept in m_response,
' while the return box shows only the first 1000 characters. m_textChanging is raised around every
' write made by code to that box, so TextChanged does not overwrite m_response with the shortened
' text. Edits typed by the user do flow back into m_response. The two XML links write text to a
' temporary file and open it with the shell.
Imports System.IO
Imports System.Xml

Public Class ServerCallDialog

    ''' <summary>
    ''' Long.Parse throws if the box holds anything other than a whole number.
    ''' </summary>
    Public Property ProcNo() As Long
        Get
            Return Long.Parse(txtProcno.Text)
        End Get
        Set ( value As Long)
            txtProcno.Text = value.ToString
        End Set
    End Property

    Public Property RequestIn() As String
        Get
            Return txtReqXML.Text
        End Get
        Set (value As String)
            txtReqXML.Text = value
        End Set
    End Property

    Private m_response As String
    Private m_textChanging As Boolean
    Public Property Response() As String
        Get
            Return m_response
        End Get
        Set ( value As String)
            ' For example, a 2500-character value is kept whole in m_response, while the box gets
            ' characters 0 to 999.
            m_response =  value
            m_textChanging = True
            If value.Length > 1000 Then
                txtRetXML.Text = value.Substring(0,1000)
            else
                txtRetXML.Text = value
            End If
            m_textChanging = False
            m_response =  value
        End Set
    End Property

    Public Property ReturnCode() As Long
        Get
            Return Long.Parse(txtretCode.Text)
        End Get
        Set ( value As Long)
            txtretCode.Text = value.ToString
        End Set
    End Property

    Public Property CallTime() As Long
        Get
            Return Long.Parse(txtRetTime.Text)
        End Get
        Set (value As Long)
            txtRetTime.Text = value.ToString
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The request box is filled from the clipboard only when it is empty. Selecting all the text
    ''' lets typing replace the pasted text.
    ''' </summary>
    Private Sub ServerCallDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If txtReqXML.Text.Length = 0 AndAlso Clipboard.ContainsText Then
                txtReqXML.Text = Clipboard.GetText()
                txtReqXML.selectAll()
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError (ex)
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdSend_Click(sender As Object, e As EventArgs) Handles cmdSend.Click
        Dim retCode As Long
        Dim sw As Stopwatch

        Try
            sw = New Stopwatch
            sw.Start()
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError (ex)
            MsgBox(ex.Message)
            Exit Sub
        End Try

        ' If parsing the process number throws, the display step below still runs with this text
        ' and a return code of 0.
        Dim sResp As String = "No response returned"
        Try
            Dim procno as ServerObject.Type
            procno = CType(Long.Parse (txtProcno.Text), ServerObject.Type)
            ExecuteProcess (procno, txtReqXML.Text, sResp, retCode)
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError (ex)
            MsgBox (ex.Message)
        End Try


        Try
            txtretCode.Text = retCode.ToString
            m_response = sResp.ToString
            ' The same guard and 1000-character cut as the Response setter, so m_response keeps
            ' the full reply.
            m_textChanging = True
            If m_response.Length > 1000 Then
                txtRetXML.Text = m_response.Substring(0,1000)
            Else
                txtRetXML.Text = m_response
            End if
            m_textChanging = False
            ' The time covers the parse, the server call and the update of the return boxes.
            sw.Stop()
            txtRetTime.Text = sw.ElapsedMilliseconds.ToString
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError (ex)
            MsgBox (ex.Message)
        End Try

    End Sub

    Private Sub txtProcno_TextChanged(sender As Object, _
                                      e As EventArgs) _
                                    Handles txtProcno.TextChanged
        Try
            Dim serverobj As ServerObject.Type
            ' The number is folded below 200 before naming it, so 205 shows the name for 5. Text
            ' that does not parse throws, and the empty Catch leaves the label unchanged.
            Dim value As Integer = Integer.Parse (txtProcno.Text) Mod 200
            serverobj = CType (value,ServerObject.Type)
            ' A value that the enum does not define prints as its digits.
            txtProcNoInfo.Text = serverobj.ToString
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdShowXMLBrowserOut_LinkClicked(sender As Object, _
                                                e As LinkLabelLinkClickedEventArgs) _
                                                Handles cmdShowXMLBrowserOut.LinkClicked
        Try
            BrowseXML (m_response)
        Catch ex As Exception

            MsgBox (ex.Message)
        End Try
    End Sub

    Private Sub cmdShowXMLBrowserIN_LinkClicked(ByVal sender As Object, _
                                                ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
                                                Handles cmdShowXMLBrowserIN.LinkClicked
        Try
            BrowseXML (txtReqXML.Text)
        Catch ex As Exception

            MsgBox (ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The random name has no folder, so the file is created in the current working directory.
    ''' </summary>
    Private Sub BrowseXML(xml As String)
        Dim tempFilename As String = Path.GetRandomFileName() & ".xml"
        Dim fs As New FileStream(tempFilename, FileMode.Append)
        Dim sw As New StreamWriter(fs)
        Dim writer As New XmlTextWriter(sw)
        writer.Formatting = Formatting.Indented
        writer.IndentChar = ControlChars.Tab
        writer.Indentation = 1

        Dim doc As New XmlDocument
        ' With no resolver, loading does not fetch any DTD or other external resource.
        doc.XmlResolver = Nothing
        Try
            doc.LoadXml(xml)
            ' Well-formed XML is re-written indented with one tab per level. Text that fails to
            ' load is written unchanged after the message.
            doc.WriteContentTo(writer)
        Catch ex As Exception
            MsgBox (ex.Message)
            sw.WriteLine( xml)
        End Try
        ' Closing the writer also closes the StreamWriter and the file, so the content is flushed
        ' before the file is opened.
        writer.Close()

        ' Opens the file in the program associated with .xml files.
        System.Diagnostics.Process.Start(tempFilename)
    End Sub

    Private Sub llCallStack_LinkClicked(sender As Object,  _
                                        e As LinkLabelLinkClickedEventArgs) _
                                        Handles llCallStack.LinkClicked
        Try
            ' The trace is of the UI thread at the moment of the click.
            Dim st As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace()
            MsgBox(st.ToString)
        Catch ex As Exception
            MsgBox (ex.Message)
        End Try
    End Sub

    Private Sub txtRetXML_Click(sender As Object, e As EventArgs) Handles txtRetXML.Click
        ' The label reports the full stored length, not the shorter text in the box. A box length
        ' of exactly 1000 is taken as cut, so clicking a box showing 1000 of 2500 characters loads
        ' all 2500.
        lblLen.Text =  Len(m_response).ToString & " Chars"
        If txtRetXML.Text.Length = 1000 Then
            m_textChanging = True
            txtRetXML.Text = m_response
            m_textChanging = False
        End If
    End Sub

    Private Sub txtRetXML_TextChanged(sender As Object, e As EventArgs) Handles txtRetXML.TextChanged
        ' Only edits made by the user reach here with the flag down, and they replace the response
        ' that the XML link opens.
        If Not m_textChanging Then
            m_response = txtRetXML.Text
        End IF
    End Sub
End Class
