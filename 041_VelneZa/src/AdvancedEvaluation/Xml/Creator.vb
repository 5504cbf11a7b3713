' Builds the XML request strings sent to the evaluation server. Every builder creates a fresh
' Common.Data.XML.Manager and adds an info table with one row. That row holds the numeric action
' code from ServerAction plus the call's own parameters, and the builder returns the manager's
' Source text. SaveWholeEvaluation and SaveValues add further tables after the info row, filled by
' walking the evaluation's categories and their fields. Server, Category and HistoryEntry pass
' these strings to ExecuteProcess.
Imports Common.Data.XML
Imports VelneZa.AdvancedEvaluation.Models

Namespace AdvancedEvaluation.Xml
    Friend Class Creator
        Public Shared Function GetOverview() As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            ' AddNew opens the single info row that the following Val calls fill. Every builder
            ' repeats this AddTable then AddNew pair before writing any column.
            xmlManager.AddNew()

            xmlManager.ValNum("action") = ServerAction.GetOverviewAction

            Return xmlManager.Source
        End Function

        ''' <summary>
        ''' The name is written exactly as given; nothing here checks for empty or duplicate names.
        ''' </summary>
        Public Shared Function NewEvaluationFormular(name As String) As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            xmlManager.AddNew()

            xmlManager.ValNum("action") = ServerAction.CreateNewFormularAction
            xmlManager.ValStr("name") = name

            Return xmlManager.Source
        End Function

        ''' <summary>
        ''' The id goes into a column named after the kind of object: evalId, catId, fldId or
        ''' fldTypeId. For example, Delete(42, Category) writes catId 42. The type itself is also
        ''' sent as evalType next to the action.
        ''' </summary>
        Public Shared Function Delete(id As Long, type As AdvancedEvaluationType) As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            xmlManager.AddNew()

            If type = AdvancedEvaluationType.EvalFormular Then
                xmlManager.ValNum("evalId") = id
            ElseIf type = AdvancedEvaluationType.Category Then
                xmlManager.ValNum("catId") = id
            ElseIf type = AdvancedEvaluationType.Field Then
                xmlManager.ValNum("fldId") = id
            ElseIf type = AdvancedEvaluationType.FieldType Then
                xmlManager.ValNum("fldTypeId") = id
            Else
                ' Any other type shows a message box and returns an empty string in place of XML,
                ' so neither action nor evalType is written.
                MsgBox("Unknown Evaluation Type")
                Return ""
            End If

            xmlManager.ValNum("action") = ServerAction.DeleteAction

            xmlManager.ValNum("evalType") = type

            Return xmlManager.Source
        End Function

        ''' <summary>
        ''' Only the form's Id is sent; no other part of the Evaluation object is read.
        ''' </summary>
        Public Shared Function GetWholeEvaluationFormular(evalFormular As Models.Evaluation) As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            xmlManager.AddNew()

            xmlManager.ValNum("action") = ServerAction.GetWholeFormularAction

            xmlManager.ValNum("evalId") = evalFormular.Id

            Return xmlManager.Source
        End Function

        ''' <summary>
        ''' Carries only the action; Server.GetFieldTemplates parses the reply with
        ''' ParseGetFieldTemplates.
        ''' </summary>
        Public Shared Function GetFieldTemplates() As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            xmlManager.AddNew()

            xmlManager.ValNum("action") = ServerAction.GetFieldTemplatesAction

            Return xmlManager.Source
        End Function

        Public Shared Function NewCategory(evalId As Long, name As String) As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            xmlManager.AddNew()

            xmlManager.ValNum("action") = ServerAction.CreateNewCategoryAction

            xmlManager.ValNum("evalId") = evalId
            xmlManager.ValStr("name") = name

            Return xmlManager.Source
        End Function

        ''' <summary>
        ''' Sends the owning category id, the field name, the FieldTypes value as a number and
        ''' whether the field is a template. Category.CreateNewField is the caller.
        ''' </summary>
        Public Shared Function NewField(catId As Long, name As String, fldType As FieldTypes, isTempl As Boolean) As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            xmlManager.AddNew()

            xmlManager.ValNum("action") = ServerAction.CreateNewFieldAction

            xmlManager.ValNum("catId") = catId
            xmlManager.ValStr("name") = name
            xmlManager.ValNum("fldType") = fldType
            xmlManager.ValBool("isFieldTemplate") = isTempl

            Return xmlManager.Source
        End Function

        ''' <summary>
        ''' Only the form id is sent; a flag's start and end values travel later in
        ''' SaveWholeEvaluation's flags table.
        ''' </summary>
        Public Shared Function NewFlag(evalId As Long) As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            xmlManager.AddNew()

            xmlManager.ValNum("action") = ServerAction.CreateNewFlagAction

            xmlManager.ValNum("evalId") = evalId

            Return xmlManager.Source
        End Function


        ''' <summary>
        ''' Both ids are sent: fldId for the template and catId for the category.
        ''' RemoveFieldTemplateFromCategory sends the same pair under its own action.
        ''' </summary>
        Public Shared Function AddFieldTemplateToCategory(catId As Long, fldId As Long) As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            xmlManager.AddNew()

            xmlManager.ValNum("action") = ServerAction.AddFieldTemplateToCategoryAction

            xmlManager.ValNum("fldId") = fldId
            xmlManager.ValNum("catId") = catId

            Return xmlManager.Source
        End Function

        Public Shared Function RemoveFieldTemplateFromCategory(catId As Long, fldId As Long) As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            xmlManager.AddNew()

            xmlManager.ValNum("action") = ServerAction.RemoveFieldTemplateFromCategoryAction

            xmlManager.ValNum("fldId") = fldId
            xmlManager.ValNum("catId") = catId

            Return xmlManager.Source
        End Function

        ''' <summary>
        ''' Unlike NewField, the parent id here is sent as fldId rather than catId.
        ''' </summary>
        Public Shared Function NewFieldType(fldId As Long, name As String, fldType As FieldTypes) As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            xmlManager.AddNew()

            xmlManager.ValNum("action") = ServerAction.CreateNewFieldTypeAction

            xmlManager.ValNum("fldId") = fldId
            xmlManager.ValStr("name") = name
            xmlManager.ValNum("fldType") = fldType

            Return xmlManager.Source
        End Function

        ''' <summary>
        ''' Serialises the whole form in one request. After the info row come the tables
        ''' checkBoxValues, fields, categories, flags, templates and templateCheckBoxValues, in that
        ''' order. Each AddTable starts a new table, so every AddNew that follows adds its row to
        ''' the table added last. The templates argument is written apart from the category fields,
        ''' so a template linked to a category appears in both places.
        ''' </summary>
        Public Shared Function SaveWholeEvaluation(evaluation As Models.Evaluation, templates As List(Of FieldBase)) As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            xmlManager.AddNew()


            xmlManager.ValNum("action") = ServerAction.SaveCreationAction
            xmlManager.ValNum("evalId") = evaluation.Id
            xmlManager.ValStr("name") = evaluation.Name

            '-----Save checkbox values-----
            xmlManager.AddTable("checkBoxValues")

            ' Writes one row per checkbox option across all categories; two checkbox fields with
            ' three options each give six rows. Each row carries the option's id, points and name
            ' but not the id of its field.
            For Each currentCategory As Models.Category In evaluation.Categories.Values
                For Each field As Models.FieldBase In currentCategory.Fields.Values
                    If TypeOf field Is Models.FieldCheckBox Then
                        Dim fieldCheck As Models.FieldCheckBox = field
                        For Each checkBoxVal As Models.FieldCheckBox.CheckBoxValue In fieldCheck.Values.Values
                            xmlManager.AddNew()
                            xmlManager.ValNum("fldTypeId") = checkBoxVal.Id
                            xmlManager.ValNum("points") = checkBoxVal.Points
                            ' The field kind is written as a literal: 3 on checkbox rows, while
                            ' the fields and templates tables use 2 for sliders and 1 for text
                            ' boxes.
                            xmlManager.ValNum("fldType") = 3
                            xmlManager.ValStr("fldTypeName") = checkBoxVal.Name
                        Next
                    End If
                Next
            Next

            '-----Save fields-----
            xmlManager.AddTable("fields")

            ' Each field writes one row whose columns depend on its class. Sliders add fldTypeId,
            ' points, minValue and maxValue; checkboxes add allowMultiSel and no points; text
            ' boxes add fldTypeId and points. A field of any other class writes no row.
            For Each currentCategory As Models.Category In evaluation.Categories.Values
                For Each field As Models.FieldBase In currentCategory.Fields.Values
                    If TypeOf field Is Models.FieldSlider Then
                        xmlManager.AddNew()

                        xmlManager.ValBool("required") = field.Required
                        xmlManager.ValNum("catId") = currentCategory.Id
                        xmlManager.ValNum("fldId") = field.Id
                        xmlManager.ValNum("fldTypeId") = CType(field, Models.FieldSlider).FieldTypeId
                        xmlManager.ValNum("points") = field.Points
                        xmlManager.ValNum("minValue") = CType(field, Models.FieldSlider).MinValue
                        xmlManager.ValNum("maxValue") = CType(field, Models.FieldSlider).MaxValue
                        xmlManager.ValNum("fldType") = 2
                        xmlManager.ValStr("fldName") = field.Name
                    End If

                    If TypeOf field Is Models.FieldCheckBox Then
                        Dim fieldCheck As Models.FieldCheckBox = field

                        xmlManager.AddNew()

                        xmlManager.ValBool("required") = field.Required
                        xmlManager.ValNum("catId") = currentCategory.Id
                        xmlManager.ValNum("fldId") = fieldCheck.Id
                        xmlManager.ValBool("allowMultiSel") = fieldCheck.AllowMultipleSelection
                        xmlManager.ValNum("fldType") = 3
                        xmlManager.ValStr("fldName") = field.Name
                    End If

                    If TypeOf field Is Models.FieldTextBox Then
                        Dim fieldText As Models.FieldTextBox = field

                        xmlManager.AddNew()

                        xmlManager.ValBool("required") = field.Required
                        xmlManager.ValNum("catId") = currentCategory.Id
                        xmlManager.ValNum("fldTypeId") = CType(field, Models.FieldTextBox).FieldTypeId
                        xmlManager.ValNum("fldId") = fieldText.Id
                        xmlManager.ValStr("fldName") = fieldText.Name
                        xmlManager.ValNum("fldType") = 1
                        xmlManager.ValNum("points") = field.Points
                    End If

                Next
            Next

            '-----Save categories-----
            xmlManager.AddTable("categories")

            ' Written after the fields table: each field row already names its category by catId,
            ' and this table supplies the category names.
            For Each currentCategory As Models.Category In evaluation.Categories.Values
                xmlManager.AddNew()
                xmlManager.ValNum("catId") = currentCategory.Id
                xmlManager.ValStr("name") = currentCategory.Name
            Next

            '-----Save flags-----
            xmlManager.AddTable("flags")

            For Each flagItem As Models.Flag In evaluation.Flags.Values
                xmlManager.AddNew()

                xmlManager.ValNum("flagId") = flagItem.Id
                ' A zero MappedStatusId, the Flag default, leaves the column out of the row
                ' instead of sending 0.
                If flagItem.MappedStatusId <> 0 Then
                    xmlManager.ValNum("mappedStatusId") = flagItem.MappedStatusId
                End If
                xmlManager.ValNum("startValue") = flagItem.StartValue
                xmlManager.ValNum("endValue") = flagItem.EndValue
            Next

            '-----Save field templates-----
            xmlManager.AddTable("templates")

            ' Template rows carry no catId, required or points column, unlike the field rows
            ' above.
            For Each field As Models.FieldBase In templates
                If TypeOf field Is Models.FieldSlider Then
                    xmlManager.AddNew()

                    xmlManager.ValNum("fldId") = field.Id
                    xmlManager.ValNum("fldTypeId") = CType(field, Models.FieldSlider).FieldTypeId
                    xmlManager.ValNum("minValue") = CType(field, Models.FieldSlider).MinValue
                    xmlManager.ValNum("maxValue") = CType(field, Models.FieldSlider).MaxValue
                    xmlManager.ValNum("fldType") = 2
                    xmlManager.ValStr("fldName") = field.Name
                End If

                If TypeOf field Is Models.FieldCheckBox Then
                    Dim fieldCheck As Models.FieldCheckBox = field

                    xmlManager.AddNew()

                    xmlManager.ValNum("fldId") = fieldCheck.Id
                    xmlManager.ValBool("allowMultiSel") = fieldCheck.AllowMultipleSelection
                    xmlManager.ValNum("fldType") = 3
                    xmlManager.ValStr("fldName") = fieldCheck.Name
                End If

                If TypeOf field Is Models.FieldTextBox Then
                    Dim fieldText As Models.FieldTextBox = field

                    xmlManager.AddNew()

                    xmlManager.ValNum("fldId") = fieldText.Id
                    xmlManager.ValStr("fldName") = fieldText.Name
                    xmlManager.ValNum("fldType") = 1
                End If
            Next


            '-----Save field template checkbox values-----
            xmlManager.AddTable("templateCheckBoxValues")
            ' Second pass over the templates, this time for their checkbox options; unlike
            ' checkBoxValues above, no points column is written.
            For Each field As Models.FieldBase In templates
                If TypeOf field Is Models.FieldCheckBox Then
                    Dim fieldCheck As Models.FieldCheckBox = field
                    For Each checkBoxVal As Models.FieldCheckBox.CheckBoxValue In fieldCheck.Values.Values
                        xmlManager.AddNew()
                        xmlManager.ValNum("fldTypeId") = checkBoxVal.Id
                        xmlManager.ValNum("fldType") = 3
                        xmlManager.ValStr("fldTypeName") = checkBoxVal.Name
                    Next
                End If
            Next

            Return xmlManager.Source
        End Function


        ''' <summary>
        ''' Identifies the evaluation by project, task and document id; Server.GetEvaluation sends
        ''' this request and parses the reply.
        ''' </summary>
        Public Shared Function GetEvaluation(projectId As Long, taskId As Long, docId As Long) As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            xmlManager.AddNew()

            xmlManager.ValNum("action") = ServerAction.GetEvaluationAction

            xmlManager.ValNum("pId") = projectId
            xmlManager.ValNum("docId") = docId
            xmlManager.ValNum("taskId") = taskId

            Return xmlManager.Source
        End Function

        ''' <summary>
        ''' Builds the filled-in answers for one document. The temporary flag picks
        ''' SaveTemporaryAction (17) instead of SaveValuesAction (14); the rest of the request is
        ''' identical for both.
        ''' </summary>
        Public Shared Function SaveValues(docId As Long, eval As Models.Evaluation, pId As Long, taskId As Long, temporary As Boolean) As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            xmlManager.AddNew()

            If temporary = True Then
                xmlManager.ValNum("action") = ServerAction.SaveTemporaryAction
            Else
                xmlManager.ValNum("action") = ServerAction.SaveValuesAction
            End If
            xmlManager.ValNum("docid") = docId
            xmlManager.ValNum("pId") = pId
            xmlManager.ValNum("taskId") = taskId

            xmlManager.AddTable("fields")

            ' Branches on field.Type rather than on the class, so each CType below needs Type to
            ' match the field's actual class, or an InvalidCastException is thrown. Fields with
            ' any other Type write no row.
            For Each currentCategory As Models.Category In eval.Categories.Values
                For Each field As Models.FieldBase In currentCategory.Fields.Values
                    If field.Type = FieldTypes.CheckBox Then
                        '*** Checkbox -> all Values
                        For Each fieldVal As Models.FieldCheckBox.CheckBoxValue In CType(field, Models.FieldCheckBox).Values.Values

                            ' Runs once per option, so a checkbox with four options gives four
                            ' rows sharing one fldId. Each row has that option's id as fldTypeId
                            ' and its own true or false value.
                            xmlManager.AddNew()
                            xmlManager.ValNum("fldId") = field.Id
                            xmlManager.ValNum("fldType") = field.Type
                            xmlManager.ValNum("fldTypeId") = fieldVal.Id
                            xmlManager.ValBool("value") = fieldVal.Value
                        Next
                    ElseIf field.Type = FieldTypes.Slider Then
                        xmlManager.AddNew()
                        xmlManager.ValNum("fldId") = field.Id
                        xmlManager.ValNum("fldType") = field.Type
                        xmlManager.ValNum("fldTypeId") = CType(field, Models.FieldSlider).FieldTypeId
                        ' Slider answers go out as a number in the value column, while the text
                        ' box branch below writes value as a string.
                        xmlManager.ValNum("value") = CType(field, Models.FieldSlider).Value
                    ElseIf field.Type = FieldTypes.TextBox Then
                        xmlManager.AddNew()
                        xmlManager.ValNum("fldId") = field.Id
                        xmlManager.ValNum("fldType") = field.Type
                        xmlManager.ValNum("fldTypeId") = CType(field, Models.FieldTextBox).FieldTypeId
                        xmlManager.ValStr("value") = CType(field, Models.FieldTextBox).Value
                    End If
                Next
            Next

            Return xmlManager.Source
        End Function

        ''' <summary>
        ''' Pairs the document id with one history entry id; HistoryEntry.GetCompleteHistory is the
        ''' caller.
        ''' </summary>
        Public Shared Function ShowCompleteHistory(docId As Long, historyId As Long) As String
            Dim xmlManager As New Common.Data.XML.Manager

            xmlManager.AddTable("info")
            xmlManager.AddNew()

            xmlManager.ValNum("action") = ServerAction.GetHistoryAction

            xmlManager.ValNum("docid") = docId
            xmlManager.ValNum("hisId") = historyId

            Return xmlManager.Source
        End Function

        ''' <summary>
        ''' The numeric value, not the name, is what goes into the action column, so renumbering a
        ''' member changes every request that uses it.
        ''' </summary>
        Private Enum ServerAction As Integer
            GetOverviewAction = 1
            CreateNewFormularAction = 2
            DeleteAction = 3
            GetWholeFormularAction = 4
            GetFieldTemplatesAction = 5
            CreateNewCategoryAction = 6
            CreateNewFieldAction = 7
            CreateNewFlagAction = 8
            AddFieldTemplateToCategoryAction = 9
            RemoveFieldTemplateFromCategoryAction = 10
            CreateNewFieldTypeAction = 11
            SaveCreationAction = 12
            GetEvaluationAction = 13
            SaveValuesAction = 14
            GetHistoryAction = 16
            SaveTemporaryAction = 17
        End Enum

    End Class

End Namespace
