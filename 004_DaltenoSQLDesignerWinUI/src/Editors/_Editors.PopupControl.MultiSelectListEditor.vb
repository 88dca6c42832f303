' Wraps a MultiSelectList in a popup editor that edits the values of a query condition through
' ICustomEditor. Setting Condition stores its ConditionValues as the original and loads them into
' Value. EndEdit validates each value with Engine.Common.Validate, writes accepted values and
' display text back to the condition, and raises EditFinished. CancelEdit restores the stored
' values instead. Editing ends on Return or Escape, on lost focus or validation depending on
' EndEditMode, or on requests from the popup.
Imports Dalteno.SQLDesigner.Engine


Namespace Editors
<System.ComponentModel.ToolboxItem(False)> _
Public Class MultiSelectListEditor
    Inherits PopupControl.PopupEditor
    Implements Engine.Common.ICustomEditor
    ''' <summary>
    ''' Set once validation substitutes a new value for any element, so the rewritten array is
    ''' assigned back to Value.
    ''' </summary>
    Private ValuesUpdated As Boolean
    Private _endEditMode As Dalteno.SQLDesigner.Engine.Common.EndEditModes
    Private _condition As Dalteno.SQLDesigner.Engine.Query.cCondition
    Private _conditionIndex As Integer
    ''' <summary>
    ''' Re-entry guard, true only while EndEdit or CancelEdit is running, so that events raised
    ''' during finishing do not start a second finish.
    ''' </summary>
    Private _editorFinished As Boolean
    Private _originalValue() As String
    Private msl As MultiSelectList

    Public Sub New()
        MyBase.New()
        msl = New MultiSelectList
        Me.PopupControl = msl
    End Sub

    Public Property Condition() As Engine.Query.cCondition Implements Engine.Common.ICustomEditor.Condition
        Get
            Return _condition
        End Get
        Set(ByVal Value As Engine.Query.cCondition)
            _condition = Value
            ' Stored before Value is loaded so that CancelEdit can restore exactly what the
            ' condition held.
            _originalValue = _condition.ConditionValues
            Me.Value = _condition.ConditionValues
        End Set
    End Property
    Public Property ConditionIndex() As Integer Implements Engine.Common.ICustomEditor.ConditionIndex
        Get
            Return _conditionIndex
        End Get
        Set(ByVal Value As Integer)
            _conditionIndex = Value
        End Set
    End Property

    Public Event EditFinished As Engine.Common.ICustomEditor.EditFinishedEventHandler Implements Engine.Common.ICustomEditor.EditFinished
    Public Event ValidationError As Engine.Common.ICustomEditor.ValidationErrorEventHandler Implements Engine.Common.ICustomEditor.ValidationError
    Private Sub KeyPressHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Return)
                EndEdit()
                e.Handled = True
            Case Chr(Keys.Escape)
                CancelEdit()
                e.Handled = True
        End Select
    End Sub

    Public Property EndEditMode() As Engine.Common.EndEditModes Implements Engine.Common.ICustomEditor.EndEditMode
        Get
            Return _endEditMode
        End Get
        Set(ByVal Value As Engine.Common.EndEditModes)
            _endEditMode = Value
        End Set
    End Property

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        If _endEditMode = Dalteno.SQLDesigner.Engine.Common.EndEditModes.OnLostFocus Then EndEdit()
    End Sub
    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        If _endEditMode = Dalteno.SQLDesigner.Engine.Common.EndEditModes.OnValidating Then
            If EndEdit() = False Then
                e.Cancel = True
            End If
        End If
    End Sub
    Public Function EndEdit() As Boolean Implements Engine.Common.ICustomEditor.EndEdit
        ' Exit Function returns False, so nothing is committed while the dropdown is open; under
        ' OnValidating this also cancels the focus change.
        If _editorFinished OrElse Me.IsDropDownShown Then Exit Function
        _editorFinished = True
        ' Is compares array references, not contents, so the commit runs whenever Value is a
        ' different array object from the stored one.
        If Not _originalValue Is CType(Value, String()) Then
            If _Validate() Then
                _condition.ConditionValues = Value
                If Not _condition.Parent.Query.QueryIsExecuting Then
                    ' When no query is running, the condition's display collapses to a count:
                    ' three values show "3 Items", and none clears it.
                    If Value Is Nothing OrElse CType(Value, String()).Length = 0 Then
                        _condition.DisplayConditionValues = Nothing
                    Else
                        _condition.DisplayConditionValues = New String() {CType(Value, String()).Length & " Items"}
                    End If
                End If
                _condition.EditorDisplayText = msl.DisplayValueArray
            Else
                ' On a validation failure the guard is cleared and False is returned without
                ' raising EditFinished, so the user stays in the editor.
                _editorFinished = False
                Return False
            End If
        End If
        RaiseEvent EditFinished(Me)
        _editorFinished = False
        Return True
    End Function
    Public Sub CancelEdit() Implements Engine.Common.ICustomEditor.CancelEdit
        If _editorFinished Then Exit Sub
        _editorFinished = True
        Value = _originalValue
        RaiseEvent EditFinished(Me)
        _editorFinished = False
    End Sub
    Private Function _Validate() As Boolean
        Dim NewVals() As String = CType(Value, String())
        Dim va As Dalteno.SQLDesigner.Engine.Common.ValidationResult
        If Not NewVals Is Nothing Then
            Dim i As Integer
            For i = 0 To NewVals.Length - 1
                ' Values are checked in order; the first failure raises ValidationError with its
                ' message and stops, and a passing result with a NewValue replaces that element.
                va = Engine.Common.Validate(_condition, NewVals(i))
                If Not va.Passed Then
                    RaiseEvent ValidationError(Me, va.ErrorMessage)
                    Return False
                Else
                    If Not va.NewValue Is Nothing Then
                        ValuesUpdated = True
                        NewVals(i) = va.NewValue
                    End If
                End If
            Next
        End If
        ' Puts the rewritten strings into Value before EndEdit copies Value into the condition.
        If ValuesUpdated Then Value = NewVals
        Return True
    End Function

    ''' <summary>
    ''' Requests from the popup go through the same cancel and commit paths as the keyboard.
    ''' </summary>
    Protected Overrides Sub CancelEditRequested()
        CancelEdit()
    End Sub

    Protected Overrides Sub EndEditRequested()
        EndEdit()

    End Sub
End Class
End Namespace
