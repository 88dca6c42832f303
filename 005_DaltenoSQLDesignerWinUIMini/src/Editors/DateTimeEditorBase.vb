' Edits one date inside a query condition with a date picker. Assigning Condition loads the value
' at ConditionIndex into the picker, keeps it as the original, and seeds the condition with the
' current time when the stored text is empty or does not parse. Enter, lost focus or Validating
' (according to EndEditMode) call EndEdit, which validates a changed date and writes it back
' formatted with OutputFormat. Escape calls CancelEdit, which restores the original.
' ConditionIndex and OutputFormat must be set before Condition, since its setter reads both.
Imports System.ComponentModel
Imports Dalteno.SQLDesigner.Engine

Namespace Editors
    <System.ComponentModel.ToolboxItem(False)> Public Class DateTimeEditorBase
        Inherits System.Windows.Forms.DateTimePicker
        Implements Common.ICustomEditor

        Public Event EditFinished(ByVal sender As Common.ICustomEditor) Implements Common.ICustomEditor.EditFinished
        Public Event ValidationError(ByVal rCustomEditor As Common.ICustomEditor, ByVal sMessage As String) Implements Common.ICustomEditor.ValidationError
        Private _endEditMode As Common.EndEditModes
        Private _conditionIndex As Integer
        Private _condition As Query.cCondition
        ''' <summary>
        ''' Date shown when Condition was assigned. EndEdit compares against it to skip validation
        ''' when nothing changed, and CancelEdit restores it.
        ''' </summary>
        Private _originalValue As Date
        ''' <summary>
        ''' Re-entrancy guard, True while EndEdit or CancelEdit raise their events, so a LostFocus
        ''' or Validating triggered by an event handler does not start a second end-edit.
        ''' </summary>
        Private _editorFinished As Boolean
        ''' <summary>
        ''' Set by OnDropDown and cleared by OnCloseUp; while it is True, EndEdit does nothing and
        ''' returns False.
        ''' </summary>
        Private _dropdownOpen As Boolean
        ''' <summary>
        ''' Format string for text written back into the condition; if it is Nothing,
        ''' DateTime.ToString falls back to the general date format.
        ''' </summary>
        Private _outputFormat As String

        Public Sub New()
            MyBase.New()
            ' Set the current system date format
            Me.Format = DateTimePickerFormat.Short
            ' Sizes the control to the measured width of the short-date text plus 40 pixels, using
            ' a Graphics object that Using disposes.
            Using g As System.Drawing.Graphics = Me.CreateGraphics()
                Me.Width = CInt(g.MeasureString(Me.Text, Me.Font).Width) + 40
            End Using
        End Sub

        Protected Property OutputFormat() As String
            Get
                Return _outputFormat
            End Get
            Set(ByVal Value As String)
                _outputFormat = Value
            End Set
        End Property

        Public Property Condition() As Query.cCondition Implements Common.ICustomEditor.Condition
            Get
                Return Me._condition
            End Get
            Set(ByVal Value As Query.cCondition)
                Me._condition = Value
                ' Len treats Nothing as 0, so a missing value and an empty string both take the
                ' Else branch and get the current time.
                If Len(Me._condition.ConditionValue(_conditionIndex)) > 0 Then
                    Try
                        ' DateTime.Parse uses the current culture; any parse failure falls to the
                        ' Catch, which replaces the unreadable text in the condition with the
                        ' current time formatted by OutputFormat.
                        Me.Value = DateTime.Parse(Me._condition.ConditionValue(_conditionIndex))
                    Catch
                        Me.Value = Now
                        Me._condition.ConditionValue(_conditionIndex) = Me.Value.ToString(_outputFormat)
                    End Try
                Else
                    Me.Value = Now
                    Me._condition.ConditionValue(_conditionIndex) = Me.Value.ToString(_outputFormat)
                End If
                ' Captured after any replacement, so an edit that starts from a defaulted value
                ' counts as unchanged until the user picks another date.
                _originalValue = Me.Value
            End Set
        End Property

        Public Property ConditionIndex() As Integer Implements Common.ICustomEditor.ConditionIndex
            Get
                Return Me._conditionIndex
            End Get
            Set(ByVal Value As Integer)
                Me._conditionIndex = Value
            End Set
        End Property

        Private Sub KeyPressHandler(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Me.KeyPress
            Select Case e.KeyChar
                Case ChrW(13)
                    Me.EndEdit()
                    e.Handled = True
                Case ChrW(27)
                    Me.CancelEdit()
                    e.Handled = True
            End Select
        End Sub


        Public Property EndEditMode() As Common.EndEditModes Implements Common.ICustomEditor.EndEditMode
            Get
                Return Me._endEditMode
            End Get
            Set(ByVal Value As Common.EndEditModes)
                Me._endEditMode = Value
            End Set
        End Property

        Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
            If Me._endEditMode = Common.EndEditModes.OnLostFocus Then Me.EndEdit()
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
            If Me._endEditMode = Common.EndEditModes.OnValidating Then
                ' EndEdit returns False when validation fails or the dropdown is open, which
                ' cancels Validating and keeps focus here.
                If Me.EndEdit() = False Then
                    e.Cancel = True
                End If
            End If
        End Sub

        Public Function EndEdit() As Boolean Implements Common.ICustomEditor.EndEdit
            If Me._editorFinished = False Then
                If Me._dropdownOpen = False Then
                    Me._editorFinished = True
                    ' Validation and write-back run only when the picked date differs from the
                    ' original; an unchanged date goes straight to EditFinished.
                    If Me._originalValue <> Me.Value Then
                        Dim reason As Common.ValidationResult = Common.Validate(Me._condition, CType(Me.Value, Date).ToString(_outputFormat))
                        If reason.Passed = True Then
                            Me._condition.ConditionValue(Me._conditionIndex) = CType(Me.Value, Date).ToString(_outputFormat)
                        Else
                            RaiseEvent ValidationError(Me, reason.ErrorMessage)
                            ' On failure the guard is cleared so the user can retry, focus is
                            ' pulled back, and Exit Function returns the default False.
                            Me._editorFinished = False
                            Me.Focus()
                            Exit Function
                        End If
                    End If

                    RaiseEvent EditFinished(Me)
                    ' The guard is cleared only after the EditFinished handlers have run, so any
                    ' end-edit they trigger is ignored.
                    Me._editorFinished = False
                    Return True
                End If
            End If
        End Function

        Public Sub CancelEdit() Implements Common.ICustomEditor.CancelEdit
            If Me._editorFinished = False Then
                Me._editorFinished = True
                ' Only the picker is reset here; the condition is written only by EndEdit and the
                ' Condition setter.
                Me.Value = Me._originalValue
                RaiseEvent EditFinished(Me)
                Me._editorFinished = False
            End If
        End Sub

        Protected Overrides Sub OnDropDown(ByVal eventargs As System.EventArgs)
            ' Marks the calendar as open so EndEdit waits until OnCloseUp clears the flag.
            Me._dropdownOpen = True
            MyBase.OnDropDown(eventargs)
        End Sub

        Protected Overrides Sub OnCloseUp(ByVal eventargs As System.EventArgs)
            Me._dropdownOpen = False
            MyBase.OnCloseUp(eventargs)
        End Sub
    End Class
End Namespace
