''' <summary>
''' Lets the user pick one of five ResultOp choices and reports it through the public Op field. Each
''' button click stores its choice in Op and hides the form rather than closing it, so the form can
''' be read after hiding and shown again. Op is reset to none whenever the form becomes visible.
''' Resized buttons get their images rescaled from kept originals.
''' </summary>
Public Class FormCompareResultSet

    ''' <summary>
    ''' none is 1024 and each other member is a distinct power of two.
    ''' </summary>
    Public Enum ResultOp
        none = 1024
        [or] = 1
        [and] = 2
        not1 = 4
        not2 = 8
        open = 16
    End Enum

    Public Op As ResultOp = ResultOp.none

    Private Sub FormCompareResultSet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Private Sub btnOR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOR.Click
        Hide(ResultOp.or)
    End Sub
    Private Sub btnAND_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAND.Click
        Hide(ResultOp.and)
    End Sub
    Private Sub btnNOT1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNOT1.Click
        Hide(ResultOp.not1)
    End Sub
    Private Sub btnNOT2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNOT2.Click
        Hide(ResultOp.not2)
    End Sub
    Private Sub btnOPEN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOPEN.Click
        Hide(ResultOp.open)
    End Sub

    Private Sub btnOPEN_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOPEN.SizeChanged
        SetImage(btnOPEN)
    End Sub
    Private Sub btnAND_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAND.SizeChanged
        SetImage(btnAND)
    End Sub
    Private Sub btnNOT1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNOT1.SizeChanged
        SetImage(btnNOT1)
    End Sub
    Private Sub btnNOT2_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNOT2.SizeChanged
        SetImage(btnNOT2)
    End Sub
    Private Sub btnOR_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOR.SizeChanged
        SetImage(btnOR)
    End Sub

    ''' <summary>
    ''' Per button, the unscaled image that every thumbnail is made from.
    ''' </summary>
    Private mOriginals As New System.Collections.Generic.Dictionary(Of Object, System.Drawing.Image)
    ''' <summary>
    ''' Per button, the last thumbnail SetImage assigned, used to tell its own image from one set
    ''' elsewhere.
    ''' </summary>
    Private mThumbs As New System.Collections.Generic.Dictionary(Of Object, System.Drawing.Image)

    ''' <summary>
    ''' Scales the button's original image to the button's full width and height, ignoring aspect
    ''' ratio; the thumbnail it replaces is disposed. A button without an image is left unchanged.
    ''' </summary>
    Private Sub SetImage(ByVal inButton As LngSelect.LocalisedControls.SipSimpleButton)
        If Not inButton.Image Is Nothing Then
            Dim previous As System.Drawing.Image = inButton.Image
            ' An image other than our last thumbnail is new, so it becomes the original to scale
            ' from.
            If Not (mThumbs.ContainsKey(inButton) AndAlso mThumbs(inButton) Is previous) Then mOriginals(inButton) = previous
            Dim original As System.Drawing.Image = mOriginals(inButton)
            Dim thumb As System.Drawing.Image = original.GetThumbnailImage(inButton.Width, inButton.Height, Nothing, IntPtr.Zero)
            inButton.Image = thumb
            mThumbs(inButton) = thumb
            ' Previous was our old thumbnail here, so it is disposed; the original is kept for the
            ' next resize.
            If previous IsNot original Then previous.Dispose()
        End If
    End Sub

    Private Sub Hide(ByVal inOp As ResultOp)
        ' Op is set before hiding, so it holds the choice once the form is hidden.
        Op = inOp
        MyBase.Hide()
    End Sub


    Private Sub FormCompareResultSet_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Only showing resets Op; hiding does not, so a dismissal without a button click yields
        ' none.
        If Me.Visible Then
            Op = ResultOp.none
        End If
    End Sub

End Class
