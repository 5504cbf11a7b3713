' Turns XML result strings into evaluation model objects: evaluations, categories, fields,
' check-box values, flags and history entries. Each public shared function wraps its input in a
' Manager, selects a named table with SetTable and walks its rows with Next, reading columns by
' name through ValNum, ValStr, ValBool, ValDate and ValInt. Field rows arrive flattened, one row
' per check-box value, so the first row for a field id builds the field and later rows with that
' id only add values to it. Points, start values and temporary values are then matched by
' fldTypeId against every field already built, so the categories and fields tables must be read
' before them.
Imports System.Collections.Generic
Imports VelneZa.AdvancedEvaluation.Models
Imports Common.Data.XML
Imports System.Xml

Namespace AdvancedEvaluation.Xml
Friend Class Parser

    ''' <summary>
    ''' Returns an empty list when the evaluationOverview table is absent, otherwise one Evaluation
    ''' per row in row order, with no categories or flags filled in.
    ''' </summary>
    Public Shared Function ParseGetOverview(ByVal inXml As String) As List(Of Models.Evaluation)
        Dim ret As List(Of Models.Evaluation) = New List(Of Models.Evaluation)()
        Dim mng As Manager = New Manager(inXml)

        If mng.SetTable("evaluationOverview") Then
            While (mng.Next())
                ret.Add(New Models.Evaluation(mng.ValNum("evalId"), mng.ValStr("name"), mng.ValNum("crUser"), mng.ValDate("crTime"), mng.ValNum("lModUser"), mng.ValDate("lModTime")))
            End While
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Reads only the first row of the evaluation table and returns Nothing when the table is
    ''' absent or has no rows.
    ''' </summary>
    Public Shared Function ParseNewEvaluationXml(ByVal inXml As String) As Models.Evaluation
        Dim mng As Manager = New Manager(inXml)
        If mng.SetTable("evaluation") And mng.[Next]() Then
            Return New Models.Evaluation(mng.ValNum("evalid"), mng.ValStr("name"), mng.ValNum("crUser"), mng.ValDate("crTime"), mng.ValNum("lModUser"), mng.ValDate("lModTime"))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Refills the given evaluation in place rather than returning a new one; categories and flags
    ''' are cleared first, so parsing again into the same object starts from empty collections
    ''' instead of adding to the old keys.
    ''' </summary>
    Public Shared Sub ParseGetWholeEvaluationForm(ByVal evaluationFormular As Models.Evaluation, ByVal inXml As String)
        evaluationFormular.Categories.Clear()
        evaluationFormular.Flags.Clear()

        Dim mng As Manager = New Manager(inXml)

        ' Categories are keyed by catId, and the fields loop below looks them up by that key, so
        ' this table has to be read first.
        mng.SetTable("categories")
        While mng.Next()
            evaluationFormular.Categories.Add(mng.ValNum("catId"), New Category(mng.ValNum("catId"), mng.ValStr("name"), mng.ValNum("crUser"), mng.ValDate("crTime"), mng.ValNum("lModUser"), mng.ValDate("lModTime")))
        End While

        mng.SetTable("fields")
        While mng.Next()
            ' Field rows whose catId matches no category read above are skipped without error.
            If evaluationFormular.Categories.ContainsKey(mng.ValNum("catId")) Then
                ' The first row for a fldId builds the field; for check boxes later rows with the
                ' same fldId carry further values, e.g. rows (fldId 7, fldTypeId 11) and (fldId 7,
                ' fldTypeId 12) give one check box holding values 11 and 12.
                If (Not evaluationFormular.Categories(mng.ValNum("catId")).Fields.ContainsKey(mng.ValNum("fldId"))) Then
                    Dim fld As FieldBase = Nothing

                    If (mng.ValNum("type") = FieldTypes.Slider) Then
                        fld = New FieldSlider(mng.ValNum("fldid"), mng.ValStr("name"), mng.ValBool("isTemplate"), mng.ValNum("fldTypeId"), mng.ValNum("minval"), mng.ValNum("maxval"), mng.ValBool("required"))
                    ElseIf (mng.ValNum("type") = FieldTypes.TextBox) Then
                        fld = New FieldTextBox(mng.ValNum("fldid"), mng.ValStr("name"), mng.ValBool("isTemplate"), mng.ValNum("fldTypeId"), mng.ValBool("required"))
                    ElseIf (mng.ValNum("type") = FieldTypes.CheckBox) Then
                        fld = New FieldCheckBox(mng.ValNum("fldid"), mng.ValStr("name"), mng.ValBool("isTemplate"), mng.ValBool("allowMultiSel"), mng.ValBool("required"))
                        ' A fldTypeId of 0 adds no value, so a check box can start with an empty
                        ' value list and gain values only from later rows.
                        If (Not mng.ValNum("fldTypeId") = 0) Then
                            DirectCast(fld, FieldCheckBox).Values.Add(mng.ValNum("fldTypeId"), New FieldCheckBox.CheckBoxValue(mng.ValNum("fldTypeId"), mng.ValStr("typename")))
                        End If
                    End If

                    evaluationFormular.Categories(mng.ValNum("catId")).Fields.Add(fld.Id, fld)
                ElseIf (mng.ValNum("type") = FieldTypes.CheckBox) Then
                    DirectCast(evaluationFormular.Categories(mng.ValNum("catId")).Fields(mng.ValNum("fldId")), FieldCheckBox).Values.Add(mng.ValNum("fldTypeId"), New FieldCheckBox.CheckBoxValue(mng.ValNum("fldTypeId"), mng.ValStr("typename")))
                End If
            End If
        End While

        ' Every points row is compared with every field in every category: check-box values match
        ' on their own Id, sliders and text boxes on their FieldTypeId; a row matching several
        ' entries sets them all, and a row matching none is ignored.
        mng.SetTable("points")
        While mng.Next()
            For Each cat As Category In evaluationFormular.Categories.Values
                For Each fld As FieldBase In cat.Fields.Values
                    If fld.Type = FieldTypes.CheckBox Then
                        For Each val As FieldCheckBox.CheckBoxValue In DirectCast(fld, FieldCheckBox).Values.Values
                            If val.Id = mng.ValNum("fldTypeId") Then
                                val.Points = mng.ValNum("points")
                            End If
                        Next
                    ElseIf fld.Type = FieldTypes.Slider Then
                        If DirectCast(fld, FieldSlider).FieldTypeId = mng.ValNum("fldTypeId") Then
                            fld.Points = mng.ValNum("points")
                        End If
                    ElseIf fld.Type = FieldTypes.TextBox Then
                        If DirectCast(fld, FieldTextBox).FieldTypeId = mng.ValNum("fldTypeId") Then
                            fld.Points = mng.ValNum("points")
                        End If
                    End If
                Next
            Next
        End While

        ' Each flag row defines a value range, StartValue to EndValue, together with the status id
        ' it maps to, all looked up by the flagId key just added.
        mng.SetTable("flags")
        While mng.Next()
            evaluationFormular.Flags.Add(mng.ValNum("flagId"), New Flag(mng.ValNum("flagId")))
            evaluationFormular.Flags(mng.ValNum("flagId")).EndValue = mng.ValNum("endValue")
            evaluationFormular.Flags(mng.ValNum("flagId")).StartValue = mng.ValNum("startValue")
            evaluationFormular.Flags(mng.ValNum("flagId")).MappedStatusId = mng.ValInt("mappedStatusId")
        End While
    End Sub

    ''' <summary>
    ''' Returns an empty array instead of throwing when the text is not valid Base64.
    ''' </summary>
    Private Shared Function Base64ToByte(ByVal b64 As String) As Byte()
        Try
            Return Convert.FromBase64String(b64)
        Catch ex As Exception
            Return New Byte() {}
        End Try
    End Function


    ''' <summary>
    ''' Builds field templates keyed by fldId in sorted order, without any category grouping, and
    ''' marks every template as not required. Repeated check-box rows add a value only when its
    ''' fldTypeId is not already present, so duplicate value rows are tolerated here.
    ''' </summary>
    Public Shared Function ParseGetFieldTemplates(ByVal result As String) As SortedDictionary(Of Long, FieldBase)
        Dim ret As SortedDictionary(Of Long, FieldBase) = New SortedDictionary(Of Long, FieldBase)()
        Dim mng As Manager = New Manager(result)
        mng.SetTable("templates")
        While mng.Next()
            If (Not ret.ContainsKey(mng.ValNum("fldid"))) Then
                ' Only Slider, TextBox and CheckBox rows create a template; a first row of any
                ' other type adds nothing and its fldId stays unused.
                If (mng.ValNum("type") = FieldTypes.Slider) Then
                    ret.Add(mng.ValNum("fldId"), New FieldSlider(mng.ValNum("fldid"), mng.ValStr("name"), mng.ValBool("isTemplate"), mng.ValNum("fldTypeId"), mng.ValNum("minval"), mng.ValNum("maxval"), False))
                ElseIf (mng.ValNum("type") = FieldTypes.TextBox) Then
                    ret.Add(mng.ValNum("fldId"), New FieldTextBox(mng.ValNum("fldid"), mng.ValStr("name"), mng.ValBool("isTemplate"), mng.ValNum("fldTypeId"), False))
                ElseIf (mng.ValNum("type") = FieldTypes.CheckBox) Then
                    ret.Add(mng.ValNum("fldId"), New FieldCheckBox(mng.ValNum("fldid"), mng.ValStr("name"), mng.ValBool("isTemplate"), mng.ValBool("allowMultiSel"), False))
                    If (Not mng.ValNum("fldTypeId") = 0) Then
                        DirectCast(ret(mng.ValNum("fldid")), FieldCheckBox).Values.Add(mng.ValNum("fldTypeId"), New FieldCheckBox.CheckBoxValue(mng.ValNum("fldTypeId"), mng.ValStr("typename")))
                    End If
                End If
            ElseIf (mng.ValNum("type") = FieldTypes.CheckBox) Then
                Dim chkBoxFld As FieldCheckBox = DirectCast(ret(mng.ValNum("fldid")), FieldCheckBox)
                If (Not chkBoxFld.Values.ContainsKey(mng.ValNum("fldTypeId"))) Then
                    chkBoxFld.Values.Add(mng.ValNum("fldTypeId"), New FieldCheckBox.CheckBoxValue(mng.ValNum("fldTypeId"), mng.ValStr("typename")))
                End If
            End If
        End While
        Return ret
    End Function

    ''' <summary>
    ''' Reads the first row of the category table, returning Nothing when the table is absent or
    ''' empty; the new category has no fields yet.
    ''' </summary>
    Public Shared Function ParseNewCategoryXml(ByVal inXml As String) As Category
        Dim mng As Manager = New Manager(inXml)
        If (mng.SetTable("category") AndAlso mng.[Next]()) Then
            Return New Category(mng.ValNum("catId"), mng.ValStr("name"), mng.ValNum("crUser"), mng.ValDate("crTime"), mng.ValNum("lModUser"), mng.ValDate("lModTime"))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Any type other than Slider or TextBox yields a check box, every new field is marked
    ''' required, and no check-box values are read here; Nothing is returned when the field table is
    ''' absent or empty.
    ''' </summary>
    Public Shared Function ParseNewFieldXml(ByVal inXml As String) As FieldBase
        Dim fld As FieldBase = Nothing
        Dim mng As Manager = New Manager(inXml)
        If (mng.SetTable("field") AndAlso mng.[Next]()) Then
            If (mng.ValNum("type") = FieldTypes.Slider) Then
                fld = New FieldSlider(mng.ValNum("fldId"), mng.ValStr("name"), mng.ValBool("isTemplate"), mng.ValNum("fldTypeId"), mng.ValNum("minval"), mng.ValNum("maxval"), True)
            ElseIf (mng.ValNum("type") = FieldTypes.TextBox) Then
                fld = New FieldTextBox(mng.ValNum("fldId"), mng.ValStr("name"), mng.ValBool("isTemplate"), mng.ValNum("fldTypeId"), True)
            Else
                fld = New FieldCheckBox(mng.ValNum("fldId"), mng.ValStr("name"), mng.ValBool("isTemplate"), mng.ValBool("allowMultiSel"), True)
            End If
        End If
        Return fld
    End Function
    ''' <summary>
    ''' Each row replaces flg, so when several rows come back the last id wins; with no rows the
    ''' result is Nothing.
    ''' </summary>
    Public Shared Function ParseAddNewFlagXml(ByVal inXml As String) As Flag
        Dim flg As Flag = Nothing
        Dim mng As Manager = New Manager(inXml)
        mng.SetTable("newFlag")
        While mng.[Next]()
            flg = New Flag(mng.ValNum("id"))
        End While
        Return flg
    End Function

    ''' <summary>
    ''' Builds one check-box value from the first fieldType row, taking its label from the name
    ''' column, or returns Nothing when there is none.
    ''' </summary>
    Public Shared Function ParseAddCategoryValueXml(ByVal inXml As String) As FieldCheckBox.CheckBoxValue
        Dim mng As Manager = New Manager(inXml)
        If (mng.SetTable("fieldType") AndAlso mng.[Next]()) Then
            Return New FieldCheckBox.CheckBoxValue(mng.ValNum("fldTypeId"), mng.ValStr("name"))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a complete evaluation for display: header, categories and fields as in
    ''' ParseGetWholeEvaluationForm, then saved values, temporary values and history. Categories and
    ''' fields attach to the object built from the evaluation table, so that table is read first.
    ''' </summary>
    Public Shared Function ParseGetEvaluation(ByVal result As String) As Models.Evaluation
        Dim eval As Models.Evaluation = Nothing
        Dim mng As Manager = New Manager(result)

        If (mng.SetTable("evaluation") AndAlso mng.[Next]()) Then
            eval = New Models.Evaluation(mng.ValNum("evalId"), mng.ValStr("name"), mng.ValNum("crUser"), mng.ValDate("crTime"), mng.ValNum("lModUser"), mng.ValDate("lModTime"))
        End If

        If (mng.SetTable("categories")) Then
            While mng.[Next]()
                eval.Categories.Add(mng.ValNum("catId"), New Category(mng.ValNum("catId"), mng.ValStr("name"), mng.ValNum("crUser"), mng.ValDate("crTime"), mng.ValNum("lModUser"), mng.ValDate("lModTime")))
            End While
        End If


        ' Same grouping of flattened field rows as in ParseGetWholeEvaluationForm: one field per
        ' fldId within its category, extra check-box rows adding values.
        If (mng.SetTable("fields")) Then
            While mng.[Next]()
                If eval.Categories.ContainsKey(mng.ValNum("catId")) Then
                    If (Not eval.Categories(mng.ValNum("catId")).Fields.ContainsKey(mng.ValNum("fldId"))) Then
                        Dim newField As FieldBase = Nothing
                        If mng.ValNum("type") = FieldTypes.Slider Then
                            newField = New FieldSlider(mng.ValNum("fldid"), mng.ValStr("name"), mng.ValBool("isTemplate"), mng.ValNum("fldTypeId"), mng.ValNum("minval"), mng.ValNum("maxval"), mng.ValBool("required"))
                        ElseIf mng.ValNum("type") = FieldTypes.TextBox Then
                            newField = New FieldTextBox(mng.ValNum("fldid"), mng.ValStr("name"), mng.ValBool("isTemplate"), mng.ValNum("fldTypeId"), mng.ValBool("required"))
                        ElseIf mng.ValNum("type") = FieldTypes.CheckBox Then
                            newField = New FieldCheckBox(mng.ValNum("fldid"), mng.ValStr("name"), mng.ValBool("isTemplate"), mng.ValBool("allowMultiSel"), mng.ValBool("required"))
                            If Not mng.ValNum("fldTypeId") = 0 Then
                                DirectCast(newField, FieldCheckBox).Values.Add(mng.ValNum("fldTypeId"), New FieldCheckBox.CheckBoxValue(mng.ValNum("fldTypeId"), mng.ValStr("typename")))
                            End If
                        End If
                        eval.Categories(mng.ValNum("catId")).Fields.Add(newField.Id, newField)
                    ElseIf mng.ValNum("type") = FieldTypes.CheckBox Then
                        DirectCast(eval.Categories(mng.ValNum("catId")).Fields(mng.ValNum("fldId")), FieldCheckBox).Values.Add(mng.ValNum("fldTypeId"), New FieldCheckBox.CheckBoxValue(mng.ValNum("fldTypeId"), mng.ValStr("typename")))
                    End If
                End If
            End While
        End If

        ' Saved values are matched by fldTypeId the same way as points; check-box values take the
        ' Boolean valueL, sliders the numeric valueL and text boxes the text valueT, each through
        ' SetStartValue.
        If (mng.SetTable("values")) Then
            While mng.[Next]()
                ' The evaluation and its categories are checked on every row, so without them the
                ' values table is read but nothing is stored.
                If Not eval Is Nothing AndAlso Not eval.Categories Is Nothing Then
                    For Each cat As Category In eval.Categories.Values
                        For Each fld As FieldBase In cat.Fields.Values
                            If fld.Type = FieldTypes.CheckBox Then
                                For Each val As FieldCheckBox.CheckBoxValue In DirectCast(fld, FieldCheckBox).Values.Values
                                    If val.Id = mng.ValNum("fldTypeId") Then
                                        val.SetStartValue(mng.ValBool("valueL"))
                                    End If
                                Next
                            ElseIf fld.Type = FieldTypes.Slider Then
                                If DirectCast(fld, FieldSlider).FieldTypeId = mng.ValNum("fldTypeId") Then
                                    DirectCast(fld, FieldSlider).SetStartValue(mng.ValNum("valueL"))
                                End If
                            ElseIf fld.Type = FieldTypes.TextBox Then
                                If DirectCast(fld, FieldTextBox).FieldTypeId = mng.ValNum("fldTypeId") Then
                                    DirectCast(fld, FieldTextBox).SetStartValue(mng.ValStr("valueT"))
                                End If
                            End If
                        Next
                    Next
                End If
            End While
        End If


        ' Any row in temporaryValues sets HasTemporaryEval, even one that matches no field;
        ' matched values go into TempValue, kept apart from the start values set above.
        If (mng.SetTable("temporaryValues")) Then
            While mng.[Next]()
                If Not eval Is Nothing Then
                    eval.HasTemporaryEval = True
                    If Not eval.Categories Is Nothing Then
                        For Each cat As Category In eval.Categories.Values
                            For Each fld As FieldBase In cat.Fields.Values
                                If fld.Type = FieldTypes.CheckBox Then
                                    For Each val As FieldCheckBox.CheckBoxValue In DirectCast(fld, FieldCheckBox).Values.Values
                                        If val.Id = mng.ValNum("fldTypeId") Then
                                            val.TempValue = mng.ValBool("valueL")
                                        End If
                                    Next
                                ElseIf fld.Type = FieldTypes.Slider Then
                                    If DirectCast(fld, FieldSlider).FieldTypeId = mng.ValNum("fldTypeId") Then
                                        DirectCast(fld, FieldSlider).TempValue = mng.ValNum("valueL")
                                    End If
                                ElseIf fld.Type = FieldTypes.TextBox Then
                                    If DirectCast(fld, FieldTextBox).FieldTypeId = mng.ValNum("fldTypeId") Then
                                        DirectCast(fld, FieldTextBox).TempValue = mng.ValStr("valueT")
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
            End While
        End If

        ' The history text joins cc, docno and kd with no separator, e.g. "AB", "12" and "C" give
        ' "AB12C"; entries are added in row order.
        If (mng.SetTable("historyList")) Then
            While mng.[Next]()
                If Not eval Is Nothing AndAlso Not eval.HistoryEntries Is Nothing Then
                    eval.HistoryEntries.Add(New HistoryEntry(mng.ValNum("historyId"), mng.ValDate("lModTime"), mng.ValStr("usrnme"), mng.ValStr("cc") & mng.ValStr("docno") & mng.ValStr("kd"), mng.ValInt("mappedStatusId")))
                End If
            End While
        End If
        Return eval
    End Function
End Class
End Namespace
