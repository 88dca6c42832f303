' Picks and builds the editor control for one condition value. GetEditor chooses a type from four
' things: single or list mode; whether the field's values are user supplied or come from an option
' list; the field's editor type; and, under AutoSelect, its data type. Each built-in choice goes
' through ChooseType, so the query's RaiseValueEditorActivating can substitute another type, while
' custom editors come from ObtainCustomEditor. CreateEditor then instantiates the type, docks it
' left and, for editors that take a data source, binds the query-result, data-table or static
' option list. Failures show an error box and yield Nothing.
Namespace Editors
    Public Class Helpers
        ''' <summary>
        ''' Returns Nothing, after showing a message, when no editor type could be chosen.
        ''' alternateEditor picks the date-and-time editors where the date editors would be chosen,
        ''' so that a time part is not dropped.
        ''' </summary>
        Public Shared Function GetEditor(ByVal Cond As Dalteno.SQLDesigner.Engine.Query.cCondition, ByVal ListMode As Boolean, Optional ByVal alternateEditor As Boolean = False) As Control
            ' Stays Nothing when no case below matches, for example AutoSelect on a boolean field
            ' in list mode; CreateEditor then reports that no editor exists.
            Dim myType As Type = Nothing
            Dim myValueEditorType As Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes
            'Deal with override
            myValueEditorType = Cond.ComparisonField.ValueEditorData.ValueEditorType
            ' A CustomEdit field with no ListControl name (list mode) or SingleControl name
            ' (single mode) falls back to AutoSelect, so a built-in editor is used instead.
            If myValueEditorType = Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.CustomEdit Then
                If ListMode Then
                    If Cond.ComparisonField.ValueEditorData.PropElement(Dalteno.SQLDesigner.Engine.Schema.cValueEditorData.PropElementType.FieldProp, "ListControl").PropValue = "" Then
                        myValueEditorType = Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.AutoSelect
                    End If
                Else
                    If Cond.ComparisonField.ValueEditorData.PropElement(Dalteno.SQLDesigner.Engine.Schema.cValueEditorData.PropElementType.FieldProp, "SingleControl").PropValue = "" Then
                        myValueEditorType = Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.AutoSelect
                    End If
                End If
            End If
            ' In single mode, user-supplied values get an editor typed to the field, while any
            ' option-list value data gets SingleSelectList.
            If Not ListMode Then
                'Select the edit control
                If Cond.ComparisonField.ValueData.ValueDataType = Dalteno.SQLDesigner.Engine.Common.ValueDataTypes.UserSupplied Then
                    Select Case myValueEditorType
                        Case Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.AutoSelect
                            Select Case Cond.ComparisonField.FieldDataType
                                Case Dalteno.SQLDesigner.Engine.Common.fieldDataTypes.booleanType
                                    myType = Helpers.ChooseType(Cond, False, GetType(Editors.BooleanEditor))
                                Case Dalteno.SQLDesigner.Engine.Common.fieldDataTypes.DateType
                                    ' Example: a DateType field with alternateEditor True gets
                                    ' DateTimeEditor (output yyyy-MM-dd HH:mm:ss) instead of
                                    ' DateEditor (output yyyy-MM-dd).
                                    myType = Helpers.ChooseType(Cond, False, If(alternateEditor, GetType(Editors.DateTimeEditor), GetType(Editors.DateEditor)))
                                Case Dalteno.SQLDesigner.Engine.Common.fieldDataTypes.StringType, Dalteno.SQLDesigner.Engine.Common.fieldDataTypes.integerType, Dalteno.SQLDesigner.Engine.Common.fieldDataTypes.DecimalType
                                    ' HasMask decides between a masked box and a plain text box
                                    ' for strings and numbers alike.
                                    If Cond.ComparisonField.ValueEditorData.HasMask Then
                                        myType = Helpers.ChooseType(Cond, False, GetType(Editors.MaskedTextEdit))
                                    Else
                                        myType = Helpers.ChooseType(Cond, False, GetType(Editors.TextBoxEditor))
                                    End If
                                ' Any other field data type leaves myType Nothing.
                                Case Else
                            End Select
                        Case Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.DateEdit
                            myType = Helpers.ChooseType(Cond, False, If(alternateEditor, GetType(Editors.DateTimeEditor), GetType(Editors.DateEditor)))
                        Case Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.DateTimeEdit
                            myType = Helpers.ChooseType(Cond, False, GetType(Editors.DateTimeEditor))
                        Case Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.TimeEdit
                            myType = Helpers.ChooseType(Cond, False, GetType(Editors.TimeEditor))
                        Case Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.PlainText
                            If Cond.ComparisonField.ValueEditorData.HasMask Then
                                myType = Helpers.ChooseType(Cond, False, GetType(Editors.MaskedTextEdit))
                            Else
                                myType = Helpers.ChooseType(Cond, False, GetType(Editors.TextBoxEditor))
                            End If
                        Case Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.CustomEdit
                            ' Custom editors bypass ChooseType, so RaiseValueEditorActivating is
                            ' not raised for them; if the query returns Nothing, the no-editor
                            ' message follows.
                            myType = Cond.Parent.Query.ObtainCustomEditor(Cond, False)
                    End Select
                Else
                    myType = Helpers.ChooseType(Cond, False, GetType(Editors.SingleSelectList))
                End If
            Else
                'List mode
                If Cond.ComparisonField.ValueData.ValueDataType = Dalteno.SQLDesigner.Engine.Common.ValueDataTypes.UserSupplied Then
                    'Select the edit control
                    Select Case myValueEditorType
                        Case Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.AutoSelect
                            Select Case Cond.ComparisonField.FieldDataType
                                Case Dalteno.SQLDesigner.Engine.Common.fieldDataTypes.DateType
                                    ' List mode mirrors the single-mode choice, with list editors
                                    ' in place of the single-value pickers.
                                    myType = Helpers.ChooseType(Cond, True, If(alternateEditor, GetType(Editors.DateTimeListEditor), GetType(Editors.DateListEditor)))
                                Case Dalteno.SQLDesigner.Engine.Common.fieldDataTypes.StringType, Dalteno.SQLDesigner.Engine.Common.fieldDataTypes.integerType, Dalteno.SQLDesigner.Engine.Common.fieldDataTypes.DecimalType
                                    If Cond.ComparisonField.ValueEditorData.HasMask Then
                                        myType = Helpers.ChooseType(Cond, True, GetType(Editors.UserEnteredList))
                                    Else
                                        myType = Helpers.ChooseType(Cond, True, GetType(Editors.UserEnteredList))
                                    End If
                                Case Dalteno.SQLDesigner.Engine.Common.fieldDataTypes.booleanType
                            End Select
                        Case Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.DateEdit
                            myType = Helpers.ChooseType(Cond, True, If(alternateEditor, GetType(Editors.DateTimeListEditor), GetType(Editors.DateListEditor)))
                        Case Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.DateTimeEdit
                            myType = Helpers.ChooseType(Cond, True, GetType(Editors.DateTimeListEditor))
                        Case Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.TimeEdit
                            myType = Helpers.ChooseType(Cond, True, GetType(Editors.TimeListEditor))
                        Case Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.PlainText
                            If Cond.ComparisonField.ValueEditorData.HasMask Then
                                myType = Helpers.ChooseType(Cond, True, GetType(Editors.UserEnteredList))
                            Else
                                myType = Helpers.ChooseType(Cond, True, GetType(Editors.UserEnteredList))
                            End If
                        Case Dalteno.SQLDesigner.Engine.Common.ValueEditorTypes.CustomEdit
                            'Custom Edit list (if not null)
                            myType = Cond.Parent.Query.ObtainCustomEditor(Cond, True)
                    End Select
                Else
                    'Value Data List
                    myType = Helpers.ChooseType(Cond, True, GetType(Editors.MultiSelectListEditor))
                End If
            End If
            ' A Nothing type is passed on too; CreateEditor shows the message and returns Nothing.
            Return CreateEditor(myType, Cond)
        End Function

        ''' <summary>
        ''' Creates the editor of the given type and binds it to the condition's option list.
        ''' </summary>
        Public Shared Function CreateEditor(ByVal myType As Type, ByVal Cond As Dalteno.SQLDesigner.Engine.Query.cCondition) As Control
            Dim myEditor As Dalteno.SQLDesigner.Engine.Common.ICustomEditor
            Dim myControl As Control = Nothing

            If myType IsNot Nothing Then
                ' The type needs a public parameterless constructor. A type that is not a Control
                ' throws InvalidCastException here instead of reaching the invalid-editor message.
                myControl = CType(Activator.CreateInstance(myType), Control)
                If TypeOf myControl Is Dalteno.SQLDesigner.Engine.Common.ICustomEditor Then
                    myEditor = CType(myControl, Dalteno.SQLDesigner.Engine.Common.ICustomEditor)
                    myControl.Dock = DockStyle.Left
                    ' Only editors exposing a data source are bound; any other editor is returned
                    ' unbound.
                    If TypeOf myEditor Is Dalteno.SQLDesigner.Engine.Common.ICustomEditorHasDataSource Then
                        Select Case Cond.ComparisonField.ValueData.ValueDataType
                            Case Dalteno.SQLDesigner.Engine.Common.ValueDataTypes.QueryResultList, Dalteno.SQLDesigner.Engine.Common.ValueDataTypes.DataTableList
                                ' For query results and data tables, the query supplies both the
                                ' list and the ValueData whose display and ID column names are
                                ' bound.
                                Dim e As Dalteno.SQLDesigner.Engine.Common.QueryNeedsOptionListEventArgs = Cond.Parent.Query.ObtainOptionsList(Cond)
                                With CType(myEditor, Dalteno.SQLDesigner.Engine.Common.ICustomEditorHasDataSource)
                                    .DataSource = e.OptionsList
                                    .DisplayMember = e.ValueData.ValueDataValueDisp
                                    .ValueMember = e.ValueData.ValueDataValueID
                                End With
                            Case Dalteno.SQLDesigner.Engine.Common.ValueDataTypes.StaticOptionList
                                With CType(myEditor, Dalteno.SQLDesigner.Engine.Common.ICustomEditorHasDataSource)
                                    ' Static options come straight from the field's own ValueData,
                                    ' with no call to the query.
                                    .DataSource = Cond.ComparisonField.ValueData.StaticOptionView()
                                    .DisplayMember = Cond.ComparisonField.ValueData.ValueDataValueDisp
                                    .ValueMember = Cond.ComparisonField.ValueData.ValueDataValueID
                                End With
                            Case Dalteno.SQLDesigner.Engine.Common.ValueDataTypes.UserSupplied
                                'no op
                        End Select
                    End If
                Else
                    MessageBox.Show("The specified editor is invalid.", "SQLDesigner", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' The instance is disposed because it will not be returned.
                    myControl.Dispose()
                    myControl = Nothing
                End If
            Else
                MessageBox.Show("There was no specified editor for this field/comparison type.", "SQLDesigner", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return myControl
        End Function

        ''' <summary>
        ''' Lets a RaiseValueEditorActivating handler on the query name a replacement type, and
        ''' keeps DefaultType when the answer is Nothing. Example: a handler returning Nothing for a
        ''' DateType field leaves DateEditor in place.
        ''' </summary>
        Public Shared Function ChooseType(ByVal condition As Dalteno.SQLDesigner.Engine.Query.cCondition, ByVal ListMode As Boolean, ByVal DefaultType As Type) As Type
            Dim chosenType As Type
            chosenType = condition.Parent.Query.RaiseValueEditorActivating(condition, ListMode, DefaultType)
            If chosenType Is Nothing Then
                chosenType = DefaultType
            End If
            Return chosenType
        End Function

    End Class
End Namespace
