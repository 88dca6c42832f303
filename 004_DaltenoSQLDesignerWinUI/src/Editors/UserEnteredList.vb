' Popup editor that edits the whole list of values of a query condition through a
' UserSpecifiedList drop-down, under the same ICustomEditor contract as the text editor. Setting
' Condition loads all ConditionValues into Value, and EndEdit writes the array back and raises
' EditFinished. Enter, Escape, focus loss, validation and the popup base's end and cancel requests
' all lead into EndEdit or CancelEdit. These two methods share a flag against re-entry. Validation
' errors from the popup list are re-raised from this editor.
Imports Dalteno.SQLDesigner.WinUI.Editors.PopupControl
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Common
Imports System.ComponentModel

Namespace Editors
    <ToolboxItem(False)>
    Public Class UserEnteredList
        Inherits PopupEditor
        Implements ICustomEditor

        Public Event EditFinished(sender As ICustomEditor) Implements ICustomEditor.EditFinished
        Public Event ValidationError(sender As ICustomEditor, Message As String) Implements ICustomEditor.ValidationError
        Private _endEditMode As EndEditModes
        Private _condition As cCondition
        Private _conditionIndex As Integer
        Private _editorFinished As Boolean

        Private _originalValue() As String

        Public Sub New()
            MyBase.New()
            PopupControl = New UserSpecifiedList
            ' Relays the popup's errors so listeners only need to subscribe to this editor.
            AddHandler DirectCast(PopupControl, UserSpecifiedList).ValidationError, AddressOf Verror
        End Sub

        Property Condition As cCondition Implements ICustomEditor.Condition
            Get
                Return _condition
            End Get
            Set(ByVal Value As cCondition)
                _condition = Value
                ' The whole array is loaded, whatever ConditionIndex holds.
                Me.Value = _condition.ConditionValues
            End Set
        End Property

        Property ConditionIndex As Integer Implements ICustomEditor.ConditionIndex
            Get
                Return _conditionIndex
            End Get
            Set(ByVal Value As Integer)
                _conditionIndex = Value
            End Set
        End Property

        Private Sub KeyPressHandler(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
            Select Case e.KeyChar
                Case ChrW(ConsoleKey.Enter)
                    EndEdit()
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
                If EndEdit() = False Then e.Cancel = True
            End If
        End Sub

        Private Sub Verror(sender As ICustomEditor, Message As String)
            ' Re-raises the error with this editor as sender in place of the popup list.
            RaiseEvent ValidationError(Me, Message)
        End Sub


        Public Function EndEdit() As Boolean Implements ICustomEditor.EndEdit
            ' Refused while the drop-down is shown or while a commit is already running; the False
            ' result makes OnValidating cancel.
            If _editorFinished = False AndAlso Not IsDropDownShown Then
                _editorFinished = True
                ' Value must hold a String array or the cast fails; the write-back is skipped only
                ' when Value is the very same array instance as _originalValue.
                If _originalValue IsNot CType(Value, String()) Then _condition.ConditionValues = CType(Value, String())
                RaiseEvent EditFinished(Me)
                _editorFinished = False
                Return True
            Else
                Return False
            End If
        End Function
        Public Sub CancelEdit() Implements ICustomEditor.CancelEdit
            If Not _editorFinished Then
                ' Nothing needs resetting because the condition is changed only in EndEdit.
                _editorFinished = True
                RaiseEvent EditFinished(Me)
                _editorFinished = False
            End If
        End Sub

        ''' <summary>
        ''' Requests from the popup base go through the same guarded paths as key presses.
        ''' </summary>
        Protected Overrides Sub CancelEditRequested()
            CancelEdit()
        End Sub

        Protected Overrides Sub EndEditRequested()
            EndEdit()
        End Sub
    End Class
End Namespace
