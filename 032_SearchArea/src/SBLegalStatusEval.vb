' Turns five legal-status checkboxes into a search condition and back. GetValStr builds a
' comma-separated code list from the ticked boxes, and MakeCondXML writes it as an "in" test on
' the "rs" column. GetSearch maps the same boxes to a LegalStatusSimpleSearch. OpenSearch reads a
' saved code list and ticks the matching boxes through SetOptions. CheckIsValid rejects a block
' with no box ticked, because the block never counts as empty.
Imports LngSelect
Imports SearchArea.Common

Public Class SBLegalStatusEval
    Inherits BaseSearchBlock

    Public Overrides Sub InitBlock()
        MyBase.InitBlock()
        meTitleExpand = LocalisationDb.GetLng(163)
        meTitleCollapsed = meTitleExpand
        Title = meTitleExpand

    End Sub

    ''' <summary>
    ''' The requested big height is ignored and fixed at 130. That is enough for five 20-pixel rows
    ''' starting at y=3, which end at y=103.
    ''' </summary>
    Protected Overrides Sub SetSize(inSmallHeight As Integer, inBigHeight As Integer)
        MyBase.SetSize(inSmallHeight, 130)
    End Sub

    Private chkNotSpecified As CheckBox 'ctrlNotSpecified
    Private chkPublic As CheckBox 'ctrlPublic
    Private chkGranted As CheckBox 'ctrlGranted
    Private chkDead As CheckBox 'ctrlDead
    Private chkUtilityModel As CheckBox ' ctrlUtilityModel

    Protected Overrides Sub CreateControls()

        chkNotSpecified = MakeCtrl(New CheckBox, "ctrlNotSpecified", New Size(400, 20), New Point(12, 3), 204)
        chkPublic = MakeCtrl(New CheckBox, "chkPublic", New Size(400, 20), New Point(12, 23), 205)
        chkGranted = MakeCtrl(New CheckBox, "chkGranted", New Size(400, 20), New Point(12, 43), 206)
        chkDead = MakeCtrl(New CheckBox, "chkDead", New Size(400, 20), New Point(12, 63), 207)
        chkUtilityModel = MakeCtrl(New CheckBox, "chkUtilityModel", New Size(400, 20), New Point(12, 83), 208)

    End Sub

    Protected Overrides Sub AddControls()
        AddControl(chkNotSpecified)
        AddControl(chkPublic)
        AddControl(chkGranted)
        AddControl(chkDead)
        AddControl(chkUtilityModel)

    End Sub

    ''' <summary>
    ''' makeShort is ignored, so the short and full forms produce the same condition.
    ''' </summary>
    Protected Overrides Sub MakeGlobXML(prs As Parse, pos As Integer, makeShort As Boolean)
        MakeCondXML(prs, pos)
    End Sub

    Protected Overrides Sub OpenGlobal(xDoc As System.Xml.XmlDocument, isSearchTest As Boolean)
        OpenSearch(xDoc)
    End Sub

    ''' <summary>
    ''' Writes one bracket tagged "lsEval" at pos, holding column "rs" and the GetValStr list
    ''' compared with xsIn. The bracket must be closed before the parser continues.
    ''' </summary>
    Private Sub MakeCondXML(prs As Parse, pos As Integer)
        prs.xmlSrch.AddBrk(pos, "lsEval")
        prs.xmlSrch.AddCol("rs", 0, xmlSearch.compareType.xsDefault)
        prs.xmlSrch.AddVal(GetValStr, 0, xmlSearch.compareType.xsIn)
        prs.xmlSrch.CloseBrk()
    End Sub

    Public Overrides Function GetSearch() As SearchBase
        Dim srch As LegalStatusSimpleSearch = New LegalStatusSimpleSearch
        ' Not specified adds both statusNotSpecified and statusPending, in step with the "0,1"
        ' pair that GetValStr writes.
        If chkNotSpecified.Checked Then 'ctrlNotSpecified
            srch.List.Add(LegalStatusSimpleSearch.LegalStatusType.statusNotSpecified)
            srch.List.Add(LegalStatusSimpleSearch.LegalStatusType.statusPending)
        End If

        If chkPublic.Checked Then 'ctrlPublic
            srch.List.Add(LegalStatusSimpleSearch.LegalStatusType.statusPublic)
        End If

        If chkGranted.Checked Then 'ctrlGranted
            srch.List.Add(LegalStatusSimpleSearch.LegalStatusType.statusGranted)
        End If

        If chkDead.Checked Then 'ctrlDead
            srch.List.Add(LegalStatusSimpleSearch.LegalStatusType.statusDead)
        End If

        If chkUtilityModel.Checked Then 'ctrlUtilityModel
            srch.List.Add(LegalStatusSimpleSearch.LegalStatusType.statusUtilityModel)
        End If

        srch.FullFamily = IncludeWholeFam
        Return srch
    End Function

    Private Sub OpenSearch(xDoc As System.Xml.XmlDocument)
        ' Assumes the saved condition node sits three levels deep under the document root and
        ' carries a "val" attribute holding the code list.
        Dim tmpNode As System.Xml.XmlNode = xDoc.FirstChild.FirstChild.FirstChild
        Dim tmps As String = tmpNode.Attributes.GetNamedItem("val").Value
        Dim optList As String() = tmps.Split(",")
        SetOptions(optList)
    End Sub

    Private Sub SetOptions(optList As String())
        ' Boxes are only set here, never cleared. Codes that match no case are skipped.
        For Each opt As String In optList
            Select Case opt.Trim
                ' The case expression evaluates to "1", since 0 Or 1 is 1, so a saved "0,1" ticks
                ' this box through its "1" entry.
                Case CType(CLng("0") Or CLng("1"), String)
                    chkNotSpecified.Checked = True
                Case "2"
                    chkPublic.Checked = True
                Case "4"
                    chkGranted.Checked = True
                Case "8"
                    chkDead.Checked = True
                Case "16"
                    chkUtilityModel.Checked = True
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Each ticked box adds a leading comma and its code, and the first comma is then removed. For
    ''' example, Not specified plus Dead gives ",0,1,8", which becomes "0,1,8". With nothing ticked
    ''' the result is "".
    ''' </summary>
    Private Function GetValStr() As String
        Dim rtVal As String = ""
        If chkNotSpecified.Checked Then
            rtVal = rtVal & ",0,1" 'for backward compatability only
        End If

        If chkPublic.Checked Then
            rtVal = rtVal & ",2"
        End If

        If chkGranted.Checked Then
            rtVal = rtVal & ",4"
        End If

        If chkDead.Checked Then
            rtVal = rtVal & ",8"
        End If

        If chkUtilityModel.Checked Then
            rtVal = rtVal & ",16"
        End If

        If rtVal.Length > 0 Then rtVal = rtVal.Substring(1)
        Return rtVal
    End Function

    ''' <summary>
    ''' An empty code list would make an "in" test with no values, so it raises a localised error
    ''' instead.
    ''' </summary>
    Protected Overrides Sub CheckIsValid()
        If GetValStr.Length = 0 Then
            Throw New Exception(LngSelect.LocalisationDb.GetLng(2347))
        End If
    End Sub

    Public Overrides Function CheckIsEmpty() As Boolean
        Return False 'blok always contains a condition
    End Function

    Public Overrides Sub ClearBlock()
        'do nothing can't clear this
    End Sub

End Class
