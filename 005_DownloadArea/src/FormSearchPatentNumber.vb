' Shows a single shared dialog that collects patent numbers for a search. The first tab takes free
' text and parses it into a list. The second tab takes one country code and document number,
' together with a search option. Callers show the form. It resets isOK each time it becomes
' visible, and OK or Cancel only hide it, so callers then read isOK, patNoLst and searchOptions
' from the same instance. SetCond fills the controls from an XML condition and picks the tab by
' whether the stored search option is zero.
Imports System.ComponentModel

Imports LngSelect
Imports strings = LngSelect.My.Resources.strings

Public Class FormSearchPatentNumber
    Inherits Common.Forms.SipSimpleForm

    ''' <summary>
    ''' Holds the result: replaced by the parsed list on the simple tab, or cleared and given one
    ''' entry on the extended tab.
    ''' </summary>
    Public patNoLst As New List(Of SearchArea.PatentNumberParser.TypePatNo)
    ''' <summary>
    ''' Zero stands for the simple search; btnOk and SetCond both tie zero to the first tab.
    ''' </summary>
    Public searchOptions As SearchArea.PatSearchOption = 0
    Public isOK As Boolean

    ''' <summary>
    ''' Created on first access through Instance; with the private constructor, every caller shares
    ''' this form and its field values.
    ''' </summary>
    Private Shared _myInstance As FormSearchPatentNumber

    Public Shared ReadOnly Property Instance As FormSearchPatentNumber
        Get
            If _myInstance Is Nothing Then
                _myInstance = New FormSearchPatentNumber()
            End If
            Return _myInstance
        End Get
    End Property

	Private Sub New()
		Application.EnableVisualStyles()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
		'Add any initialization after the InitializeComponent() call.
		Translate()

		' Translate has already filled the combo, so a stored 0 (nothing saved) can fall back to
		' key 3, the combined patent and application number item.
		Dim dummy As Integer = INavOptions.SimpleInterface.Default.OptionInt("PatentNumberSearchOptions")
		If dummy = 0 Then
			cboSearchSelect.SelectedKey = 3
		Else
			cboSearchSelect.SelectedKey = dummy
		End If
	End Sub

    Private initDone As Boolean = False
    Private Sub FormSearchPatentNumber_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The icon is built only on the first load, while captions are refreshed on every load.
        If Not initDone Then
            initDone = True
            Icon = Icon.FromHandle(My.Resources.patNo.GetHicon)
        End If
        Translate()
    End Sub

    Public Sub Translate()
        Text = strings.numbersearch
        btnClear.Text = strings.clear
        btnOk.Text = strings.ok
        btnCancel.Text = strings.cancel
        TabPage1.Text = strings.simple
        TabPage2.Text = strings.extended

        lblCC.Text = "CC"
        lblSearchOptions.Text = strings.options

        Dim no As String = strings.patentNumber
        lblDoc.Text = no & " (e.g.: '2005?2345*')"

        ' The index is kept because clearing the items loses the selection; the order 1, 2, 3 is
        ' the same each time, so the same index selects the same option.
        Dim selIndex As Integer = cboSearchSelect.SelectedIndex
        cboSearchSelect.Items.Clear()
        Dim it1 As New RentaRia.ComboBoxItem(no, 1)
        Dim it2 As New RentaRia.ComboBoxItem(strings.applicationNumber, 2)
        Dim it3 As New RentaRia.ComboBoxItem(strings.patentnumberAndApplicationNumber, 3)

        cboSearchSelect.Items.Add(it1)
        cboSearchSelect.Items.Add(it2)
        cboSearchSelect.Items.Add(it3)

        If selIndex >= 0 Then
            cboSearchSelect.SelectedIndex = selIndex
        Else
            cboSearchSelect.Text = strings.patentnumberAndApplicationNumber
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If TabControl1.SelectedTab Is TabPage1 Then
            patNoLst = SearchArea.PatentNumberParser.GetPatNoList(txtPatNo.Text)
            searchOptions = 0

        Else
            Dim pat As New SearchArea.PatentNumberParser.TypePatNo
            patNoLst.Clear()
            pat.cc = txtCC.Text
            pat.docNo = txtDocNo.Text
            pat.kd = ""

            ' The option is saved before validation, so it persists even when the input is
            ' rejected below.
            searchOptions = CType(CInt(cboSearchSelect.SelectedKey), SearchArea.PatSearchOption)
            INavOptions.SimpleInterface.Default.OptionInt("PatentNumberSearchOptions") = CInt(searchOptions)

            ' A rejected entry leaves the dialog open, with patNoLst already cleared.
            If pat.cc.Trim.Length = 0 Then
                MsgBox("Please enter Country Code", MsgBoxStyle.Information)
                Exit Sub
            End If
            If pat.docNo.Trim.Length < 4 Then
                MsgBox("Application Number is to short", MsgBoxStyle.Information)
                Exit Sub
            End If

            patNoLst.Add(pat)

        End If

        ' An empty parse still hides the form, but isOK stays False from the reset when the form
        ' was shown.
        If patNoLst.Count > 0 Then
            isOK = True
        End If
        Me.Hide()
    End Sub

    Public Sub SetCond(ByVal inCond As String)
        Dim ms As New Common.Data.XML.Manager
        Dim s As String = ""
        Dim searchOpt As Long = 0

        ms.Source = inCond
        If ms.IsValid Then
            If ms.SetTable("patSearchinfo") And ms.Next Then
                searchOpt = ms.ValNum("searchOptions")
            End If

            ' searchOpt stays 0 when patSearchinfo has no row, so such conditions open on the
            ' simple tab.
            If searchOpt = 0 Then
                If ms.SetTable("patlist") Then
                    ' Each patlist row becomes one line "cc dn kd", the same layout that is typed
                    ' on the simple tab.
                    Do While ms.Next
                        s &= ms.Value("cc") & " "
                        s &= ms.Value("dn") & " "
                        s &= ms.Value("kd") & vbNewLine
                    Loop
                    txtPatNo.Text = s.Trim
                End If
                TabControl1.SelectedTab = TabPage1
            Else
                cboSearchSelect.SelectedKey = searchOpt
                ' Only the first patlist row is used on the extended tab.
                If ms.SetTable("patlist") And ms.Next Then
                    txtCC.Text = ms.ValStr("cc")
                    txtDocNo.Text = ms.ValStr("dn")
                End If
                TabControl1.SelectedTab = TabPage2
            End If

        Else
            Throw New Exception("Your search could not be loaded: " & inCond)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        isOK = False
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Resetting on every showing stops a window closed without OK from reporting the previous OK.
    ''' </summary>
    Private Sub frmPatentNumber_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            isOK = False
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        VelneZa.HelpLink.OpenHelp("G_Lnk_Help_PatNoSearch_")
    End Sub

    Private Sub btnClear_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        If TabControl1.SelectedTab Is TabPage1 Then
            txtPatNo.Clear()
        Else
            txtCC.Clear()
            txtDocNo.Clear()
        End If
    End Sub

  End Class
