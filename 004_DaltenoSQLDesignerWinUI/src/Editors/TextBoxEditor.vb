' Text box that edits one value of a query condition in place and reports back through the
' ICustomEditor events. Setting Condition loads the value at ConditionIndex and keeps it as the
' original text, so ConditionIndex has to be set first. Enter commits through EndEdit and Escape
' reverts through CancelEdit. Depending on EndEditMode, losing focus or validating also commits. A
' changed value is validated and written back into the condition, and both paths end by raising
' EditFinished under a flag that blocks re-entry.
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query
Imports System.ComponentModel

Namespace Editors
    <ToolboxItem(False)>
    Public Class TextBoxEditor
        Inherits TextBox
        Implements ICustomEditor

        Public Sub New()
            MyBase.New()
        End Sub

        Public Event EditFinished(sender As ICustomEditor) Implements ICustomEditor.EditFinished
        Public Event ValidationError(sender As ICustomEditor, Message As String) Implements ICustomEditor.ValidationError
        Private _endEditMode As EndEditModes
        Private _condition As cCondition
        Private _conditionindex As Integer
        Private _originalText As String
        Private _editorFinished As Boolean

#Region "Properties"

        Property Condition As cCondition Implements ICustomEditor.Condition
            Get
                Return _condition
            End Get
            Set(ByVal Value As cCondition)

                ' Reads with the current index, so an index assigned afterwards does not reload
                ' the text; with the default of 0 the first value is shown.
                Text = Value.ConditionValue(_conditionindex)
                _condition = Value
                ' Kept for the change check in EndEdit and for restoring the text on cancel.
                _originalText = Text
            End Set
        End Property

        Property ConditionIndex As Integer Implements ICustomEditor.ConditionIndex
            Get
                Return _conditionindex
            End Get
            Set(ByVal Value As Integer)
                _conditionindex = Value
            End Set
        End Property

#End Region

#Region "Editor code"

        Private Sub KeyPressHandler(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
            Select Case e.KeyChar
                Case ChrW(ConsoleKey.Enter)
                    EndEdit()
                    ' Marked handled so the Enter or Escape character does not reach the text box.
                    e.Handled = True
                Case ChrW(ConsoleKey.Escape)
                    CancelEdit()
                    e.Handled = True
            End Select
        End Sub

        Property EndEditMode As EndEditModes Implements ICustomEditor.EndEditMode
            Get
                Return _endEditMode
            End Get
            Set(ByVal value As EndEditModes)
                _endEditMode = value
            End Set
        End Property

        Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
            If _endEditMode = EndEditModes.OnLostFocus Then EndEdit()
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
            If _endEditMode = EndEditModes.OnValidating Then
                ' A failed commit cancels validation, which keeps focus in the editor.
                If EndEdit() = False Then e.Cancel = True
            End If
        End Sub


        Public Function EndEdit() As Boolean Implements ICustomEditor.EndEdit

            'the change caused a DevEx error in DevEx2010, if 2 of these editors were open (without editing, they shouldn't have been open, and there was only one failed validation)
            'this caused a nasty recursive loop in RaiseEvent EditFinished, and would cause a lot of validation popups etc.
            If _editorFinished = False Then
                ' Set before any event is raised, so a handler that calls EndEdit again gets False
                ' instead of recursing.
                _editorFinished = True
                ' Unchanged text skips validation and the write-back but still raises
                ' EditFinished; for example, original "10" and current "10" returns True at once.
                If _originalText <> Text Then
                    Dim vr As ValidationResult = Validate(_condition, Text)
                    If vr.Passed Then
                        If Not vr.NewValue Is Nothing Then
                            ' Validation may supply a replacement value, and that replacement is
                            ' what gets stored.
                            Text = vr.NewValue
                        End If
                        'value is set within the condition because you can have several values for 1 condition
                        _condition.ConditionValue(_conditionindex) = Me.Text
                    Else
                        RaiseEvent ValidationError(DirectCast(Me, TextBoxEditor), vr.ErrorMessage)
                        ' Cleared so the user can retry, and Focus puts them back in the box.
                        _editorFinished = False
                        Focus()
                        Return False
                    End If
                End If
                RaiseEvent EditFinished(DirectCast(Me, TextBoxEditor))
                _editorFinished = False
                Return True
            End If
            Return False
        End Function
        Public Sub CancelEdit() Implements ICustomEditor.CancelEdit 'we've got original text stored, so no extra code needed to reset value
            If Not _editorFinished Then
                _editorFinished = True
                ' Only the displayed text is restored; the condition needs no reset because it is
                ' written only in EndEdit.
                Text = _originalText
                RaiseEvent EditFinished(DirectCast(Me, TextBoxEditor))
                _editorFinished = False
            End If
        End Sub
#End Region


    End Class
End Namespace
