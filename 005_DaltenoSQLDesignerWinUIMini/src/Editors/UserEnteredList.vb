' Edits a condition's list of values in a popup editor and writes the edited array back to the
' condition when editing ends. Setting Condition loads its ConditionValues into the editor's
' Value. EndEdit copies Value back and raises EditFinished; it runs on Enter, on the popup's end
' request, or on lost focus or validation, depending on EndEditMode. CancelEdit runs on Escape or
' the popup's cancel request and raises EditFinished without copying. Validation errors from the
' popup list are raised again as this editor's ValidationError.
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.WinUI.Mini.Editors.PopupControl

Namespace Editors
    ''' <summary>
    ''' Hidden from the Windows Forms designer toolbox.
    ''' </summary>
    <System.ComponentModel.ToolboxItem(False)> _
    Public Class UserEnteredList
        Inherits PopupEditor
        Implements ICustomEditor


#Region " Events "
        Public Event EditFinished(ByVal sender As SQLDesigner.Engine.Common.ICustomEditor) Implements ICustomEditor.EditFinished
        Public Event ValidationError(ByVal sender As SQLDesigner.Engine.Common.ICustomEditor, ByVal Message As String) Implements SQLDesigner.Engine.Common.ICustomEditor.ValidationError
#End Region

#Region " Class Level Variables "

        Private _endEditMode As EndEditModes
        Private _condition As cCondition
        Private _conditionIndex As Integer

        ''' <summary>
        ''' True only while EditFinished is being raised, so an EndEdit or CancelEdit call made from
        ''' inside a handler does nothing.
        ''' </summary>
        Private _editorFinished As Boolean

        Private _originalValue() As String

#End Region

#Region " Properties "

        Public Sub New()
            MyBase.New()

            ' The popup hosts a UserSpecifiedList, and its ValidationError is forwarded through
            ' Verror so listeners subscribe only to this editor.
            Me.PopupControl = New UserSpecifiedList
            AddHandler CType(Me.PopupControl, UserSpecifiedList).ValidationError, AddressOf Verror

        End Sub

        Public Property Condition() As cCondition Implements SQLDesigner.Engine.Common.ICustomEditor.Condition
            Get
                Return _condition
            End Get
            Set(ByVal Value As cCondition)
                _condition = Value
                ' Setting a condition copies its values into the editor, so Condition must be set
                ' before editing; assigning Nothing throws when ConditionValues is read.
                Me.Value = _condition.ConditionValues
            End Set
        End Property

        Public Property ConditionIndex() As Integer Implements SQLDesigner.Engine.Common.ICustomEditor.ConditionIndex
            Get
                Return _conditionIndex
            End Get
            Set(ByVal Value As Integer)
                _conditionIndex = Value
            End Set
        End Property

#End Region

#Region " Methods "

        Private Sub KeyPressHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
            ' Enter commits and Escape cancels; setting e.Handled stops the key from being
            ' processed further.
            Select Case e.KeyChar
                Case Chr(Keys.Enter)
                    EndEdit()
                    e.Handled = True
                Case Chr(Keys.Escape)
                    CancelEdit()
                    e.Handled = True
            End Select
        End Sub

        Public Property EndEditMode() As EndEditModes Implements SQLDesigner.Engine.Common.ICustomEditor.EndEditMode
            Get
                Return _endEditMode
            End Get
            Set(ByVal Value As EndEditModes)
                _endEditMode = Value
            End Set
        End Property

        Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)

            ' The result of EndEdit is ignored here, so losing focus is never blocked.
            If EndEditMode = EndEditModes.OnLostFocus Then
                EndEdit()
            End If

            MyBase.OnLostFocus(e)

        End Sub

        Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)

            If EndEditMode = EndEditModes.OnValidating Then
                ' In OnValidating mode a refused EndEdit cancels validation and keeps focus in the
                ' editor, for example while the drop-down is still open.
                If Not EndEdit() Then
                    e.Cancel = True
                End If
            End If

            MyBase.OnValidating(e)

        End Sub

        Private Sub Verror(ByVal sender As Engine.Common.ICustomEditor, ByVal Message As String)
            RaiseEvent ValidationError(Me, Message)
        End Sub

        Public Function EndEdit() As Boolean Implements SQLDesigner.Engine.Common.ICustomEditor.EndEdit

            ' Refuses while the drop-down is open or while a finish is already in progress; the
            ' function then ends without a Return and yields the default False.
            If Not _editorFinished AndAlso Not Me.IsDropDownShown Then
                _editorFinished = True

                If _originalValue IsNot CType(Me.Value, String()) Then
                    'Only save the condition if it has changed
                    _condition.ConditionValues = CType(Me.Value, String())
                End If


                ' Handlers run while the flag is set, so any nested finish they trigger is
                ' ignored; the flag is cleared afterwards so the editor can be finished again.
                RaiseEvent EditFinished(Me)

                _editorFinished = False

                Return True
            End If

        End Function

        Public Sub CancelEdit() Implements SQLDesigner.Engine.Common.ICustomEditor.CancelEdit
            ' Cancelling leaves the condition unchanged and raises the same EditFinished event;
            ' unlike EndEdit, it does not check whether the drop-down is open.
            If Not _editorFinished Then
                _editorFinished = True

                RaiseEvent EditFinished(Me)

                _editorFinished = False
            End If

        End Sub

        Protected Overrides Sub CancelEditRequested()
            ' Popup requests go through the same guarded paths as the keyboard.
            CancelEdit()
        End Sub

        Protected Overrides Sub EndEditRequested()
            EndEdit()
        End Sub

#End Region
    End Class
End Namespace
