' Turns a text box into an in-place editor for one value of a condition. The host sets
' ConditionIndex, then Condition, which loads that value into the box and keeps it as the original
' text. EndEdit validates changed text, may replace it with the validator's corrected value, and
' stores it in the condition. On failure it raises ValidationError and puts focus back in the box.
' CancelEdit restores the original text, and both paths raise EditFinished.
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query

Namespace Editors
<System.ComponentModel.ToolboxItem(False)> _
Public Class TextBoxEditor
    Inherits System.Windows.Forms.TextBox
    Implements ICustomEditor

    Public Event EditFinished(ByVal sender As ICustomEditor) Implements ICustomEditor.EditFinished
    Public Event ValidationError(ByVal sender As ICustomEditor, ByVal Message As String) Implements ICustomEditor.ValidationError

    Private _endEditMode As EndEditModes
    Private _condition As cCondition
    Private _conditionindex As Integer

    Private _originalText As String
    ''' <summary>
    ''' True only while EndEdit or CancelEdit is raising its events. Calls made during that time do
    ''' nothing, and EndEdit then returns False.
    ''' </summary>
    Private _editorFinished As Boolean

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property Condition() As cCondition Implements ICustomEditor.Condition
        Get
            Return _condition
        End Get
        Set(ByVal Value As cCondition)
            ' The value comes from the slot named by _conditionindex, so ConditionIndex has to be
            ' set first.
            MyBase.Text = Value.ConditionValue(_conditionindex)
            _condition = Value
            _originalText = Me.Text
        End Set
    End Property

    Public Property ConditionIndex() As Integer Implements ICustomEditor.ConditionIndex
        Get
            Return Me._conditionindex
        End Get
        Set(ByVal Value As Integer)
            Me._conditionindex = Value
        End Set
    End Property

    Private Sub KeyPressHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Select Case e.KeyChar
            Case vbCr
                'Player pressed Enter - finish the edit
                EndEdit()
                e.Handled = True
            Case Chr(27)
                'Player pressed ESC - cancel the edit
                CancelEdit()
                e.Handled = True
        End Select
    End Sub

    Public Property EndEditMode() As EndEditModes Implements ICustomEditor.EndEditMode
        Get
            Return Me._endEditMode
        End Get
        Set(ByVal Value As EndEditModes)
            Me._endEditMode = Value
        End Set
    End Property


    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        If Me._endEditMode = EndEditModes.OnLostFocus Then
            EndEdit()
        End If
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        If Me._endEditMode = EndEditModes.OnValidating Then
            If Not Me.EndEdit Then
                e.Cancel = True
            End If
        End If
    End Sub

    Public Function EndEdit() As Boolean Implements ICustomEditor.EndEdit
        If Me._editorFinished = False Then
            Me._editorFinished = True

            'Validation
            If Me._originalText <> Me.Text Then
                Dim vr As ValidationResult = Dalteno.SQLDesigner.Engine.Common.Validate(Me._condition, Me.Text)
                If vr.Passed Then
                    ' A non-Nothing NewValue replaces what was typed before it is stored, so the
                    ' condition and the box hold the same corrected text.
                    If vr.NewValue IsNot Nothing Then
                        Me.Text = vr.NewValue
                    End If
                    Me._condition.ConditionValue(Me._conditionindex) = Me.Text
                Else
                    'raise an event to inform the parent of the validation failure
                    RaiseEvent ValidationError(Me, vr.ErrorMessage)
                    Me._editorFinished = False
                    ' Refocusing keeps the user in the box to fix the entry. Together with
                    ' OnValidating's cancel, this stops the user from leaving with an invalid
                    ' value.
                    Me.Focus()
                    Exit Function
                End If
            End If

            'End of validation - raise an event to inform the parent
            'that the editor has finished
            RaiseEvent EditFinished(Me)
            Me._editorFinished = False
            Return True
        End If
    End Function

    Public Sub CancelEdit() Implements ICustomEditor.CancelEdit
        If Me._editorFinished = False Then
            Me._editorFinished = True

            ' Only the box is reverted; the condition still holds whatever was last committed.
            Me.Text = Me._originalText

            'End of validation - raise an event to inform the parent
            'that the editor has finished
            RaiseEvent EditFinished(Me)
            Me._editorFinished = False
        End If
    End Sub

End Class
End Namespace
