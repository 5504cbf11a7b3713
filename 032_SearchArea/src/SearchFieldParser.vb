' Turns one serialized search-field XML fragment into a readable, localized summary line for a
' search report. FieldToText reads the root element's val attribute through GetSearchType and
' hands the same string to one formatter per field kind. Each formatter parses the string again,
' reads attributes from the root's children, and puts a label from LngSelect.LocalisationDb.GetLng
' in front of its text. Most formatters catch their own exceptions, report them through
' ErrorReporting and fall back to the bare label, so a malformed field usually shows as a label
' instead of stopping the report. Lookups depend on shared global data in MeGlob.Glob and on lists
' from INavOptions, IPCList and SBCountry, which must already be loaded when formatting runs.
Imports System.Xml
Imports System.Collections.Generic
Imports System.Collections
Imports ApplicantClass2
Imports System.Text
Imports IPCSelect
Imports LngSelect

''' <summary>
''' All members are Shared and keep no state between calls; each call works only from the XML string
''' it is given plus the global lookup lists.
''' </summary>
Public Class SearchFieldParser
    ''' <summary>
    ''' makeShort reaches only the applicant, inventor, classification, document comment and patent
    ''' unit formatters; the others ignore it. An unknown type raises an exception to the caller,
    ''' and so do failures in formatters that have no Catch of their own, such as
    ''' GetPatentUnitString.
    ''' </summary>
    Public Shared Function FieldToText(inFieldXml As String, makeShort As Boolean) As String
        Dim outStr As String = ""
        ' GetSearchType parses the XML only to read the type; every formatter below parses the
        ' same string again for its details.
        Dim srchtype As String = GetSearchType(inFieldXml)

        Select Case srchtype

            Case "ft" 'full text
                ' Both full-text kinds always request the bracketed type tag; neither passes
                ' makeShort.
                outStr = FullText(inFieldXml, True, False)
            Case "ftfp"
                outStr = FullTextFP(inFieldXml, True, False)

            Case "cc" 'country code
                outStr = CountryCode(inFieldXml)

            Case "ass" 'applicant
                outStr = Applicant(inFieldXml, makeShort)


            Case "inv" 'inventor
                outStr = Inventor(inFieldXml, makeShort)
            Case "ipc" 'IPC/ECLA
                ' ipc joins the IPC/ECLA/ICO/CPC, IPC7 and F-Terms parts into one text, while the
                ' ipc7 and fterms cases further down format just their own part.
                outStr = Ipc(inFieldXml, makeShort)
            Case "kd" 'kind of document
                outStr = KindOfDocument(inFieldXml)
            Case "ls" 'legal status
                outStr = LegalStatus(inFieldXml)
            Case "resSet"
                outStr = ResultSet(inFieldXml)
            Case "sgt"
                outStr = PublicSegment(inFieldXml)

            ' All five date kinds share Period, which reads val from the root again to pick the
            ' matching date label.
            Case "pubdat" 'public date
                outStr = Period(inFieldXml)
            Case "filed" 'applied date
                outStr = Period(inFieldXml)
            Case "priodat" 'priority date
                outStr = Period(inFieldXml)
            Case "first" 'first Inventdate
                outStr = Period(inFieldXml)
            Case "fstgrantdat" 'First Granteddate
                outStr = Period(inFieldXml)
            Case "lsEval" 'legal status evaluation
                outStr = LegalStatusEvaluation(inFieldXml)
            Case "ev" 'evaluation
                outStr = Evaluation(inFieldXml)
            Case "cmt" 'comments
                outStr = Comment(inFieldXml)
            Case "addFld" 'Additional field
                outStr = AdditionalField(inFieldXml)
            Case "resSetComp" 'Result set compare
                outStr = ResultSetCompare(inFieldXml)
            Case "netcmt"
                outStr = NetworkComment(inFieldXml)
            Case "doccmt"
                outStr = DocumentComment(inFieldXml, makeShort)
            Case "addfldpub"
                outStr = AdditionalFieldPub(inFieldXml)
            Case "patentunit"
                outStr = GetPatentUnitString(inFieldXml, makeShort)
            Case "fterms"
                outStr = GetFTermsString(inFieldXml, makeShort)
            Case "ipc7"
                outStr = GetIPC7String(inFieldXml, makeShort)
            Case Else
                Throw New Exception("Field " + srchtype + " was not found")
        End Select
        Return outStr
    End Function



    ''' <summary>
    ''' Reads the root's first child, where txt holds the search text and fldlst the selected
    ''' additional field ids. Names come from MeGlob.Glob.SvrAddFld.FieldList, and ids missing from
    ''' that list are skipped without notice. The result is 'label: names - "text"', or 'label:
    ''' text' when no id resolves.
    ''' </summary>
    Private Shared Function AdditionalFieldPub(ByVal inFieldXml As String) As String
        Dim retStr As String = ""
        Dim txt As String
        Dim lst As New List(Of Long)
        Dim nam As String = ""

        Try
            Dim x As New XmlDocument
            Dim nde As XmlNode

            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            nde = x.FirstChild.FirstChild
            ' Line-break markers become ';' and a single pass collapses ';;'. A CR/LF pair such as
            ' 'a###chr13###chr10b' becomes 'a;;b' and then 'a;b'. Three or more markers in a row
            ' still leave a double ';'.
            txt = nde.Attributes("txt").Value.Replace("###chr10", ";").Replace("###chr13", ";").Replace(";;", ";")

            lst = SbAddFieldPub.GetIdListFromString(nde.Attributes("fldlst").Value)

            For Each addFldId As Long In lst
                If MeGlob.Glob.SvrAddFld.FieldList.ContainsKey(addFldId) Then
                    ' Each name is prefixed with '; ', so for names A and B nam reads '; A; B' and
                    ' begins with a separator.
                    nam = nam & "; " & MeGlob.Glob.SvrAddFld.FieldList.Item(addFldId).Name
                End If
            Next

            If nam.Length > 0 Then
                ' Trim(";") strips only the leading semicolon and keeps the space after it, so the
                ' text reads ' A; B - "text"'.
                retStr = nam.Trim(";") & " - """ & txt & """"
            Else
                retStr = txt
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = ""
        End Try


        ' This labelling sits outside the Try, so it runs whether parsing succeeded or not.
        If retStr.Length > 0 Then
            retStr = LngSelect.LocalisationDb.GetLng(1582) & ": " & retStr
        Else
            retStr = LngSelect.LocalisationDb.GetLng(1582)
        End If
        Return retStr

    End Function

    ''' <summary>
    ''' Returns the txt attribute of the root's first child behind label 2429. A missing attribute
    ''' or bad XML raises inside the Try, and the bare label is returned.
    ''' </summary>
    Private Shared Function NetworkComment(ByVal inFieldXml As String) As String
        Dim retStr As String = ""

        Try
            Dim x As New XmlDocument

            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            retStr = x.FirstChild.FirstChild.Attributes("txt").Value.ToString

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = ""
        End Try
        If retStr.Length > 0 Then
            retStr = LngSelect.LocalisationDb.GetLng(2429) & ": " & retStr
        Else
            retStr = LngSelect.LocalisationDb.GetLng(2429)
        End If
        Return retStr
    End Function
    ''' <summary>
    ''' Describes a compared result set, where rstnme gives the display name and rstset the query
    ''' key; both are optional. When the global search history exists, the key is resolved to a
    ''' session text followed by ' - '. Unlike most formatters, a failure here returns an empty
    ''' string instead of the bare label.
    ''' </summary>
    Private Shared Function ResultSetCompare(ByVal inFieldXml As String) As String
        Dim retStr As String = ""

        Dim x As New XmlDocument
        Dim nde As XmlNode
        Dim nam As String = ""
        Dim txt As String = ""
        Dim qKey As String = ""

        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            nde = x.FirstChild.FirstChild
            If Not nde.Attributes("rstnme") Is Nothing Then nam = nde.Attributes("rstnme").Value
            If Not nde.Attributes("rstset") Is Nothing Then qKey = nde.Attributes("rstset").Value

            If Not MeGlob.Glob.SearchHistory Is Nothing Then
                txt = MeGlob.Glob.SearchHistory.GetSessionFromSvrTab(qKey) + " - "
            End If
            ' A blank name falls back to the key. For example, rstset 'K' with no rstnme gives
            ' 'label: session - K'.
            If nam.Trim.Length = 0 Then nam = qKey
            retStr = LngSelect.LocalisationDb.GetLng(1774) & ": " & txt & nam

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
        End Try
        Return retStr
    End Function
    ''' <summary>
    ''' Each child of the root is one field entry, and its own children are property nodes. A
    ''' property's val names it ('AddFld' or 'AddFldNo'), and the val of its first child holds the
    ''' value. Entries are gathered by field number in a Hashtable, so a repeated number makes Add
    ''' throw and the whole result falls back to label 1582.
    ''' </summary>
    Private Shared Function AdditionalField(ByVal inFieldXml As String) As String
        Dim x As New XmlDocument
        Dim nde As XmlNode
        Dim retStr As String = ""
        Dim fldId As Long = 0
        Dim val As String = ""
        Dim fldVals As New Hashtable

        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)

            For Each nde In x.FirstChild.ChildNodes
                ' fldId is reset for each entry, so an entry without AddFldNo is dropped. val is
                ' not reset, so an entry that has AddFldNo but no AddFld reuses the value read for
                ' the previous entry.
                fldId = 0
                For Each propNde In nde.ChildNodes
                    'search for AddFldNo
                    If propNde.Attributes("val").value = "AddFld" Then
                        'add it to hashtable
                        val = propNde.firstchild.Attributes("val").value
                    ElseIf propNde.Attributes("val").value = "AddFldNo" Then
                        ' Convert.ToInt32 throws on a non-numeric number and the Catch turns that
                        ' into the bare label. Zero or negative numbers pass here but are ignored
                        ' by the check below.
                        fldId = Convert.ToInt32(propNde.firstchild.Attributes("val").value)
                    End If
                Next
                If fldId > 0 Then
                    ' The array's first slot is left empty, so each entry renders as ' - value; '.
                    fldVals.add(fldId, {"", val})
                End If
            Next

            ' Hashtable.Values has no defined order, so entries can appear in a different order
            ' than in the XML.
            For Each fld As String() In fldVals.Values
                retStr &= fld(0) & " - " & fld(1) & "; "
            Next

            If retStr.Trim.Length > 0 Then
                retStr = LngSelect.LocalisationDb.GetLng(1582) & ": " & retStr
            Else
                retStr = LngSelect.LocalisationDb.GetLng(1582)
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = LngSelect.LocalisationDb.GetLng(1582)
        End Try

        Return retStr
    End Function
    ''' <summary>
    ''' The root's first child carries val, where 'netcmt' selects label 2024 and any other value
    ''' selects label 3. The val of that child's own first child holds the comment text. The output
    ''' is 'label66: kind - text', or label 66 alone when the text is blank or any step fails.
    ''' </summary>
    Private Shared Function Comment(ByVal inFieldXml As String) As String
        Dim x As New XmlDocument
        Dim val As String = ""
        Dim cmt As String = ""

        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            val = x.FirstChild.FirstChild.Attributes("val").Value
            cmt = x.FirstChild.FirstChild.FirstChild.Attributes("val").Value

            If val.Equals("netcmt") Then
                val = LngSelect.LocalisationDb.GetLng(2024)
            Else
                val = LngSelect.LocalisationDb.GetLng(3)
            End If

            If cmt.Trim.Length > 0 Then
                cmt = LngSelect.localisationdb.GetLng(66) & ": " & val & " - " & cmt
            Else
                cmt = LngSelect.localisationdb.GetLng(66)
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            cmt = LngSelect.localisationdb.GetLng(66)
        End Try

        Return cmt
    End Function
    ''' <summary>
    ''' Walks the root's children and hands a 'brk' child to GetEvListFromXmlNode, while 'col'
    ''' children are passed over. Any parse error inside that helper is reported here and answered
    ''' with label 138.
    ''' </summary>
    Private Shared Function Evaluation(ByVal inFieldXml As String) As String
        Dim x As New XmlDocument
        Dim ret As String = ""
        Dim evList As New ArrayList()
        Dim nde As XmlNode

        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            nde = x.FirstChild
            For Each eNde In nde.ChildNodes
                If eNde.Name.Trim.ToLower = "col" Then
                ElseIf eNde.Name.Trim.ToLower = "brk" Then
                    evList = GetEvListFromXmlNode(eNde)
                End If
            Next

            ret = ""

            If ret.Trim.Length > 0 Then
                ret = LngSelect.LocalisationDb.GetLng(138) & ": " & ret
            Else
                ret = LngSelect.LocalisationDb.GetLng(138)
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            ret = LngSelect.LocalisationDb.GetLng(138)
        End Try

        Return ret
    End Function
    ''' <summary>
    ''' Builds TypeEval entries from the item nodes under xNde's first child. Each item's property
    ''' children carry a val of evid, evval or evcmt (compared case-insensitively), and the value
    ''' sits in the val of the property's first child. Only entries whose parsed Id is above zero
    ''' are returned, so a missing or non-numeric evid drops the entry.
    ''' </summary>
    Private Shared Function GetEvListFromXmlNode(ByVal xNde As XmlNode) As ArrayList
        Dim curNde As XmlNode
        Dim retLst As New ArrayList()
        Dim val As String
        Dim clNde As XmlNode
        curNde = xNde.FirstChild
        Dim tempLS As TypeEval
        For Each nNde As XmlNode In curNde.ChildNodes
            tempLS = Nothing

            ' An item without children leaves tempLS as Nothing and is skipped below. An item with
            ' children gets a fresh TypeEval before any property is read.
            If nNde.ChildNodes.Count > 0 Then tempLS = New TypeEval()
            For Each clNde In nNde.ChildNodes
                If clNde.Attributes.GetNamedItem("val").Value.ToLower = "evid" Then
                    ' IsNumeric accepts values such as '1.5' that Convert.ToInt32 then rejects.
                    ' That exception leaves this method and is caught by the caller.
                    If IsNumeric(clNde.FirstChild.Attributes.GetNamedItem("val").Value) Then
                        tempLS.Id = Convert.ToInt32(clNde.FirstChild.Attributes.GetNamedItem("val").Value)
                    End If
                ElseIf clNde.Attributes.GetNamedItem("val").Value.ToLower = "evval" Then
                    val = clNde.FirstChild.Attributes.GetNamedItem("val").Value
                    tempLS.Val = val
                ElseIf clNde.Attributes.GetNamedItem("val").Value.ToLower = "evcmt" Then
                    val = clNde.FirstChild.Attributes.GetNamedItem("val").Value
                    tempLS.Cmt = val
                End If
            Next
            If Not tempLS Is Nothing AndAlso tempLS.Id > 0 Then
                retLst.Add(tempLS)
            End If
        Next
        Return retLst
    End Function


    ''' <summary>
    ''' The val of the root's first grandchild holds a comma list of flag values. Each of 1, 2, 4, 8
    ''' and 16 maps to one of labels 204 to 208, and each label's text is cut at its first '-'. Any
    ''' failure returns label 163 alone.
    ''' </summary>
    Private Shared Function LegalStatusEvaluation(ByVal inFieldXml As String) As String
        Dim retStr As String = ""
        Dim x As New XmlDocument
        Dim val As Integer
        Dim valstr As String

        Dim fldIds As String
        Dim fldVals() As String
        Dim fld As String

        Dim txt As String
        Dim index As Integer
        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)

            fldIds = x.FirstChild.FirstChild.FirstChild.Attributes("val").Value
            fldVals = fldIds.Split(",")

            For Each v As String In fldVals
                ' An empty or non-numeric item, such as the trailing item of '1,', makes
                ' Convert.ToInt32 throw, and the whole field falls back to label 163. A value
                ' outside the table leaves val unchanged, so it repeats the previous label, or
                ' requests label 0 if it comes first.
                Select Case Convert.ToInt32(v)
                    Case 1
                        val = 204
                    Case 2
                        val = 205
                    Case 4
                        val = 206
                    Case 8
                        val = 207
                    Case 16
                        val = 208
                End Select
                valstr = LngSelect.LocalisationDb.GetLng(val)
                If valstr IsNot Nothing Then
                    ' Only the trimmed text before the first '-' is kept, so a label 'Name -
                    ' details' contributes 'Name; '. Labels without '-' are used whole.
                    index = valstr.IndexOf("-")
                    If index > -1 Then
                        retStr &= valstr.Substring(0, index).Trim & "; "
                    Else
                        retStr &= valstr & "; "
                    End If
                End If
            Next

            If Not String.IsNullOrEmpty(retStr) Then
                retStr = LngSelect.LocalisationDb.GetLng(163) & ": " & retStr
            Else
                retStr = LngSelect.LocalisationDb.GetLng(163)
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = LngSelect.LocalisationDb.GetLng(163)
        End Try

        Return retStr
    End Function

    ''' <summary>
    ''' sgtnamelist holds entries separated by '##', and each entry is split again on '#' with its
    ''' second part shown. Entries with fewer than two parts are skipped, so 'a#X##b#Y##c' yields
    ''' 'X; Y; '.
    ''' </summary>
    Private Shared Function PublicSegment(ByVal inFieldXml As String) As String
        Dim retStr As String = ""
        Dim x As New XmlDocument
        Dim nde As XmlNode
        Dim sgtList() As String
        Dim sgt() As String
        Dim sgtNam As String
        Dim txt As String = ""
        Dim index As Integer

        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            nde = x.FirstChild.FirstChild
            sgtNam = nde.Attributes.GetNamedItem("sgtnamelist").Value

            sgtList = Common.Tools.Text.Split("##", sgtNam)

            For index = 0 To sgtList.Length - 1
                sgt = Common.Tools.Text.Split("#", sgtList(index))

                If sgt.Length > 1 Then
                    txt = txt & sgt(1) & "; "
                End If
            Next

            If Not String.IsNullOrEmpty(txt) Then
                retStr = LngSelect.LocalisationDb.GetLng(2836) & ": " & txt
            Else
                retStr = LngSelect.LocalisationDb.GetLng(2836)
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = LngSelect.LocalisationDb.GetLng(2836)
        End Try

        Return retStr
    End Function

    ''' <summary>
    ''' Uses the same '##' and '#' layout as PublicSegment, under resnamelist. There is no length
    ''' check, so an entry without '#' makes res(1) throw and the field becomes label 1774 alone.
    ''' </summary>
    Private Shared Function ResultSet(ByVal inFieldXml As String) As String
        Dim retStr As String = ""
        Dim x As New XmlDocument
        Dim nde As XmlNode
        Dim resList() As String
        Dim res() As String
        Dim resNam As String
        Dim txt As String = ""
        Dim index As Integer

        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            nde = x.FirstChild.FirstChild
            resNam = nde.Attributes.GetNamedItem("resnamelist").Value

            resList = Common.Tools.Text.Split("##", resNam)

            For index = 0 To resList.Length - 1
                res = Common.Tools.Text.Split("#", resList(index))
                txt = txt & res(1) & "; "
            Next

            If Not String.IsNullOrEmpty(txt) Then
                retStr = LngSelect.LocalisationDb.GetLng(1774) & ": " & txt
            Else
                retStr = LngSelect.LocalisationDb.GetLng(1774)
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = LngSelect.LocalisationDb.GetLng(1774)
        End Try

        Return retStr
    End Function

    ''' <summary>
    ''' The root's type attribute selects the source. Type 1, which is also the default when the
    ''' attribute is absent, reads invnamelst as '##'-separated entries and shows the second '#'
    ''' part of each. Type 2 delegates to SBApplicant.CreateTextFromNode, and any other value leaves
    ''' the text empty, so only label 828 is returned.
    ''' </summary>
    Private Shared Function Inventor(ByVal inFieldXml As String, ByVal makeShort As Boolean) As String
        Dim retStr As String = ""
        Dim x As New XmlDocument
        Dim nde As XmlNode
        Dim invList() As String
        Dim inv() As String
        Dim invNam As String
        Dim txt As String = ""
        Dim sb As System.Text.StringBuilder = New StringBuilder()
        Dim cnt As Integer = 0
        Dim typ As Integer = 1

        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            nde = x.FirstChild.FirstChild
            If Not x.FirstChild.Attributes.GetNamedItem("type") Is Nothing Then
                typ = Convert.ToInt32(x.FirstChild.Attributes("type").Value)
            End If
            If typ = 1 Then
                invNam = nde.Attributes.GetNamedItem("invnamelst").Value

                invList = Common.Tools.Text.Split("##", invNam)

                ' The short form shows only the first entry and gives no count of the others.
                If makeShort Then
                    inv = Common.Tools.Text.Split("#", invList(0))
                    txt = inv(1)
                Else
                    For Each Str As String In invList
                        inv = Common.Tools.Text.Split("#", Str)
                        sb.Append(inv(1) & "; ")
                        cnt += 1
                        ' cnt is tested after the append, so the loop stops after 51 names, not
                        ' 50.
                        If cnt > 50 Then Exit For
                    Next

                    ' Trim removes the trailing space first, so Trim(";") can then remove the
                    ' final semicolon.
                    txt = sb.ToString.Trim.Trim(";")
                End If
            ElseIf typ = 2 Then
                txt = SBApplicant.CreateTextFromNode(nde)
            End If

            If Not String.IsNullOrEmpty(txt) Then
                retStr = LngSelect.LocalisationDb.GetLng(828) & ": " & txt
            Else
                retStr = LngSelect.LocalisationDb.GetLng(828)
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = LngSelect.LocalisationDb.GetLng(828)
        End Try

        Return retStr
    End Function

    ''' <summary>
    ''' kdlst on the root's first child is read before type is checked, so a missing kdlst sends any
    ''' type to the bare label 1770. Type 1, the default, matches the comma list against FkdMatList
    ''' and prints 'Cc Kd; ' for each hit. Any other type shows the raw srchexp attribute.
    ''' </summary>
    Private Shared Function KindOfDocument(ByVal inFieldXml As String) As String
        Dim retStr As String = ""
        Dim x As New XmlDocument
        Dim nde As XmlNode
        Dim fldIds As String = ""
        Dim fldVals() As String
        Dim fld As String
        Dim typ As Integer = 1
        Dim txt As String

        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            nde = x.FirstChild
            fldIds = nde.FirstChild.Attributes("kdlst").Value
            If Not x.FirstChild.Attributes.GetNamedItem("type") Is Nothing Then
                ' The CLng result is narrowed into the Integer typ, and a non-numeric type throws
                ' into the Catch.
                typ = CLng(x.FirstChild.Attributes.GetNamedItem("type").Value)
            End If

            If typ = 1 Then
                fldVals = fldIds.Split(",")

                ' The outer loop runs over the constant list, so output follows that list's order,
                ' not the order in kdlst. An id listed twice prints twice, and each id is
                ' lower-cased before comparing.
                For Each kd As INavOptions.SIPConst.FkdMat In INavOptions.ExtendedInterface.Default.ConstXml.FkdMatList
                    If fldVals IsNot Nothing Then
                        For Each v As String In fldVals
                            If v.ToLower = kd.KdId Then
                                retStr &= kd.Cc & " " & kd.Kd & "; "
                            End If
                        Next
                    End If
                Next

            Else
                If Not nde.FirstChild.Attributes.GetNamedItem("srchexp") Is Nothing Then
                    retStr = nde.FirstChild.Attributes.GetNamedItem("srchexp").Value
                End If
            End If

            If retStr.Trim.Length > 0 Then
                retStr = LngSelect.LocalisationDb.GetLng(1770) & ": " & retStr
            Else
                retStr = LngSelect.LocalisationDb.GetLng(1770)
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = LngSelect.LocalisationDb.GetLng(1770)
        End Try

        Return retStr
    End Function

    ''' <summary>
    ''' rslst holds a comma list whose meaning depends on the same node's val. With 'rs' the items
    ''' are numeric VelneZa.LSType codes shown by localized name. With 'prs' they are ids matched
    ''' against FprsMatList and shown as 'Cc Prs/Kd'. Any other val produces no text and returns
    ''' label 72 alone.
    ''' </summary>
    Private Shared Function LegalStatus(ByVal inFieldXml As String) As String
        Dim retStr As String = ""
        Dim x As New XmlDocument
        Dim nde As XmlNode
        Dim fldIds As String = ""
        Dim fldVals() As String
        Dim fld As String

        Dim fldVlsprs() As String
        Dim vPrs As String

        Dim prsNam As String
        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            nde = x.FirstChild.FirstChild

            fldIds = nde.Attributes("rslst").Value

            If nde.Attributes("val").Value = "rs" Then
                fldVals = fldIds.Split(",")
                For Each v As String In fldVals
                    ' Non-numeric items are skipped. A numeric code that matches none of the five
                    ' LSType members still appends an empty '; ' entry.
                    If IsNumeric(v) Then
                        Dim s As VelneZa.LSType
                        s = Convert.ToInt32(v)
                        Dim nam = ""
                        If s = VelneZa.LSType.NotSpecified Then
                            nam = LngSelect.ExtendedInterface.NotSpecified
                        ElseIf s = VelneZa.LSType.Published Then
                            nam = LngSelect.ExtendedInterface.Published
                        ElseIf s = VelneZa.LSType.Granted Then
                            nam = LngSelect.ExtendedInterface.Granted
                        ElseIf s = VelneZa.LSType.Dead Then
                            nam = LngSelect.ExtendedInterface.Dead
                        ElseIf s = VelneZa.LSType.Utility Then
                            nam = LngSelect.ExtendedInterface.Utility
                        End If
                        retStr &= nam & "; "
                    End If
                Next
            ElseIf nde.Attributes("val").Value = "prs" Then
                fldVals = fldIds.Split(",")
                ' As in KindOfDocument, output follows FprsMatList order and ids are lower-cased
                ' before comparing.
                For Each prs As INavOptions.SIPConst.FprsMat In INavOptions.ExtendedInterface.Default.ConstXml.FprsMatList
                    If fldVals IsNot Nothing Then
                        For Each v As String In fldVals
                            If v.ToLower = prs.PrsId Then
                                retStr &= prs.Cc & " " & prs.Prs & "/" & prs.Kd & "; "
                            End If
                        Next
                    End If
                Next
            End If

            If retStr.Trim.Length > 0 Then
                retStr = LngSelect.LocalisationDb.GetLng(72) & ": " & retStr
            Else
                retStr = LngSelect.LocalisationDb.GetLng(72)
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = LngSelect.LocalisationDb.GetLng(72)
        End Try

        Return retStr
    End Function
    ''' <summary>
    ''' Builds the combined classification text from three separate parses of the same XML and
    ''' leaves out any part that comes back empty. In the long form each part ends with a line
    ''' break, and in the short form the parts run together. For example, with only IPC7 present in
    ''' the short form, 'IPC7: abc; ' is trimmed to 'IPC7: abc;'.
    ''' </summary>
    Private Shared Function Ipc(ByVal inFieldXml As String, ByVal makeShort As Boolean) As String
        Dim classStr As String
        Dim ipc7Str As String
        Dim ftStr As String
        Dim ipcStr As String = GetIPCString(inFieldXml, makeShort)
        ipc7Str = GetIPC7String(inFieldXml, makeShort)
        ftStr = GetFTermsString(inFieldXml, makeShort)
        classStr = ""
        If ipcStr.Length > 0 Then
            classStr &= ipcStr
            If Not makeShort Then classStr &= Environment.NewLine
        End If
        If ipc7Str.Length > 0 Then
            classStr &= ipc7Str & "; "
            If Not makeShort Then classStr &= Environment.NewLine
        End If
        If ftStr.Length > 0 Then
            classStr &= ftStr & "; "
            If Not makeShort Then classStr &= Environment.NewLine
        End If

        Return classStr.Trim
    End Function


    ''' <summary>
    ''' Scans the root's children for one whose val is 'fterms' and returns its txt after 'F-Terms:
    ''' '. When several children match, the last one wins, and when none match the result is empty
    ''' so Ipc leaves the part out. Every child must carry val, because a child without it throws
    ''' into the Catch.
    ''' </summary>
    Private Shared Function GetFTermsString(ByVal inFieldXml As String, ByVal makeShort As Boolean) As String
        Try
            Dim x As New XmlDocument

            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            Dim retStr = ""

            Dim nde As XmlNode
            nde = x.FirstChild
            For Each typeNde As XmlNode In nde.ChildNodes
                If typeNde.Attributes("val").Value = "fterms" Then
                    retStr = typeNde.Attributes("txt").Value.ToString
                End If
            Next


            If retStr.Length > 0 Then
                Return "F-Terms: " & retStr
            Else
                Return ""
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Runs the same scan as GetFTermsString for val 'ipc7' and puts 'IPC7: ' in front. An empty
    ''' result makes Ipc omit the part.
    ''' </summary>
    Private Shared Function GetIPC7String(ByVal inFieldXml As String, ByVal makeShort As Boolean) As String

        Try
            Dim x As New XmlDocument

            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            Dim retStr = ""

            Dim nde As XmlNode
            nde = x.FirstChild
            For Each typeNde As XmlNode In nde.ChildNodes
                If typeNde.Attributes("val").Value = "ipc7" Then
                    retStr = typeNde.Attributes("txt").Value.ToString
                End If
            Next

            If retStr.Length > 0 Then
                Return "IPC7: " & retStr
            Else
                Return ""
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            Return False

        End Try

    End Function




    ''' <summary>
    ''' Reads up to four classification lists from the root's first child. Each attribute present
    ''' also adds its scheme name to the bracketed tag, so ipclsta and cpclst give '[IPC, CPC]'.
    ''' ipclstc adds no tag and is appended directly to the ipclsta text with no separator.
    ''' </summary>
    Private Shared Function GetIPCString(ByVal inFieldXml As String, ByVal makeShort As Boolean) As String
        Dim ipcStr As String = ""
        Dim x As New XmlDocument
        Dim nde As XmlNode
        Dim strIpcLstA As String = ""
        Dim strIpcLstC As String = ""
        Dim strEclaLst As String = ""
        Dim strIcoLst As String = ""
        Dim strCpcLst As String = ""
        Dim firstItem As String = ""
        Dim smartSelect As Boolean
        Dim smartSelStr As String = ""
        Dim classStr As String = ""
        Dim pos As Integer
        Dim itm As IPCItem

        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            nde = x.FirstChild.FirstChild
            If Not nde.Attributes.GetNamedItem("ipclsta") Is Nothing Then
                strIpcLstA = nde.Attributes.GetNamedItem("ipclsta").Value
                classStr = classStr & ", IPC"
            End If
            If Not nde.Attributes.GetNamedItem("ipclstc") Is Nothing Then
                strIpcLstA = strIpcLstA & nde.Attributes.GetNamedItem("ipclstc").Value
            End If
            If Not nde.Attributes.GetNamedItem("eclalst") Is Nothing Then
                strEclaLst = nde.Attributes.GetNamedItem("eclalst").Value
                classStr = classStr & ", ECLA"
            End If
            If Not nde.Attributes.GetNamedItem("icolst") Is Nothing Then
                strIcoLst = nde.Attributes.GetNamedItem("icolst").Value
                classStr = classStr & ", ICO"
            End If
            If Not nde.Attributes.GetNamedItem("cpclst") Is Nothing Then
                strCpcLst = nde.Attributes.GetNamedItem("cpclst").Value
                classStr = classStr & ", CPC"
            End If

            If Not nde.Attributes.GetNamedItem("firstitem") Is Nothing Then
                firstItem = nde.Attributes.GetNamedItem("firstitem").Value
            End If
            If Not nde.Attributes.GetNamedItem("smartsel") Is Nothing Then
                smartSelect = Convert.ToBoolean(nde.Attributes.GetNamedItem("smartsel").Value)
            End If

            ' An attribute that is present but empty still adds its tag name above, but if all
            ' four lists are empty the part is omitted by returning an empty string.
            If strIpcLstA.Length = 0 And strEclaLst.Length = 0 And strIcoLst.Length = 0 And strCpcLst.Length = 0 Then
                Return ""
            End If

            If smartSelect Then
                smartSelStr = "smart select "
            End If

            ' The short form shows one item. firstitem is read as 'number$...', and the number
            ' before '$' is looked up through IPCList.GetItemsById. Without '$', or with a
            ' non-numeric prefix, itemList(0) stays 0 and id 0 is looked up instead. No hit leaves
            ' ipcStr empty, and the part is then dropped.
            If makeShort Then
                If firstItem.Trim.Length <> 0 Then
                    pos = firstItem.IndexOf("$"c)
                    Dim itemList(0) As Integer
                    If pos > -1 AndAlso IsNumeric(firstItem.Substring(0, pos)) Then
                        itemList(0) = Integer.Parse(firstItem.Substring(0, pos))
                    End If
                    Dim dict As New Dictionary(Of Integer, IPCItem)
                    dict = IPCList.GetItemsById(itemList)
                    Dim item As IPCItem = Nothing
                    If dict.TryGetValue(itemList(0), item) Then
                        ipcStr = item.GetShortName
                    End If
                End If
            Else
                ' The long form lists every distinct item from all four lists, each as its short
                ' name followed by '; '.
                Dim lst As List(Of IPCItem) = SBIPC.GetDistinctIpcLst(strIpcLstA, strEclaLst, strIcoLst, strCpcLst, False)
                If lst IsNot Nothing Then
                    For Each itm In lst
                        ipcStr = ipcStr & itm.GetShortName & "; "
                    Next
                End If
            End If

            ' Drops the leading ', ' built above, so ', IPC, ECLA' becomes 'IPC, ECLA'.
            classStr = classStr.Trim.Trim(",").Trim

            If ipcStr.Trim.Length > 0 Then
                ' The final shape is 'label: smart select [IPC, ECLA] a; b;', and the smart select
                ' words appear only when smartsel parsed as true.
                ipcStr = LngSelect.LocalisationDb.GetLng(2392) & ": " & smartSelStr & "[" & classStr & "] " & ipcStr.Trim
            Else
                ipcStr = ""
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            ' A failure returns label 2392 rather than an empty string, so Ipc still shows this
            ' part.
            ipcStr = LngSelect.LocalisationDb.GetLng(2392)
        End Try

        Return ipcStr.Trim

    End Function

    ''' <summary>
    ''' The type attribute on the root is required; without it Convert fails and label 120 is
    ''' returned alone. Types 1, 2, 4, 6 and 7 read assnamelst as '##'-separated entries and show
    ''' the second '#' part of each. Type 3 builds the text from the node with SBApplicant and tags
    ''' it with GetAssOrgSearchType, and the optional tag is placed in brackets before the names.
    ''' </summary>
    Private Shared Function Applicant(ByVal inFieldXml As String, ByVal makeShort As Boolean) As String
        Dim retStr As String = ""
        Dim x As New XmlDocument
        Dim nde As XmlNode
        Dim val As String = ""
        Dim typ As Integer
        Dim assList() As String
        Dim ass() As String
        Dim assNam As String
        Dim txt As String = ""
        Dim sb As System.Text.StringBuilder = New StringBuilder()
        Dim cnt As Integer = 0
        Dim lastIndex As Integer

        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)

            typ = Convert.ToInt32(x.FirstChild.Attributes("type").Value)
            nde = x.FirstChild.FirstChild

            If typ = 1 Or typ = 2 Or typ = 4 Or typ = 6 Or typ = 7 Then
                val = GetAssSearchType(typ)
                assNam = nde.Attributes.GetNamedItem("assnamelst").Value

                assList = Common.Tools.Text.Split("##", assNam)

                ' The short form shows the first name plus a count of the rest, so three entries
                ' give 'Name (2more)'.
                If makeShort Then
                    ass = Common.Tools.Text.Split("#", assList(0))
                    txt = ass(1)
                    If assList.Count > 1 Then
                        txt = txt & " (" & (assList.Count - 1).ToString & "more)"
                    End If
                Else

                    lastIndex = assList.Count
                    ' With more than 50 entries, a modal Yes/No dialog asks whether to write them
                    ' all, and formatting waits for the answer. Answering No limits output to 50
                    ' names plus a count, so 120 entries give 50 names and then '70 more
                    ' applicants'.
                    If assList.Count > 50 Then
                        Dim dlg = New Common.Forms.DialogBox
                        dlg.ShowYesNo("There are more than 50 applicants in your list." & Chr(13) & Chr(10) & "Write all applicants to search report?")
                        If dlg.ClickedButton Is dlg.Buttons.No Then lastIndex = 50
                    End If
                    For i = 0 To lastIndex - 1
                        ass = Common.Tools.Text.Split("#", assList(i))
                        sb.Append(ass(1) & "; ")
                    Next
                    If assList.Count > lastIndex Then sb.Append((assList.Count - lastIndex).ToString & " more applicants")
                    ' When no count was appended, Trim and then Trim(";") remove the final '; '.
                    txt = sb.ToString.Trim.Trim(";")
                End If
            ElseIf typ = 3 Then
                val = GetAssOrgSearchType(x)
                txt = SBApplicant.CreateTextFromNode(nde)
            End If

            ' Type 2 has no tag in GetAssSearchType, so its text gets no brackets.
            If val.Length > 0 Then
                val = "[" & val & "] "
            End If

            If Not String.IsNullOrEmpty(txt) Then
                retStr = LngSelect.LocalisationDb.GetLng(120) & ": " & val & txt
            Else
                retStr = LngSelect.LocalisationDb.GetLng(120)
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = LngSelect.LocalisationDb.GetLng(120)
        End Try

        Return retStr
    End Function
    ''' <summary>
    ''' Collects a tag for each child of the root that has val. 'ass', 'assorg' and 'assinp', in any
    ''' case, map to two localized labels and the fixed text 'INPADOC'. Every child with val adds ',
    ''' ', even when its val is not recognised.
    ''' </summary>
    Private Shared Function GetAssOrgSearchType(ByVal x As XmlDocument) As String
        Dim retStr As String = ""
        Dim nde As XmlNode

        For Each nde In x.FirstChild.ChildNodes
            If Not nde.Attributes("val") Is Nothing Then
                If nde.Attributes("val").Value.ToLower.Equals("ass") Then
                    retStr &= LngSelect.LocalisationDb.GetLng(5024)
                ElseIf nde.Attributes("val").Value.ToLower.Equals("assorg") Then
                    retStr &= LngSelect.LocalisationDb.GetLng(5023)
                ElseIf nde.Attributes("val").Value.ToLower.Equals("assinp") Then
                    retStr &= "INPADOC"
                End If
                retStr &= ", "
            End If
        Next

        ' Trim and then Trim(",") remove the final ', '. Separators left by unrecognised children
        ' in the middle remain.
        Return retStr.Trim.Trim(",")
    End Function

    ''' <summary>
    ''' Maps the applicant type to its tag label. Types 2 and 3, and any other value, give an empty
    ''' string, which Applicant renders without brackets.
    ''' </summary>
    Private Shared Function GetAssSearchType(ByVal t As Integer) As String
        Select Case t
            Case 1
                Return LngSelect.LocalisationDb.GetLng(5024)
            Case 4
                Return LngSelect.LocalisationDb.GetLng(5023)
            Case 6
                Return LngSelect.LocalisationDb.GetLng(5022)
            Case 7
                Return LngSelect.LocalisationDb.GetLng(5021)
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' First the root's val picks the date-kind label. Then the first child's cmp attribute picks
    ''' the comparison label and decides which of d1 and d2 is read. The attributes hold OLE
    ''' Automation date numbers, which VB converts from string to Double using the current culture
    ''' before Date.FromOADate.
    ''' </summary>
    Private Shared Function Period(ByVal inFieldXml As String) As String
        Dim retStr As String = ""
        Dim x As New XmlDocument
        Dim nde As XmlNode
        Dim val As String = ""
        Dim d1 As Date
        Dim d2 As Date


        Dim d1Str As String = ""
        Dim d2Str As String = ""
        Dim cmpStr As String = ""

        Dim between As Boolean = False

        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            nde = x.FirstChild
            val = nde.Attributes.GetNamedItem("val").Value

            If val = "pubdat" Then
                cmpStr &= LngSelect.LocalisationDb.GetLng(1863) & " "
            ElseIf val = "filed" Then
                cmpStr &= LngSelect.LocalisationDb.GetLng(71) & " "
            ElseIf val = "priodat" Then
                cmpStr &= LngSelect.LocalisationDb.GetLng(190) & " "
            ElseIf val = "first" Then
                cmpStr &= LngSelect.LocalisationDb.GetLng(250) & " "
            ElseIf val = "fstgrantdat" Then
                cmpStr &= LngSelect.LocalisationDb.GetLng(696) & " "
            End If

            nde = x.FirstChild.FirstChild
            val = nde.Attributes.GetNamedItem("cmp").Value

            ' Case '2' loads the d2 attribute into d1, so every single-date comparison prints
            ' through d1Str. An unknown cmp leaves both dates unset, and the result is label 1769
            ' alone.
            If val = "1" Then
                d1 = Date.FromOADate(nde.Attributes.GetNamedItem("d1").Value)
                cmpStr &= LngSelect.LocalisationDb.GetLng(1869) & " "
            ElseIf val = "2" Then
                d1 = Date.FromOADate(nde.Attributes.GetNamedItem("d2").Value)
                cmpStr &= LngSelect.LocalisationDb.GetLng(1867) & " "
            ElseIf val = "3" Then
                d1 = Date.FromOADate(nde.Attributes.GetNamedItem("d1").Value)
                cmpStr &= LngSelect.LocalisationDb.GetLng(1868) & " "
            ElseIf val = "6" Then
                d1 = Date.FromOADate(nde.Attributes.GetNamedItem("d1").Value)
                d2 = Date.FromOADate(nde.Attributes.GetNamedItem("d2").Value)
                cmpStr &= LngSelect.LocalisationDb.GetLng(1866) & " "
                between = True
            End If

            ' An unset Date, or an OA value of 0 or less, skips the date text. The format is
            ' day.month.year without leading zeros, so day 5 of month 3 prints '5.3.' followed by
            ' the year.
            If d1.ToOADate > 0 Then
                d1Str = d1Str & d1.Day.ToString & "."
                d1Str = d1Str & d1.Month.ToString & "."
                d1Str = d1Str & d1.Year.ToString
            End If

            ' val still holds the cmp text here, and comparing it with 6 converts it to a number.
            ' AndAlso evaluates that comparison only when d2 was set, which happens only in the
            ' range case.
            If d2.ToOADate > 0 AndAlso val = 6 Then
                d2Str = d2Str & d2.Day.ToString & "."
                d2Str = d2Str & d2.Month.ToString & "."
                d2Str = d2Str & d2.Year.ToString
            End If


            ' A range prints 'label: kind cmp d1 and d2'. When d1 gives no text, the ': kind cmp'
            ' part is skipped as well, so the label runs straight into ' and ' and the d2 text.
            retStr = LngSelect.LocalisationDb.GetLng(1769)

            If d1Str.Trim.Length > 0 Or d2Str.Trim.Length > 0 Then

                If String.IsNullOrEmpty(d1Str) Then
                    If between Then
                        d1Str = "..."
                    End If
                Else
                    retStr &= ": " & cmpStr & d1Str
                End If
                If between Then
                    retStr &= " and "
                End If
                If String.IsNullOrEmpty(d2Str) And between Then
                    d2Str = "..."
                End If
                retStr &= d2Str


            End If


        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = LngSelect.LocalisationDb.GetLng(1769) 'Date
        End Try
        Return retStr
    End Function

    ''' <summary>
    ''' cclst on the first child lists country ids. A non-empty list is resolved to country keys,
    ''' and an unknown or non-numeric id throws inside GetCountryListFromIdList, so the field falls
    ''' back to label 2329.
    ''' </summary>
    Private Shared Function CountryCode(ByVal inFieldXml As String) As String
        Dim retStr As String = ""
        Dim x As New XmlDocument
        Dim nde As XmlNode
        Dim val As String = ""

        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            nde = x.ChildNodes(0).ChildNodes(0)
            val = nde.Attributes.GetNamedItem("cclst").Value
            If Not String.IsNullOrEmpty(val) Then
                retStr = LngSelect.LocalisationDb.GetLng(2329) & ": " & GetCountryListFromIdList(val)
            Else
                retStr = LngSelect.LocalisationDb.GetLng(2329)
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = LngSelect.LocalisationDb.GetLng(2329) 'Country code
        End Try

        Return retStr
    End Function

    ''' <summary>
    ''' Splits on ',' and ';', parses each id as Long, and scans SBCountry.GetOrgCCList for an entry
    ''' whose value equals the id, then takes that entry's key. Output keeps input order joined by
    ''' ', ', so ids '3;7' whose entries have keys A and B give 'A, B'. A doubled or trailing
    ''' separator yields an empty item, and Long.Parse rejects it.
    ''' </summary>
    Private Shared Function GetCountryListFromIdList(ByVal idLst As String) As String
        Dim retStr As String = ""
        Dim newLine As Boolean = False
        Dim dict As Dictionary(Of String, Long) = SBCountry.GetOrgCCList()
        Dim idVal As Long
        Dim isInList As Boolean

        For Each currentString As String In idLst.Split(",;".ToCharArray())
            idVal = Long.Parse(currentString)
            isInList = False
            For Each keyValue As KeyValuePair(Of String, Long) In dict
                If keyValue.Value = idVal Then
                    If newLine Then retStr &= ", "
                    retStr &= keyValue.Key
                    isInList = True
                    newLine = True
                    Exit For
                End If
            Next
            ' An unresolved id is reported by throwing, and CountryCode catches the exception.
            If Not isInList Then Throw New Exception("Country code id = " & currentString & " was not found")
        Next

        Return retStr.Trim
    End Function

    ''' <summary>
    ''' Takes the d1 text and the val type from the root's 'col' children; when there are several,
    ''' the last one wins. With withFtType the output is 'label: [type] text', and without it the
    ''' output is 'label:  text' with two spaces. A failure returns label 3011 instead of 3010.
    ''' </summary>
    Public Shared Function FullText(ByVal inFieldXml As String, Optional ByVal withFtType As Boolean = True, Optional ByVal shortFtType As Boolean = False) As String
        Dim retStr As String = ""
        Dim ftType As String = ""
        Dim x As New XmlDocument
        Dim txt As String = ""
        Dim nde As XmlNode
        Dim typ As String = ""
        Dim lng = 3010

        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            nde = x.FirstChild

            For Each nde2 As XmlNode In nde.ChildNodes
                If nde2.Name = "col" Then
                    txt = nde2.Attributes.GetNamedItem("d1").Value
                    ftType = nde2.Attributes.GetNamedItem("val").Value

                    If typ = "ntitle" Then
                        ftType = ftType & "T"
                    ElseIf typ = "nabst" Then
                        ftType = ftType & "A"
                    ElseIf typ = "nclm" Then
                        ftType = ftType & "C"
                    ElseIf typ = "ndsc" Then
                        ftType = ftType & "D"
                    End If
                End If
            Next

            ' Removes spaces and any leading or trailing commas from the type.
            ftType = ftType.Trim.Trim(",")

            If withFtType Then
                If txt.Trim.Length > 0 Or ftType.Trim.Length > 0 Then
                    retStr = LngSelect.LocalisationDb.GetLng(lng) & ": [" & ftType & "] " & txt
                    Return retStr
                Else
                    Return LngSelect.LocalisationDb.GetLng(lng)
                End If
            Else
                If txt.Trim.Length > 0 Then
                    retStr = LngSelect.LocalisationDb.GetLng(lng) & ":  " & txt
                Else
                    retStr = LngSelect.LocalisationDb.GetLng(lng)
                End If
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = LngSelect.LocalisationDb.GetLng(3011)
        End Try
        Return retStr
    End Function

    ''' <summary>
    ''' Works like FullText, but the type comes from d2 and its letters choose the label. A type
    ''' containing 'F' selects 3009 and loses every 'F'; otherwise one containing 'S' selects 3010
    ''' and loses every 'S'; otherwise 3001 stays. Because trimming happens first, d2 'T,F' becomes
    ''' 'T,' and prints as '[T,]' after the 3009 label.
    ''' </summary>
    Public Shared Function FullTextFP(ByVal inFieldXml As String, Optional ByVal withFtType As Boolean = True, Optional ByVal shortFtType As Boolean = False) As String
        Dim retStr As String = ""
        Dim x As New XmlDocument
        Dim txt As String = ""
        Dim nde As XmlNode
        Dim typ As String = ""
        Dim lng As Integer

        Try
            x.XmlResolver = Nothing
            x.LoadXml(inFieldXml)
            nde = x.FirstChild

            For Each nde2 As XmlNode In nde.ChildNodes
                If nde2.Name = "col" Then
                    txt = nde2.Attributes.GetNamedItem("d1").Value
                    typ = nde2.Attributes.GetNamedItem("d2").Value
                End If
            Next

            typ = typ.Trim.Trim(",")
            lng = 3001
            If typ.Contains("F") Then
                typ = typ.Replace("F", "")
                lng = 3009
            ElseIf typ.Contains("S") Then
                typ = typ.Replace("S", "")
                lng = 3010
            End If


            If withFtType Then
                If txt.Trim.Length > 0 Or typ.Trim.Length > 0 Then
                    retStr = LngSelect.LocalisationDb.GetLng(lng) & ": [" & typ & "] " & txt
                    Return retStr
                Else
                    Return LngSelect.LocalisationDb.GetLng(lng)
                End If
            Else
                If txt.Trim.Length > 0 Then
                    retStr = LngSelect.LocalisationDb.GetLng(lng) & ":  " & txt
                Else
                    retStr = LngSelect.LocalisationDb.GetLng(lng)
                End If
            End If
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = LngSelect.LocalisationDb.GetLng(3011)
        End Try
        Return retStr
    End Function
    ''' <summary>
    ''' Gathers four parts from the root's first child: txt through GetDocCmtText, status and user
    ''' names through GetDocCmtStatUser, and the date through GetDocCmtDate. Non-empty parts are
    ''' joined in the order date, text, status, user. Each part ends in ';' plus a separator, which
    ''' is one space in the short form and '  |  ' otherwise. If TryLoadXml fails, every part stays
    ''' empty and only label 66 is returned.
    ''' </summary>
    Private Shared Function DocumentComment(ByVal inFieldXml As String, ByVal makeShort As Boolean) As String
        Dim retStr As String = ""

        Try
            Dim x As New XmlDocument
            Dim nde As XmlNode
            Dim txt As String = ""
            Dim statStr As String = ""
            Dim userStr As String = ""
            Dim dteStr As String = ""

            If TryLoadXml(inFieldXml, x) Then
                nde = x.FirstChild.FirstChild

                'get txt
                txt = GetDocCmtText(nde)

                'get status
                statStr = GetDocCmtStatUser(nde, False, makeShort)

                'get user
                userStr = GetDocCmtStatUser(nde, True, makeShort)

                'get date
                dteStr = GetDocCmtDate(nde)
            End If

            Dim spaceStr As String = IIf(makeShort, " ", "  |  ")
            If dteStr.Length > 0 Then
                retStr = retStr & "Date: " & dteStr & ";" & spaceStr
            End If
            If txt.Length > 0 Then
                retStr = retStr & "Text: " & txt & ";" & spaceStr
            End If
            If statStr.Length > 0 Then
                retStr = retStr & "Status: " & statStr & ";" & spaceStr
            End If
            If userStr.Length > 0 Then
                retStr = retStr & "User: " & userStr & ";" & spaceStr
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = ""
        End Try

        If retStr.Length > 0 Then
            retStr = LngSelect.LocalisationDb.GetLng(66) & ": " & retStr
        Else
            retStr = LngSelect.LocalisationDb.GetLng(66)
        End If
        ' Trim, Trim("|") and Trim again remove the trailing separator, so '...Text: t;  |  ' ends
        ' as '...Text: t;'.
        Return retStr.Trim().Trim("|").Trim
    End Function

    Private Shared Function GetDocCmtText(ByVal colNde As XmlNode) As String
        Try
            If (Not colNde.Attributes.GetNamedItem("txt") Is Nothing) Then
                Return colNde.Attributes.GetNamedItem("txt").Value
            Else
                Return ""
            End If

        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' isUser selects the 'usr' or 'stat' attribute, which holds a comma list of ids; non-numeric
    ''' items are skipped. Users are found by scanning all of MeGlob.Glob.SvrDocCmt.UserList, so
    ''' every user with that id is added, with the e-mail in parentheses unless makeShort is set.
    ''' Statuses come from StatusList by key, and unknown ids are ignored.
    ''' </summary>
    Private Shared Function GetDocCmtStatUser(ByVal colNde As XmlNode, ByVal isUser As Boolean, ByVal makeShort As Boolean) As String
        Dim retStr As String
        Try
            Dim itemStr As String = ""
            'next try to get the User/Doc Status. It has the format 1,2,5,... (comma separated)
            Dim lookupStr As String
            Dim userOrStatus As String = IIf(isUser, "usr", "stat")
            If Not colNde.Attributes.GetNamedItem(userOrStatus) Is Nothing Then
                lookupStr = colNde.Attributes.GetNamedItem(userOrStatus).Value
                Dim tmpArr() As String = lookupStr.Split(",")
                Dim userOrStatusId As Integer
                For Each item As String In tmpArr
                    'we have the userOrStatus id

                    If IsNumeric(item) Then
                        userOrStatusId = Convert.ToInt32(item)

                        'find the User/Status in the Glob - server list
                        If isUser Then
                            For Each user As IxsaLix.Types.User In MeGlob.Glob.SvrDocCmt.UserList
                                If user.Id = userOrStatusId Then
                                    itemStr += "; " + user.Name + IIf(makeShort, "", " (" & user.Email & ")")
                                End If
                            Next
                        Else
                            If MeGlob.Glob.SvrDocCmt.StatusList.ContainsKey(userOrStatusId) Then
                                itemStr &= "; " & MeGlob.Glob.SvrDocCmt.StatusList(userOrStatusId).Text
                            End If
                        End If

                    End If
                Next
            End If
            ' Each item was prefixed with '; '. Trim(";") removes only the leading ';' and keeps
            ' the space after it, so two users read ' A; B'.
            retStr = itemStr.Trim(";")
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            retStr = ""
        End Try

        Return retStr
    End Function


    ''' <summary>
    ''' SBDocComment.ParseDate fills the kind t and up to two dates from the dte attribute. Kinds 1
    ''' to 3 print d1 as dd.MM.yyyy, either bare or preceded by '&gt;' or '&lt;', and kind 4 prints
    ''' both dates joined by '+'. Any other kind, or a missing attribute, gives an empty string.
    ''' </summary>
    Private Shared Function GetDocCmtDate(ByVal colNde As XmlNode) As String
        Dim retStr As String
        Dim d1 As Date
        Dim d2 As Date

        Try

            retStr = ""

            'first try to get the date value of the dte attribute
            If Not colNde.Attributes.GetNamedItem("dte") Is Nothing Then
                Dim dteStr As String = colNde.Attributes.GetNamedItem("dte").Value
                Dim t As Long = 0
                SBDocComment.ParseDate(colNde.Attributes.GetNamedItem("dte").Value, t, d1, d2)

                If t = 1 Then
                    retStr = d1.ToString("dd.MM.yyyy")
                ElseIf t = 2 Then
                    retStr = ">" & d1.ToString("dd.MM.yyyy")
                ElseIf t = 3 Then
                    retStr = "<" & d1.ToString("dd.MM.yyyy")
                ElseIf t = 4 Then
                    retStr = d1.ToString("dd.MM.yyyy") & "+" & d2.ToString("dd.MM.yyyy")
                End If

            End If

            Return retStr
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the root's val attribute, or an empty string when the XML cannot be parsed. A root
    ''' without val throws here, outside any Catch, and the exception reaches the caller of
    ''' FieldToText.
    ''' </summary>
    Private Shared Function GetSearchType(ByVal inXml As String) As String
        Dim x As New XmlDocument
        Dim retStr = ""

        If TryLoadXml(inXml, x) Then
            ' FirstChild is taken as the root element, as in every formatter here, so input must
            ' not begin with an XML declaration or a comment node.
            retStr = x.FirstChild.Attributes("val").Value.ToString
        End If

        Return retStr
    End Function

    ''' <summary>
    ''' Loads into the supplied document, or creates one when Nothing is passed and hands it back
    ''' through the ByRef parameter. Parse errors are reported and returned as False, so callers
    ''' must check the result before reading x.
    ''' </summary>
    Private Shared Function TryLoadXml(ByVal inXml As String, Optional ByRef x As XmlDocument = Nothing) As Boolean
        If x Is Nothing Then x = New XmlDocument
        Try
            ' Clearing XmlResolver keeps LoadXml from resolving external DTDs or entities, and
            ' every loader in this class does the same.
            x.XmlResolver = Nothing
            x.LoadXml(inXml)
            Return True
        Catch ex As Exception
            Common.Diagnostics.ErrorReporting.ReportError(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' d1 names the unit, which is resolved with PatentUnit.GetUnit, and d2 and d3 are the lower
    ''' and upper bounds, printed as given. There is no Catch, so a missing attribute or a parse
    ''' error propagates out of FieldToText.
    ''' </summary>
    Private Shared Function GetPatentUnitString(ByVal inFieldXml As String, ByVal makeShort As Boolean) As String
        Dim d2 As String
        Dim d3 As String
        Dim unit As PatentUnit.Unit
        Dim unitName As String
        Dim x As New XmlDocument
        Dim nde As XmlNode

        x.XmlResolver = Nothing
        x.LoadXml(inFieldXml)
        nde = x.FirstChild.FirstChild

        unitName = nde.Attributes.GetNamedItem("d1").Value
        d2 = nde.Attributes.GetNamedItem("d2").Value
        d3 = nde.Attributes.GetNamedItem("d3").Value
        unit = PatentUnit.GetUnit(unitName)

        ' The selected language 'DE', in any case, gets German wording; every other language gets
        ' the English text.
        If LngSelect.LocalisationDb.SelectedLng.ToUpper.Equals("DE") Then
            Return "Einheitensuche: " & unit.DisplayName & " von " & d2 & " bis " & d3 & " " & unit.siName
        Else 'default english
            Return "Valuesearch: " & unit.DisplayName & " from " & d2 & " to " & d3 & " " & unit.siName
        End If


    End Function


End Class
