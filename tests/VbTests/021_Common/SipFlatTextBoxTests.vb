Imports System.Drawing
Imports System.Windows.Forms
Imports Common.Controls

''' <summary>
''' These tests drive SipFlatTextBox's link parsing, link positions, scrolling and the hint text of
''' GreyedTextBox.
''' </summary>
Public Class SipFlatTextBoxTests

    ''' <summary>
    ''' Inner text box that lets the test click at a point.
    ''' </summary>
    Public Class ClickableBox
        Inherits RichTextBox

        ''' <summary>
        ''' A mouse down followed by a mouse up at the same point, sent through the protected
        ''' handlers, makes a left click with no real input.
        ''' </summary>
        Public Sub ClickAt(ByVal p As Point)
            OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
            OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
        End Sub
    End Class

    Private Shared Function ShowBox(ByVal f As Form) As SipFlatTextBox
        Dim box As New SipFlatTextBox
        box.Size = New Size(300, 100)
        f.Controls.Add(box)
        f.Show()
        Return box
    End Function

    <Fact>
    Public Sub TextWithLinkTagsShowsPlainTextAndAClickRaisesTheLinkUnderTheMouse()
        Using f As New Form
            Dim box As SipFlatTextBox = ShowBox(f)
            ' Passing ClickableBox as the inner type is what lets the test cast box.TextBox below.
            box.Init("", GetType(ClickableBox), True)
            Dim clicked As Link = Nothing
            AddHandler box.SipLinkClicked, Sub(l) clicked = l

            ' The tags are removed from the text. The index attribute becomes the key in Links,
            ' and urlkey becomes the link's Key.
            box.ParseTextWithLinks("Read the <a index=""7"" urlkey=""help"">manual</a> or <a index=""8"">ask</a> us")

            Assert.Equal("Read the manual or ask us", box.Text.TrimEnd())
            Assert.IsType(Of SipFlatTextBox.Link)(box.Links(7))
            Assert.Equal("help", box.Links(7).Key)
            ' "Read the " is 9 characters, so "manual" covers offsets 9 to 15, with End one past
            ' its last character.
            Assert.Equal(9, box.Links(7).Start)
            Assert.Equal(15, box.Links(7).End)

            ' "Read the manual or " is 19 characters, so "ask" covers offsets 19 to 21 and index
            ' 20 lies inside it. The +1/+2 shift moves the click into the glyph.
            Dim p As Point = box.TextBox.GetPositionFromCharIndex(20)
            DirectCast(box.TextBox, ClickableBox).ClickAt(New Point(p.X + 1, p.Y + 2))
            Assert.Same(box.Links(8), clicked)
        End Using
    End Sub

    <Fact>
    Public Sub LinksAddedOutOfTextOrderFindTheirOwnTextAndTextlessLinksKeepTheirPlace()
        Using box As New SipFlatTextBox
            ' Offsets: "Family[-]" is 0 to 8 and vbLf is 9; "EP 1 A1" is 10 to 16, followed by two
            ' spaces; "EP 2 B1" is 19 to 25; vbLf is 26 and "Abstract[+]" starts at 27. "EP 2 B1"
            ' also appears again after 27.
            box.Text = "Family[-]" & vbLf & "EP 1 A1  EP 2 B1" & vbLf & "Abstract[+]  (of EP 2 B1)"
            box.Links.Add(New Link(1, "Family[-]"))
            box.Links.Add(New Link(2, "Abstract[+]"))
            box.Links.Add(New Link(3, "EP 2 B1"))
            box.Links.Add(New Link(4, "") With {.Start = 8, .End = 9})

            box.SetLinkPositions()

            Assert.Equal(0, box.Links(1).Start)
            Assert.Equal(27, box.Links(2).Start)
            ' Link 3 was added after the link at 27, yet it finds its text at 19 and not the later
            ' copy, so the search does not carry on from the previous link's position.
            Assert.Equal(19, box.Links(3).Start)
            Assert.Equal(26, box.Links(3).End)
            ' A link with empty text keeps the Start it was given.
            Assert.Equal(8, box.Links(4).Start)
        End Using
    End Sub

    <Fact>
    Public Sub ScrollPositionSavedBeforeARebuildIsRestoredAfterIt()
        Using f As New Form
            Dim box As SipFlatTextBox = ShowBox(f)
            ' Automatic scroll management is off, so the box restores nothing by itself and the
            ' test restores the position by hand.
            box.AutomatikScrollManagment = False
            Dim text As String = String.Join(vbLf, Enumerable.Range(1, 200).Select(Function(i) "Line " & i))
            box.Text = text

            box.SetScrollOptions(600, True)
            Dim saved As Integer = box.ScrollPosition
            ' The position reached may be up to three line heights past the requested 600.
            Assert.InRange(saved, 600, 600 + 3 * box.Font.Height)

            box.Text = ""
            box.Text = text
            ' Setting the text again resets the scroll position to 0; only SetScrollOptions with
            ' the saved value brings it back.
            Assert.Equal(0, box.ScrollPosition)
            box.SetScrollOptions(saved, False)
            Assert.Equal(saved, box.ScrollPosition)
        End Using
    End Sub

    ''' <summary>
    ''' A change of language gives the comment box of the patent view the hint in the new
    ''' language (005 FormPatentView.Translate).
    ''' </summary>
    <Fact>
    Public Sub ANewHintReplacesTheShownHintAndTheBoxStillReadsEmpty()
        Using box As New GreyedTextBox
            ' BeginInit and EndInit run first, as they would when the form is initialised, before
            ' the hint is set.
            box.BeginInit()
            box.EndInit()
            box.GreyedText = "Comment"

            box.GreyedText = "Kommentar"

            Assert.Equal("Kommentar", box.TextBox.Text)
            ' The hint stands in the inner TextBox, but Text still reports the box as empty.
            Assert.Equal("", box.Text)
        End Using
    End Sub
End Class
