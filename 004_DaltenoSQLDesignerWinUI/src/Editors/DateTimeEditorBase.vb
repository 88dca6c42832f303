' Date picker that edits one entry of a condition's value list, chosen by ConditionIndex.
' Assigning Condition parses that entry into the picker and keeps a snapshot of it. EndEdit
' validates a changed date, writes it back as text in OutputFormat and raises EditFinished, while
' CancelEdit restores the snapshot. Enter, Esc, focus loss or validation, chosen by EndEditMode,
' trigger these calls. A flag and the dropdown state stop them from running while one is already
' running or the calendar is open.
Imports System.ComponentModel
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query

Namespace Editors

    <ToolboxItem(False)> _
    Public Class DateTimeEditorBase
        Inherits DateTimePicker
        Implements ICustomEditor

        Public Event EditFinished(ByVal sender As ICustomEditor) Implements ICustomEditor.EditFinished
        Public Event ValidationError(ByVal sender As ICustomEditor, ByVal message As String) Implements ICustomEditor.ValidationError

        Private _endEditMode As EndEditModes
        Private _conditionIndex As Integer
        Private _condition As cCondition
        ''' <summary>
        ''' Snapshot taken when Condition is assigned; EndEdit compares against it and CancelEdit
        ''' restores it.
        ''' </summary>
        Private _originalValue As Date
        Private _editorFinished As Boolean 'used to avoid a validation error that could prevent editor from disposing
        Private _dropdownOpen As Boolean
        ''' <summary>
        ''' Format string that turns the picked date into the text stored in the condition, while
        ''' the display follows the picker's own Format; if left Nothing, ToString falls back to the
        ''' general date format.
        ''' </summary>
        Private _outputFormat As String 'Specific for the Output Format style

        Public Sub New()
            MyBase.new()
            MyBase.Format = DateTimePickerFormat.Short
            Using g As System.Drawing.Graphics = CreateGraphics()
                Width = CInt(g.MeasureString(Text, Font).Width) + 40 '+40 to accommodate the dropdown button
            End Using
        End Sub

#Region " Properties "
        Protected Property OutputFormat() As String
            Get
                Return _outputFormat
            End Get
            Set(ByVal Value As String)
                _outputFormat = Value
            End Set
        End Property

#End Region

#Region " ICustomEditor Implementation "
        Public Property Condition() As cCondition Implements ICustomEditor.Condition
            Get
                Return _condition
            End Get
            Set(ByVal Value As cCondition)
                _condition = Value
                ' ConditionIndex and OutputFormat must be set before this, since both are read
                ' here; an empty or unparsable entry falls back to today at midnight, and that
                ' text is written back at once, so the condition changes even if the edit is later
                ' cancelled.
                If Len(_condition.ConditionValue(_conditionIndex)) > 0 Then
                    Try
                        Me.Value = DateTime.Parse(_condition.ConditionValue(_conditionIndex))
                    Catch
                        Me.Value = Now.Date
                        _condition.ConditionValue(_conditionIndex) = Me.Value.ToString(_outputFormat)
                    End Try
                Else
                    Me.Value = Now.Date
                    _condition.ConditionValue(_conditionIndex) = Me.Value.ToString(_outputFormat)
                End If
                _originalValue = Me.Value
            End Set
        End Property

        Public Property ConditionIndex() As Integer Implements ICustomEditor.ConditionIndex
            Get
                Return _conditionIndex
            End Get
            Set(ByVal Value As Integer)
                _conditionIndex = Value
            End Set
        End Property

        Private Sub KeyPressHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
            Select Case e.KeyChar
                Case Chr(13) 'Enter
                    Me.EndEdit()
                    e.Handled = True
                Case Chr(27) 'Esc
                    Me.CancelEdit()
                    e.Handled = True
            End Select
        End Sub

        Public Property EndEditMode() As EndEditModes Implements ICustomEditor.EndEditMode
            Get
                Return _endEditMode
            End Get
            Set(ByVal Value As EndEditModes)
                _endEditMode = Value
            End Set
        End Property

        Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
            MyBase.OnLostFocus(e)
            If _endEditMode = EndEditModes.OnLostFocus Then Me.EndEdit()
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
            If _endEditMode = EndEditModes.OnValidating Then
                If Not Me.EndEdit() Then e.Cancel = True
            End If
        End Sub

        Public Function EndEdit() As Boolean Implements ICustomEditor.EndEdit
            ' Returns False here, so in OnValidating mode focus cannot leave while the calendar is
            ' open or while another EndEdit or CancelEdit is still running, for example one set
            ' off by a focus change from an EditFinished handler.
            If _editorFinished OrElse _dropdownOpen Then Exit Function 'Avoids some race conditions that are causing problems
            _editorFinished = True

            ' An unchanged date skips validation and leaves the condition untouched but still
            ' raises EditFinished; the text checked is the same OutputFormat text that gets
            ' stored.
            If _originalValue <> Me.Value Then
                Dim vr As ValidationResult = Validate(_condition, Me.Value.ToString(_outputFormat))
                If Not vr.Passed Then
                    RaiseEvent ValidationError(Me, vr.ErrorMessage)
                    ' Cleared before returning False so that a later attempt can run, and focus
                    ' goes back to the picker for correction.
                    _editorFinished = False
                    Me.Focus()
                    Exit Function
                Else
                    _condition.ConditionValue(_conditionIndex) = Me.Value.ToString(_outputFormat)
                End If
            End If

            RaiseEvent EditFinished(Me)
            _editorFinished = False
            Return True
        End Function

        Public Sub CancelEdit() Implements ICustomEditor.CancelEdit
            If _editorFinished Then Exit Sub
            _editorFinished = True
            Me.Value = _originalValue
            RaiseEvent EditFinished(Me)
            _editorFinished = False
        End Sub

        Protected Overrides Sub OnDropDown(ByVal eventargs As EventArgs)
            _dropdownOpen = True
            MyBase.OnDropDown(eventargs)
        End Sub

        Protected Overrides Sub OnCloseUp(ByVal eventargs As EventArgs)
            _dropdownOpen = False
            MyBase.OnCloseUp(eventargs)
        End Sub
#End Region

    End Class

End Namespace
