Imports System.Windows.Forms

''' <summary>
''' The family view of the stand-in server's data, opened from its facade as the Excel and PDF
''' exports do with the EP application 101 (family 1: DE A1 100, EP A1 101, EP B1 102, US B1 103,
''' WO A1 104, JP A 105) and the FR application 202 (family 4, a kind the catalogue lacks). A timer
''' answers each dialog that opens.
''' </summary>
<Collection("SipServer")>
Public Class FamilyViewTests
    Implements IClassFixture(Of UserAppDataFixture)

    Public Sub New(ByVal server As SipServerFixture)
        Assert.True(VelneZa.SimpleInterface.InitServer(""))
        Assert.True(VelneZa.User.Login.Login("demo", "demo", Nothing, Nothing))
    End Sub

    Private Shared Sub Click(ByVal f As Form, ByVal name As String)
        CType(f.Controls.Find(name, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>Clicks the button where it shows: only if no other control covers its centre.</summary>
    Private Shared Sub ClickShown(ByVal f As Form, ByVal name As String)
        Dim b As Control = f.Controls.Find(name, True)(0)
        If b.Parent.GetChildAtPoint(New Drawing.Point(b.Left + b.Width \ 2, b.Top + b.Height \ 2)) Is b Then CType(b, Button).PerformClick()
    End Sub

    ''' <summary>Opens the view for docIds; each step acts on the dialog of its type once that is on top.</summary>
    Private Shared Function Pick(ByVal docIds() As Integer, ParamArray steps() As Tuple(Of Type, Action(Of Form))) As Integer()
        Dim done As Integer = 0
        Dim deadline As Date = Now.AddSeconds(60)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
                If Now > deadline AndAlso top IsNot Nothing Then top.Close()
                If top Is Nothing OrElse done >= steps.Length OrElse Not steps(done).Item1.IsInstanceOfType(top) Then Return
                Dim act As Action(Of Form) = steps(done).Item2
                done += 1
                ' Posted, not run in the tick: a dialog it opens would stop the timer until closed.
                top.BeginInvoke(act, top)
            End Sub
        timer.Start()
        Dim ids() As Integer = New FamilyView.FamilyView_Itf(New Integer() {}, docIds).GetDocids()
        timer.Dispose()
        Assert.Equal(steps.Length, done)
        Return ids
    End Function

    Private Shared Function [Step](Of T As Form)(ByVal act As Action(Of Form)) As Tuple(Of Type, Action(Of Form))
        Return Tuple.Create(GetType(T), act)
    End Function

    <Fact>
    Public Sub FilterKeepsTheDocumentsOfTheChosenKinds()
        Dim ids = Pick({101, 202},
            [Step](Of FamilyView.FormView)(Sub(f) Click(f, "btnFamMem")),
            [Step](Of FamilyView.FormFilter)(
                Sub(f)
                    Dim kinds = CType(f.Controls.Find("lstAllDcmnts", True)(0), DataGridView)
                    kinds.ClearSelection()
                    For Each r As DataGridViewRow In kinds.Rows
                        r.Selected = CStr(r.Cells(2).Value) = "B1"
                    Next
                    ClickShown(f, "btnAdd")
                    Click(f, "btnOK")
                End Sub),
            [Step](Of FamilyView.FormView)(Sub(f) Click(f, "btnOK")))
        ' EP B1 and US B1 of family 1; family 4 keeps none and keeps its representative.
        Assert.Equal({102, 103, 202}, ids.OrderBy(Function(i) i))
    End Sub

    <Fact>
    Public Sub NumberListReplacesTheSelection()
        Dim ids = Pick({101, 202},
            [Step](Of FamilyView.FormView)(Sub(f) Click(f, "cmdPatNoSelect")),
            [Step](Of FamilyView.PatNoSelectForm)(
                Sub(f)
                    f.Controls.Find("txtPatNo", True)(0).Text = "EP1120001" & vbCrLf & "US6500001B1, DE999A1"
                    Click(f, "btnOK")
                End Sub),
            [Step](Of FamilyView.FormView)(Sub(f) Click(f, "btnOK")))
        ' A number without kind names all kinds of it; 202 is no longer selected.
        Assert.Equal({101, 102, 103}, ids.OrderBy(Function(i) i))
    End Sub

    ''' <summary>
    ''' The PDF export of 005 (FormMainOverView.PDFExportToolStripMenuItem_Click) with EP A1 101 (member 11)
    ''' and FR 202 (member 23) selected: the documents kept in the view are looked up in the families that
    ''' the server gives for the members. The PDF itself is not made on Mono (Tiff2Pdf calls a Windows DLL).
    ''' </summary>
    <Fact>
    Public Sub PdfExportFindsTheChosenDocumentsInTheFamiliesOfTheMembers()
        Dim ids = Pick({101, 202}, [Step](Of FamilyView.FormView)(Sub(f) Click(f, "btnOK")))
        Dim family() As VelneZa.SipPatentMember = New VelneZa.SipPatentFamily().GetPatentFamily(VelneZa.User.Login.ActiveUser, {11, 23})
        Assert.Equal({"EP 1120001 A1 11 1", "FR 2700000 A1 23 4"},
                     ids.Select(Function(id) family.First(Function(m) m.DocId = id)).Select(Function(m) m.CC & " " & m.DocNo & " " & m.KD & " " & m.MemId & " " & m.FamId))
    End Sub

    ''' <summary>
    ''' The families the PDF export looks the kept documents up in hold members only, so a document
    ''' they lack (999) is passed over as the export's loop walks them all.
    ''' </summary>
    <Fact>
    Public Sub PdfExportPassesOverADocumentTheFamiliesLack()
        Dim family() As VelneZa.SipPatentMember = New VelneZa.SipPatentFamily().GetPatentFamily(VelneZa.User.Login.ActiveUser, {11, 23})
        Assert.DoesNotContain(family, Function(m) m.DocId = 999)
    End Sub

    ''' <summary>
    ''' OK with no document selected (the number list names none) shows a message and keeps the
    ''' view open, so the user can still choose; here he then cancels.
    ''' </summary>
    <Fact>
    Public Sub OkWithNoDocumentSelectedKeepsTheViewOpen()
        Dim messageBox As Type = GetType(MessageBox).GetNestedType("MessageBoxForm", Reflection.BindingFlags.NonPublic)
        Dim ids = Pick({101, 202},
            [Step](Of FamilyView.FormView)(Sub(f) Click(f, "cmdPatNoSelect")),
            [Step](Of FamilyView.PatNoSelectForm)(
                Sub(f)
                    f.Controls.Find("txtPatNo", True)(0).Text = "DE999A1"
                    Click(f, "btnOK")
                End Sub),
            [Step](Of FamilyView.FormView)(Sub(f) Click(f, "btnOK")),
            Tuple.Create(messageBox, New Action(Of Form)(Sub(f) f.DialogResult = DialogResult.OK)),
            [Step](Of FamilyView.FormView)(Sub(f) Click(f, "btnCancel")))
        Assert.Null(ids)
    End Sub

    ''' <summary>
    ''' In "set to top", a kind moved to the list and deleted from it again is offered again for
    ''' its country (EP, the first, with the most documents).
    ''' </summary>
    <Fact>
    Public Sub SetToTopOffersADeletedKindAgain()
        Dim before As String() = Nothing, after As String() = Nothing
        Pick({101, 202},
            [Step](Of FamilyView.FormView)(Sub(f) Click(f, "Button1")),
            [Step](Of FamilyView.SetToTopForm)(
                Sub(f)
                    Dim kinds = CType(f.Controls.Find("lstType", True)(0), ListBox)
                    before = kinds.Items.Cast(Of String).ToArray()
                    Click(f, "btnMoveRight")
                    CType(f.Controls.Find("lstTop", True)(0), ListBox).SelectedIndex = 0
                    Click(f, "btnDel")
                    after = kinds.Items.Cast(Of String).ToArray()
                    Click(f, "btnCancel")
                End Sub),
            [Step](Of FamilyView.FormView)(Sub(f) Click(f, "btnCancel")))
        Assert.Equal(3, before.Length)
        Assert.Equal(before, after)
    End Sub
End Class
