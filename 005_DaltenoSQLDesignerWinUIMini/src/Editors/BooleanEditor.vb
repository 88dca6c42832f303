' Drop-down editor for a boolean condition value. It offers a blank entry plus the database's true
' and false formats, captioned with the field's TrueDisp/FalseDisp properties, or with
' "True"/"False" when those are empty. Assigning Condition builds the list and preselects the
' stored value, which it remembers as the original. EndEdit writes the chosen format and caption
' back to the condition only when the pick differs from that original, and CancelEdit restores the
' original. Enter and Escape, and lost focus or validation depending on EndEditMode, drive these
' two calls. Both raise EditFinished behind a flag that turns nested calls into no-ops.
Imports System.ComponentModel

Namespace Editors
    <ToolboxItem(False)> Public Class BooleanEditor
        Inherits System.Windows.Forms.ComboBox
        Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditor


        Public Event EditFinished(ByVal sender As Dalteno.SQLDesigner.Engine.Common.ICustomEditor) Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditor.EditFinished
        Public Event ValidationError(ByVal sender As Dalteno.SQLDesigner.Engine.Common.ICustomEditor, ByVal Message As String) Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditor.ValidationError

        ''' <summary>
        ''' Only the OnLostFocus and OnValidating modes are acted on in this class; Enter and Escape
        ''' end or cancel the edit whatever the mode.
        ''' </summary>
        Private _endEditMode As Dalteno.SQLDesigner.Engine.Common.EndEditModes
        Private _conditionIndex As Integer
        Private _condition As Dalteno.SQLDesigner.Engine.Query.cCondition
        ''' <summary>
        ''' Stays True while EndEdit or CancelEdit runs, so a nested call made from an EditFinished
        ''' handler does nothing.
        ''' </summary>
        Private _editorFinished As Boolean
        ''' <summary>
        ''' Value selected when Condition was assigned. It stays Nothing when the stored value could
        ''' not be read as a Boolean, and EndEdit then always writes.
        ''' </summary>
        Private _originalValue As String
        ''' <summary>
        ''' _True and _False are the database formats stored in the condition; _TrueDisp and
        ''' _FalseDisp are the captions shown in the list and handed to EditorDisplayText.
        ''' </summary>
        Private _True As String
        Private _TrueDisp As String
        Private _False As String
        Private _FalseDisp As String

        Public Sub New()
            MyBase.New()
            ' With a fixed list the user can only pick one of the three entries, never type free
            ' text.
            DropDownStyle = ComboBoxStyle.DropDownList
        End Sub

        Public Property Condition() As Dalteno.SQLDesigner.Engine.Query.cCondition Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditor.Condition
            Get
                Return _condition
            End Get
            Set(ByVal Value As Dalteno.SQLDesigner.Engine.Query.cCondition)
                ' The setter reads the value at _conditionIndex, so ConditionIndex has to be
                ' assigned before Condition.
                Dim success As Boolean
                Dim returnValue As Boolean
                _condition = Value
                _TrueDisp = _condition.ComparisonField.ValueEditorData.PropElement(Dalteno.SQLDesigner.Engine.Schema.cValueEditorData.PropElementType.FieldProp, "TrueDisp").PropValue
                _FalseDisp = _condition.ComparisonField.ValueEditorData.PropElement(Dalteno.SQLDesigner.Engine.Schema.cValueEditorData.PropElementType.FieldProp, "FalseDisp").PropValue
                If _TrueDisp Is Nothing OrElse _TrueDisp.Length = 0 Then
                    _TrueDisp = "True"
                End If
                If _FalseDisp Is Nothing OrElse _FalseDisp.Length = 0 Then
                    _FalseDisp = "False"
                End If
                Try
                    ' CBool accepts text such as "True" or numeric text. Text it cannot convert
                    ' throws, and then nothing is preselected and _originalValue stays unset.
                    returnValue = CBool(_condition.ConditionValue(_conditionIndex))
                    success = True
                Catch
                    success = False
                End Try
                _True = Dalteno.SQLDesigner.Engine.Schema.cSchema.DatabaseBooleanTrueFormat
                _False = Dalteno.SQLDesigner.Engine.Schema.cSchema.DatabaseBooleanFalseFormat

                ' Three entries: index 0 is a blank item whose empty value lets the user clear the
                ' value, then the true entry, then the false entry.
                Dim myList(2) As CommonUI.ListBoxMember
                myList(2) = New CommonUI.ListBoxMember(_False, _FalseDisp)
                myList(1) = New CommonUI.ListBoxMember(_True, _TrueDisp)
                myList(0) = New CommonUI.ListBoxMember("", "")
                Me.DataSource = myList
                Me.DisplayMember = "DisplayMember"
                Me.ValueMember = "ValueMember"
                If success Then
                    ' Example: a stored "True" gives returnValue True, so the entry holding _True
                    ' is selected and its value becomes _originalValue.
                    If returnValue Then SelectedValue = _True Else SelectedValue = _False
                    If SelectedValue IsNot Nothing Then
                        _originalValue = SelectedValue.ToString
                    End If
                End If
            End Set
        End Property

        Public Property ConditionIndex() As Integer Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditor.ConditionIndex
            Get
                Return _conditionIndex
            End Get
            Set(ByVal Value As Integer)
                _conditionIndex = Value
            End Set
        End Property

        Private Sub KeyPressHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
            ' Setting Handled keeps the combo box from also processing the Enter or Escape key
            ' after the edit has been ended or cancelled.
            Select Case e.KeyChar
                Case Microsoft.VisualBasic.ChrW(Keys.Enter)
                    EndEdit()
                    e.Handled = True
                Case Microsoft.VisualBasic.ChrW(Keys.Escape)
                    CancelEdit()
                    e.Handled = True
            End Select
        End Sub

        Public Property EndEditMode() As Dalteno.SQLDesigner.Engine.Common.EndEditModes Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditor.EndEditMode
            Get
                Return _endEditMode
            End Get
            Set(ByVal Value As Dalteno.SQLDesigner.Engine.Common.EndEditModes)
                _endEditMode = Value
            End Set
        End Property

        Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
            ' The ContainsFocus test skips ending the edit while focus is still inside this
            ' control.
            If Not ContainsFocus AndAlso _endEditMode = Dalteno.SQLDesigner.Engine.Common.EndEditModes.OnLostFocus Then
                EndEdit()
            End If
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
            ' Cancelling keeps focus here when EndEdit returns False, which only happens for a
            ' nested call during EditFinished.
            If _endEditMode = Dalteno.SQLDesigner.Engine.Common.EndEditModes.OnValidating AndAlso Not EndEdit() Then
                e.Cancel = True
            End If
        End Sub

        Public Function EndEdit() As Boolean Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditor.EndEdit
            If Not _editorFinished Then
                _editorFinished = True
                If SelectedValue IsNot Nothing Then
                    ' Writes back only when there was no original or the selection changed; an
                    ' unchanged pick still raises EditFinished below.
                    If _originalValue Is Nothing OrElse _originalValue.Length = 0 OrElse Not _originalValue = SelectedValue.ToString Then
                        ' The Text comparisons also match on the shown caption, which with the
                        ' default captions is "True" or "False".
                        If SelectedValue.ToString = _True OrElse Boolean.TrueString = MyBase.Text Then
                            _condition.ConditionValue(_conditionIndex) = _True
                            _condition.EditorDisplayText() = New String() {_TrueDisp}
                        ElseIf SelectedValue.ToString = _False OrElse Boolean.FalseString = MyBase.Text Then
                            _condition.ConditionValue(_conditionIndex) = _False
                            _condition.EditorDisplayText() = New String() {_FalseDisp}
                        Else
                            ' Reached for the blank entry, which clears both the stored value and
                            ' its display text.
                            _condition.ConditionValue(_conditionIndex) = ""
                            _condition.EditorDisplayText() = Nothing
                        End If
                    End If
                End If
                RaiseEvent EditFinished(Me)
                _editorFinished = False
                Return True
            End If

        End Function
        Public Sub CancelEdit() Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditor.CancelEdit
            If Not _editorFinished Then
                _editorFinished = True
                ' Falls back to the blank entry when no original value was captured.
                SelectedValue = If(_originalValue, "")
                RaiseEvent EditFinished(Me)
                _editorFinished = False
            End If
        End Sub
    End Class
End Namespace
