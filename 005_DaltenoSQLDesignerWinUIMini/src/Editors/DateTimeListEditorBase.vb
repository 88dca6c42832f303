' Edits a whole list of date/time values for a query condition through a popup editor whose
' dropdown is a DateTimeListBase. Format, OutputFormat and ShowUpDown are forwarded to that inner
' list. Assigning Condition copies the condition's ConditionValues into the editor and keeps them
' as the original. EndEdit writes the edited array and its display text back, and CancelEdit
' restores the original array. Enter and Escape, lost focus or Validating (per EndEditMode), and
' the popup's end and cancel requests all lead to these two methods.
Imports System.ComponentModel
Imports Dalteno.SQLDesigner.Engine

Namespace Editors
    <System.ComponentModel.ToolboxItem(False)> Public Class DateTimeListEditorBase
        Inherits PopupControl.PopupEditor
        Implements Common.ICustomEditor

        Private _endEditMode As Common.EndEditModes
        Private _condition As Engine.Query.cCondition
        Private _conditionIndex As Integer
        ''' <summary>
        ''' Re-entrancy guard, True only while EndEdit or CancelEdit raise EditFinished.
        ''' </summary>
        Private _editorFinished As Boolean
        ''' <summary>
        ''' Array taken from the condition when Condition is assigned. EndEdit compares it by
        ''' reference, and CancelEdit assigns it back to Value.
        ''' </summary>
        Private _originalValue() As String
        ''' <summary>
        ''' Inner list shown as the popup; both constructors create it before any forwarding
        ''' property can be used.
        ''' </summary>
        Private dtl As DateTimeListBase

        Public Event EditFinished(ByVal sender As Common.ICustomEditor) Implements Common.ICustomEditor.EditFinished
        Public Event ValidationError(ByVal sender As Common.ICustomEditor, ByVal message As String) Implements Common.ICustomEditor.ValidationError

        Public Sub New()
            MyBase.New()
            dtl = New DateTimeListBase()
            Me.PopupControl = dtl
        End Sub

        ''' <summary>
        ''' This overload sets the inner list's display and output formats right after creating it.
        ''' </summary>
        Public Sub New(ByVal format As String, ByVal outputFormat As String)
            MyBase.New()
            dtl = New DateTimeListBase()
            Me.PopupControl = dtl
            dtl.Format = format
            dtl.OutputFormat = outputFormat
        End Sub

        Public Property Format() As String
            Get
                Return dtl.Format
            End Get
            Set(ByVal Value As String)
                dtl.Format = Value
            End Set
        End Property

        Public Property OutputFormat() As String
            Get
                Return dtl.OutputFormat
            End Get
            Set(ByVal Value As String)
                dtl.OutputFormat = Value
            End Set
        End Property

        Public Property ShowUpDown() As Boolean
            Get
                Return dtl.ShowUpDown
            End Get
            Set(ByVal Value As Boolean)
                dtl.ShowUpDown = Value
            End Set
        End Property

        Public Property Condition() As Engine.Query.cCondition Implements Common.ICustomEditor.Condition
            Get
                Return _condition
            End Get
            Set(ByVal Value As Engine.Query.cCondition)
                _condition = Value
                Me.DataSource = Nothing
                _originalValue = _condition.ConditionValues
                ' Value and the original start as the same array reference read from
                ' ConditionValues.
                Me.Value = _condition.ConditionValues
            End Set
        End Property

        Public Property ConditionIndex() As Integer Implements Common.ICustomEditor.ConditionIndex
            Get
                Return _conditionIndex
            End Get
            Set(ByVal Value As Integer)
                _conditionIndex = Value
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
                ' EndEdit returns False while the dropdown is shown, which cancels Validating.
                If Me.EndEdit() = False Then
                    e.Cancel = True
                End If
            End If
        End Sub

        Public Function EndEdit() As Boolean Implements Common.ICustomEditor.EndEdit
            If Not _editorFinished Then
                ' Nothing is committed while the dropdown is open; the function falls through and
                ' returns False.
                If Not IsDropDownShown Then
                    _editorFinished = True
                    ' IsNot compares references, not contents. Any array instance other than the
                    ' one captured in Condition counts as a change and is written back, even if
                    ' its items are equal. No Engine validation runs before the write.
                    If _originalValue IsNot CType(Value, String()) Then
                        _condition.ConditionValues = CType(Value, String())
                        ' The display text is stored as a single element holding the whole
                        ' DisplayValue, however many values the array has.
                        _condition.DisplayConditionValues = New String() {DisplayValue}
                    End If
                    RaiseEvent EditFinished(Me)
                    Me._editorFinished = False
                    Return True
                End If
            End If
        End Function

        Public Sub CancelEdit() Implements Common.ICustomEditor.CancelEdit
            If Me._editorFinished = False Then
                Me._editorFinished = True
                Me.Value = Me._originalValue
                RaiseEvent EditFinished(Me)
                Me._editorFinished = False
            End If
        End Sub

        ''' <summary>
        ''' These overrides of the PopupEditor hooks route to the same CancelEdit and EndEdit paths
        ''' used by Escape and Enter.
        ''' </summary>
        Protected Overrides Sub CancelEditRequested()
            CancelEdit()
        End Sub

        Protected Overrides Sub EndEditRequested()
            EndEdit()
        End Sub


    End Class
End Namespace
