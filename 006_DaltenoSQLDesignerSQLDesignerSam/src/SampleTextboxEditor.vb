Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query

Imports System.ComponentModel

''' <summary>
''' Edits the single condition value at ConditionIndex, with the text box itself acting as the
''' editor.
''' </summary>
Public Class SampleTextboxEditor
    Inherits TextBox
    Implements ICustomEditor

#Region " ICustomEditor Implementation "
#Region " Events "
    ''' <summary>
    ''' Simple custom event to notify the editor class manager that the editing has finished.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event EditFinished(ByVal sender As ICustomEditor) Implements ICustomEditor.EditFinished
    ''' <summary>
    ''' Simple custom event to notify the editor class manager that a custom error message is in order.
    ''' </summary>
    ''' <remarks>
    ''' This is supported by other means in this interface.  However, for advanced controls, this may be
    ''' an optimal choice, especially for complex information or complex controls.
    ''' </remarks>
    Public Event ValidationError(ByVal sender As ICustomEditor, ByVal errorMessage As String) Implements ICustomEditor.ValidationError
#End Region

#Region " Member Variables "
    Private _endEditMode As EndEditModes
    Private _condition As cCondition
    Private _conditionIndex As Integer
    ''' <summary>
    ''' Taken when Condition is assigned. EndEdit validates and saves only when the text differs
    ''' from it, and CancelEdit restores it.
    ''' </summary>
    Private _originalText As String
    ''' <summary>
    ''' Set while a validation error is raised, so a focus loss caused by the error display neither
    ''' ends nor closes the edit.
    ''' </summary>
    Private _preventCloseOnLostFocus As Boolean
    ''' <summary>
    ''' Reentrancy guard: while set, a nested EndEdit returns False at once.
    ''' </summary>
    Private _editorFinished As Boolean
#End Region


    Public Sub New()
        Me.Multiline = True
        Me.Height = 50
        Me.Width = 200
        Me.BackColor = Color.Aqua
    End Sub

    Public Property Condition() As cCondition Implements ICustomEditor.Condition
        Get
            Return _condition
        End Get
        Set(ByVal Value As cCondition)
            ' Set ConditionIndex first, because the value is read at the current index. A Nothing
            ' condition makes the next line throw.
            _condition = Value
            MyBase.Text = _condition.ConditionValue(_conditionIndex)
            _originalText = MyBase.Text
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

    Public Property EndEditMode() As EndEditModes Implements ICustomEditor.EndEditMode
        Get
            Return _endEditMode
        End Get
        Set(ByVal Value As EndEditModes)
            _endEditMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when EditFinished is raised. If closing is suppressed, it falls through
    ''' and returns False.
    ''' </summary>
    Public Function EndEdit() As Boolean Implements ICustomEditor.EndEdit
        If _editorFinished = False Then
            If _originalText <> MyBase.Text Then
                Dim validateResult As ValidationResult

                ' Set before validating, so focus changes during Validate cannot re-enter.
                _editorFinished = True
                validateResult = Dalteno.SQLDesigner.Engine.Common.Validate(_condition, MyBase.Text)
                If validateResult.Passed = True Then
                    If Not validateResult.NewValue Is Nothing Then
                        ' A validator may return a normalised value, which replaces the typed text
                        ' before it is saved.
                        MyBase.Text = validateResult.NewValue
                    End If
                    _condition.ConditionValue(_conditionIndex) = MyBase.Text
                Else
                    RaiseEvent ValidationError(Me, validateResult.ErrorMessage)
                    ' Cleared so the user can correct the text and try again.
                    _editorFinished = False
                    MyBase.Focus()
                    Return False
                End If
            End If
            'All OK, destroy the editor
            If Me._preventCloseOnLostFocus = False Then
                RaiseEvent EditFinished(Me)
                _editorFinished = False
                Return True
            End If
        Else
            Return False
        End If
    End Function

    Public Sub CancelEdit() Implements ICustomEditor.CancelEdit
        ' Blocks a nested EndEdit while EditFinished is being handled.
        _editorFinished = True
        Me.Text = _originalText
        RaiseEvent EditFinished(Me)
        _editorFinished = False
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Select Case e.KeyChar
            Case System.Convert.ToChar(Keys.Return)
                Me.EndEdit()
                e.Handled = True
            Case System.Convert.ToChar(Keys.Escape)
                Me.CancelEdit()
                e.Handled = True
            Case "-"
                ' Uh oh... minus button pressed
                ' Handle this as you see fit. For this sample app, throw a simple
                ' custom validation error, using the built-in support for
                ' throwing such an error.
                _preventCloseOnLostFocus = True
                RaiseEvent ValidationError(Me, "The '-' character is not allowed in this field")
                _preventCloseOnLostFocus = False
                e.Handled = True
        End Select
        ' The base still raises KeyPress for subscribers; Handled, set above, stops the character
        ' from being inserted.
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        ' If editor is set to lose focus, close it.
        If Me._preventCloseOnLostFocus = False Then
            If Me._endEditMode = EndEditModes.OnLostFocus Then
                Me.EndEdit()
            End If
        End If
        MyBase.OnLostFocus(e)
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        ' A failed EndEdit cancels validation, which keeps focus in this editor.
        If Me._endEditMode = EndEditModes.OnValidating Then
            If Me.EndEdit() = False Then
                e.Cancel = True
            End If
        End If
        MyBase.OnValidating(e)
    End Sub

#End Region

End Class
