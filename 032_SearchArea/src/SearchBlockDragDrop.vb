' Handles drops of blocks, saved searches, result sets, phrases, IPC items and files onto search
' containers, and turns each drop into blocks inserted at the pointer position. DragEnter finds
' the enclosing BaseSearchContainer and grows it by 24 pixels with its layout suspended. It then
' pushes the blocks below the pointer down and draws a blue placeholder whose snapped position is
' kept in posToInsert. DragDrop builds blocks from the dropped data through GetDragDropBlock,
' detaches each from its old container and inserts it into lastContainer at that position.
' DragLeave, a new DragEnter and DragDrop all release the suspended layout through ResumeLayout,
' which lets the container reflow.
Imports System.Drawing

Public Class SearchBlockDragDrop
    ''' <summary>
    ''' DragDrop inserts into it and then clears it; DragLeave leaves it set.
    ''' </summary>
    Private lastContainer As ContFinal                                  'Der letzte Container, in dem der Mauszeiger gefunden wurde
    Private lastY As Integer                                            'Stellt die letzte gefundene Y - Position des Mauszeigers dar
    ''' <summary>
    ''' Client Y of the placeholder, already snapped by GetValidPos; it is set only in DrawBlock, so
    ''' the drop uses the position computed at DragEnter, not the last DragOver.
    ''' </summary>
    Private posToInsert As Integer
    ''' <summary>
    ''' Set by LayoutPerformed so that the loop in ResumeLayout can stop.
    ''' </summary>
    Private layoutSet As Boolean = False

    Private Enum MoveDirection                                          'Gibt die aktuelle Bewegungsrichtung der Maus wieder.
        ascend
        descend
    End Enum

    Private doLoadFromSearchObject = False
    Private mouseDirection As MoveDirection

    'Wird aufgerufen wenn der Mauszeiger das erste mal über den Container fährt
    Public Sub DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

        doLoadFromSearchObject = False

        e.Effect = DragDropEffects.Move
        lastY = 0

        ' Events from nested controls climb the Parent chain recursively until a
        ' BaseSearchContainer is reached; that container becomes the target.
        If TypeOf sender Is BaseSearchContainer Then

            ' The previous target is released first so its suspended layout and shifted blocks do
            ' not stay behind.
            If lastContainer IsNot Nothing Then
                ResumeLayout(lastContainer, True)
            End If
            lastContainer = sender
            ' The container is grown and suspended before the blocks are shifted and the
            ' placeholder is painted, so no layout pass undoes the shifts until ResumeLayout.
            ResizeContainer(sender, 24)
            MoveBlocks(sender, e)
            DrawBlock(e)
        Else
            DragEnter(sender.Parent, e)
        End If
    End Sub

    'Zeichnet den Block in den Container, in welchen die Maus hineinfährt
    Private Sub DrawBlock(ByVal e As DragEventArgs)
        Dim g As Drawing.Graphics
        Dim x, breite As Integer
        g = lastContainer.CreateGraphics
        ' e.Y is a screen coordinate; converting it gives the pointer's Y inside the container,
        ' which GetValidPos then snaps below the nearest preceding block.
        posToInsert = lastContainer.PointToClient(New Drawing.Point(0, e.Y)).Y
        posToInsert = GetValidPos(lastContainer, posToInsert)
        x = lastContainer.ChildMargin.Left
        breite = 20
        ' The 20-pixel-high outline is drawn directly on the container's surface and is not kept,
        ' so a repaint removes it.
        Using p As New Pen(Color.Blue)
            g.DrawRectangle(p, New Rectangle(x, posToInsert, lastContainer.Width - x - lastContainer.ChildMargin.Right - 1, breite))
        End Using
        g.Dispose()
    End Sub

    'Wird aufgerufen wenn ein Block über dem Container "hovert"
    Public Sub DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' Only tracks the pointer; the placeholder and posToInsert are not updated while hovering.
        SetMouseDirection(e)
        lastY = e.Y
    End Sub

    'Wird aufgerufen, wenn ein Block fertig "gedroppt" wurde
    Public Sub DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim blockToDrop As BaseBlock
        Dim oldCont As ContFinal
        Dim blockList As BaseBlock()

        blockList = GetDragDropBlock(e.Data)

        If blockList.Length > 0 Then

            ' Each block is detached from its current parent container, whose settings are then
            ' refreshed, and is inserted at the same posToInsert; blocks without a Parent skip the
            ' removal.
            For Each blockToDrop In blockList
                oldCont = blockToDrop.Parent
                If oldCont IsNot Nothing Then
                    oldCont.RemoveChildBlock(blockToDrop)
                End If
                If oldCont IsNot Nothing Then
                    oldCont.SetBlockSettings()
                End If
                If lastContainer IsNot Nothing Then
                    lastContainer.InsertBlock(blockToDrop, posToInsert)
                End If
            Next
            If lastContainer IsNot Nothing Then
                lastContainer.SetBlockSettings()
            End If
        End If

        ' Releases the target's suspended layout so the shifted blocks reflow, then forgets the
        ' target so the next drag starts fresh.
        ResumeLayout(lastContainer, True)
        lastContainer = Nothing
        SearchAreaDialog.Default.SearchManager.MinimizeAll()
        SearchAreaDialog.Default.SearchManager.RefreshSearchWindow()

    End Sub

    ''' <summary>
    ''' Checks the formats in a fixed order and uses only the first match; an empty array comes back
    ''' when no format matches or its lookup fails, and DragDrop then inserts nothing.
    ''' </summary>
    Private Function GetDragDropBlock(ByVal data As DataObject) As BaseBlock()
        Dim returnCon(-1) As BaseBlock
        Dim tmpSo As IxsaLix.Types.Search.Object
        Dim strEntry As String
        Dim entry As Object
        Dim pubSegId As Long
        Dim tmp As SBPublicSegment
        Dim phrase As String
        Dim searchPhrase As SBPhrase
        Dim ipc As SBIPC
        Dim ipcItems As IPCSelect.IPCItem()

        Dim fileList() As String
        Dim fileName As String
        Dim tmpSo2 As IxsaLix.Types.Search.Object


        If data.GetDataPresent("searchObject") Then                     'Öffnet die über die Search History angeforderte Suchanfrage
            tmpSo = CType(data.GetData("searchObject"), IxsaLix.Types.Search.Object)
            SearchIO.SetSearchObjectValid(tmpSo)
            doLoadFromSearchObject = True
            ' Without a sourceLocation entry the search object gets a new random id.
            If Not data.GetDataPresent("sourceLocation") Then
                SearchIO.SetSObjRandomId(tmpSo)
            End If
            ' A saved search is wrapped in a new, disabled ContFinal opened from the search
            ' object.
            ReDim returnCon(0)
            returnCon(0) = New ContFinal
            DirectCast(returnCon(0), ContFinal).OpenFromSearchObj(tmpSo, False)
            DirectCast(returnCon(0), ContFinal).Disable()

            'Öffnet die angeforderte Suchanfrage aus der Search-History
        ElseIf data.GetDataPresent("shEntryToLoad") Then
            strEntry = data.GetData("shEntryToLoad")
            If MeGlob.Glob.SearchHistory IsNot Nothing Then
                ' The key arrives as text; non-numeric keys or keys missing from SHList yield no
                ' block.
                If IsNumeric(strEntry) Then
                    If MeGlob.Glob.SearchHistory.SHList.ContainsKey(Convert.ToInt32(strEntry)) Then
                        entry = MeGlob.Glob.SearchHistory.SHList(Convert.ToInt32(strEntry))
                        MeGlob.Glob.SearchHistory.SetShEtySearchQuery(entry)
                        ReDim returnCon(0)
                        returnCon(0) = New ContFinal
                        DirectCast(returnCon(0), ContFinal).OpenFromSearchObj(entry.searchObject, False)
                        DirectCast(returnCon(0), ContFinal).Disable()
                    End If
                End If
            End If

        ElseIf data.GetDataPresent("block") Then
            ' The dragged block itself is returned, so DragDrop moves it out of its old container.
            ReDim returnCon(0)
            returnCon(0) = DirectCast(data.GetData("block"), BaseBlock)
        ElseIf data.GetDataPresent("publicSegment") Then
            tmp = New SBPublicSegment
            pubSegId = CType(data.GetData("publicSegment"), Long)
            ' Smaller ids produce no block.
            If pubSegId >= 100000000 Then
                tmp.InitBlock()
                tmp.OpenFromSegmentId(pubSegId, data.GetData("publicSegmentName"))
                ReDim returnCon(0)
                returnCon(0) = tmp
            End If
        ElseIf data.GetDataPresent("serverTabId") Or data.GetDataPresent("serverTabList") Then
            ' When both formats are present the list wins, and each id in it gets an empty result
            ' name.
            If data.GetDataPresent("serverTabList") Then
                returnCon = GetResultSetBlockList(data.GetData("serverTabList"))
            Else
                ReDim returnCon(0)
                returnCon(0) = GetResultSetBlock(CType(data.GetData("serverTabId"), Long), data.GetData("resultName"))
            End If
        ElseIf data.GetDataPresent("search_phrase") Then
            phrase = data.GetData("search_phrase")
            searchPhrase = New SBPhrase
            searchPhrase.InitBlock()
            ' Wrapping keeps the phrase grouped, e.g. a OR b becomes (a OR b).
            searchPhrase.Phrase = "(" & phrase & ")"
            ReDim returnCon(0)
            returnCon(0) = searchPhrase

        ElseIf data.GetDataPresent("ipclist") Then
            ipcItems = data.GetData("ipclist")
            ipc = New SBIPC
            ipc.InitBlock()
            ipc.AddIpcItems(ipcItems)
            ReDim returnCon(0)
            returnCon(0) = ipc
        ElseIf data.GetDataPresent(DataFormats.FileDrop) Then			' Dropped files
            fileList = data.GetData(DataFormats.FileDrop)
            ' Each file that parses into a search object becomes its own disabled ContFinal, and
            ' files that yield Nothing are skipped. ReDim Preserve grows the array by one, e.g.
            ' from length 0 to 1, and the new last slot is filled.
            For Each fileName In fileList
                tmpSo2 = SearchIO.SearchObjectFromFile(fileName)
                If tmpSo2 IsNot Nothing Then
                    ReDim Preserve returnCon(returnCon.Length)
                    returnCon(returnCon.Length - 1) = New ContFinal
                    DirectCast(returnCon(returnCon.Length - 1), ContFinal).OpenFromSearchObj(tmpSo2, False)
                    DirectCast(returnCon(returnCon.Length - 1), ContFinal).Disable()
                End If
            Next

        End If
        Return returnCon
    End Function

    ''' <summary>
    ''' Splits a comma-separated id list and skips blank items, e.g. "3, ,7" gives result-set blocks
    ''' for ids 3 and 7; an empty string gives an empty array.
    ''' </summary>
    Private Function GetResultSetBlockList(ByVal strList As String) As BaseSearchBlock()
        Dim returnValue() As BaseSearchBlock
        Dim arr() As String = strList.Split(","c)
        ReDim returnValue(-1)
        Dim i As Integer = 0
        For Each item As String In arr
            If item.Trim.Length <> 0 Then
                ' i counts only kept items, so the array has no gaps.
                ReDim Preserve returnValue(i)
                returnValue(i) = GetResultSetBlock(Convert.ToInt32(item), "")
                i += 1
            End If
        Next
        Return returnValue
    End Function

    ''' <summary>
    ''' Ids found in the global ResultSet open as SBResultSet; any other id opens as SBTMPResultSet
    ''' with the given name, where Nothing becomes an empty string.
    ''' </summary>
    Private Function GetResultSetBlock(ByVal svrTabId As Long, ByVal resultName As String) As BaseSearchBlock
        If resultName Is Nothing Then
            resultName = ""
        End If
        Dim returnValue As BaseSearchBlock
        If MeGlob.Glob.ResultSet(svrTabId) IsNot Nothing Then
            returnValue = New SBResultSet
            returnValue.InitBlock()
            CType(returnValue, SBResultSet).OpenFromId(svrTabId)
        Else
            returnValue = New SBTMPResultSet
            returnValue.InitBlock()
            CType(returnValue, SBTMPResultSet).OpenFromId(svrTabId, resultName)
        End If
        Return returnValue
    End Function

    'Wird aufgerufen, wenn der Mauszeiger den Container verlässt
    Public Sub DragLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Restores the container's layout so the blocks shifted in DragEnter move back;
        ' lastContainer stays set, so the next DragEnter resumes it again.
        If TypeOf sender Is BaseSearchContainer Then
            ResumeLayout(lastContainer, True)
            SearchAreaDialog.Default.SearchManager.RefreshSearchWindow()
        End If
    End Sub


    'Verschiebt die Blöcke, welche sich hinter dem Einfügepunkt des Blockes befinden.
    Private Sub MoveBlocks(ByVal cont As ContFinal, ByVal e As System.Windows.Forms.DragEventArgs)
        ' The block middles from GetScreenPos and e.Y are both screen values. A block at screen
        ' top 300 with height 20 has its middle at 310, so a pointer at 305 pushes it down 24
        ' pixels and a pointer at 315 leaves it; closeBracket is always pushed down.
        For Each c As Control In cont.Controls
            If TypeOf c Is BaseBlock Then
                If GetScreenPos(c) + c.Height / 2 > e.Y Then
                    c.Top += 24
                End If
            ElseIf c.Name.Equals("closeBracket") Then
                c.Top += 24
            End If
        Next

    End Sub

    'Setzt die Bewegungsrichtung der Maus
    Private Sub SetMouseDirection(ByVal e As DragEventArgs)
        ' Equal Y values leave the previous direction unchanged.
        If e.Y > lastY Then
            mouseDirection = MoveDirection.descend
        ElseIf lastY > e.Y Then
            mouseDirection = MoveDirection.ascend
        End If
    End Sub

    'Passt den Container an den Blockersatz an
    Private Sub ResizeContainer(ByVal cont As Control, ByVal h As Integer)
        ' The transparent panel is added while layout is still active, so the container lays out
        ' with it present. It is removed only after SuspendLayout, so the removal triggers no
        ' layout until ResumeLayout. Each call adds one suspension.
        Dim myPanel As New Panel
        myPanel.BackColor = Color.Transparent
        myPanel.Height = h
        cont.Controls.Add(myPanel)
        cont.SuspendLayout()
        cont.Controls.Remove(myPanel)
    End Sub

    'Berechnet die Bildschirmposition des Konttrollelements
    Private Function GetScreenPos(ByVal ctrl As Control) As Integer
        ' Adds the Top of the control and of each ancestor up to and including the first Form,
        ' then the caption height plus 20, to give an approximate screen Y.
        Dim x As Object = ctrl.Parent
        Dim y As Integer = ctrl.Top + x.top
        Do While Not (TypeOf x Is Form)
            x = x.parent
            y += x.top
        Loop
        y += System.Windows.Forms.SystemInformation.CaptionHeight + 20
        Return y
    End Function

    'Liefert die Position, an welche ein Block eingefügt werden soll.
    Private Function GetValidPos(ByVal cont As ContFinal, ByVal pos As Integer) As Integer
        Dim aPos As Integer
        Dim blockBefore As Control
        ' Snaps to 4 pixels below the preceding block, e.g. a block at Top 30 with height 20 gives
        ' 54; without one, the first slot is 2 in a top container and 25 otherwise.
        blockBefore = GetBlockBefore(cont, pos)
        aPos = 0
        If blockBefore IsNot Nothing Then
            aPos = blockBefore.Top + blockBefore.Height + 4
        End If
        If aPos = 0 Then
            If cont.isTopContainer Then
                aPos = 2
            Else
                aPos = 25
            End If
        End If
        Return aPos
    End Function

    'Liefert den Block, welcher vor der Einfügeposition liegt
    Private Function GetBlockBefore(ByVal cont As ContFinal, ByVal pos As Integer) As Control
        ' Among visible BaseBlocks whose middle lies above pos, this picks the one with the
        ' greatest Top; dist starts at -1 so a block at Top 0 still counts. With blocks at Top 0
        ' and 24, both 20 high, pos 40 returns the second, pos 20 the first, and pos 5 returns
        ' Nothing.
        Dim tempBlock As Control = Nothing
        Dim dist As Integer = -1
        Dim middlePoint As Integer = 0
        For Each x As Control In cont.Controls
            If x.Visible Then
                If TypeOf x Is BaseBlock Then
                    middlePoint = x.Top + x.Height / 2
                    If middlePoint < pos And x.Top > dist Then
                        tempBlock = x
                        dist = x.Top
                    End If
                End If
            End If
        Next
        Return tempBlock
    End Function

    'Gibt das Neuzeichnen des als Parameter angegebenen Panels + untergeordneter Container frei
    Private Sub ResumeLayout(ByRef pnl As ContFinal, Optional ByVal onlyThisCont As Boolean = False)
        Dim a As Long
        Dim aChild As Object
        If pnl IsNot Nothing Then
            ' Each ResumeLayout call undoes one SuspendLayout, so the call repeats, at most 151
            ' times, until the Layout handler sets layoutSet, which unwinds suspensions stacked by
            ' repeated ResizeContainer calls. The handler is removed afterwards so later layouts
            ' leave the flag alone.
            AddHandler pnl.Layout, AddressOf LayoutPerformed
            layoutSet = False
            For a = 0 To 150
                pnl.ResumeLayout()
                If layoutSet Then
                    Exit For
                End If
            Next
            RemoveHandler pnl.Layout, AddressOf LayoutPerformed
            ' Otherwise each direct ContFinal child also gets one ResumeLayout call.
            If Not onlyThisCont Then
                For Each aChild In pnl.Controls
                    If TypeOf aChild Is ContFinal Then
                        DirectCast(aChild, ContFinal).ResumeLayout()
                    End If
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Renders the control into a new bitmap of its own size.
    ''' </summary>
    Private Function GetBitmapFromControl(ByVal c As Control) As Object
        Dim btm As Bitmap
        btm = New Bitmap(c.Width, c.Height)
        c.DrawToBitmap(btm, New Rectangle(0, 0, c.Width, c.Height))
        Return btm
    End Function

    Private Sub LayoutPerformed(ByVal sender As Object, ByVal e As LayoutEventArgs)
        layoutSet = True
    End Sub
End Class
