' Base for editors that edit either one value or a whole list of a query condition, and that can
' hold child controls. ConditionIndex selects the mode: -1 works on ValueArray against the
' condition's ConditionValues, and any other index works on Value against ConditionValue(index).
' Both accessors throw NotSupportedException here, so a subclass overrides the ones it supports.
' EndEdit runs HasValueChanged, then DoValidation, which checks each item through
' Engine.Common.Validate and writes the condition only if every item passes, then raises
' EditFinished. Child LostFocus and Validating events are routed into the container's own
' handlers, which end the edit only once focus has left the whole container.
Imports System.ComponentModel
Namespace Editors
    Public Class GenericEditorBase
        Implements Engine.Common.ICustomEditor

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        Public Event EditFinished(ByVal sender As Engine.Common.ICustomEditor) Implements Engine.Common.ICustomEditor.EditFinished
        Public Event ValidationError(ByVal sender As Engine.Common.ICustomEditor, ByVal message As String) Implements Engine.Common.ICustomEditor.ValidationError

        'Local variables
        Private _condition As Engine.Query.cCondition
        Private _conditionIndex As Integer
        Private _endeditMode As Engine.Common.EndEditModes
        ''' <summary>
        ''' Snapshot taken in the Condition setter: a String() in list mode or a String otherwise.
        ''' HasValueChanged and CancelEdit depend on that type.
        ''' </summary>
        Private _originalValue As Object
        ''' <summary>
        ''' True only while ValidationError is being raised, so focus changes made by its handlers
        ''' neither end the edit nor raise EditFinished.
        ''' </summary>
        Private _preventCloseOnLostFocus As Boolean
        ''' <summary>
        ''' Re-entrancy guard, set while EndEdit or CancelEdit is in progress.
        ''' </summary>
        Private _editorFinished As Boolean

        Public Sub CancelEdit() Implements Engine.Common.ICustomEditor.CancelEdit
            'Set values back to the original value
            If Me.ConditionIndex = -1 AndAlso TypeOf Me.OriginalValue Is String() Then
                ' A subclass without list support throws NotSupportedException from the setter; it
                ' is swallowed so cancelling still raises EditFinished.
                Try
                    Me.ValueArray = CType(Me.OriginalValue, String())
                Catch ex As NotSupportedException
                End Try
            ElseIf TypeOf Me.OriginalValue Is String Then
                ' Also reached when ConditionIndex is -1 but the original is a plain String; a
                ' Nothing original restores nothing.
                Me.Value = CStr(Me.OriginalValue) 'The editor does not need to support value arrays since it cannot handle multiple 
                'values in a condition anyway
            End If
            ' The guard is held while EditFinished is raised, so handlers that move focus cannot
            ' re-enter EndEdit. EditFinished is skipped if cancelling happens inside a
            ' ValidationError handler.
            Me._editorFinished = True
            OnEditFinished()
            Me._editorFinished = False
        End Sub


        Public Overridable Property OriginalValue() As Object
            Get
                Return _originalValue
            End Get
            Set(ByVal Value As Object)
                _originalValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Single-value accessor. The base throws in both directions, so in single mode Condition,
        ''' HasValueChanged and DoValidation throw unless a subclass overrides it.
        ''' </summary>
        Public Overridable Property Value() As String
            Get
                Throw New NotSupportedException("This editor does not support single entry mode.")
            End Get
            Set(ByVal Value As String)
                Throw New NotSupportedException("This editor does not support single entry mode.")
            End Set
        End Property

        ''' <summary>
        ''' List accessor, with the same rule applying when ConditionIndex is -1.
        ''' </summary>
        Public Overridable Property ValueArray() As String()
            Get
                Throw New NotSupportedException("This editor does not support list mode.")
            End Get
            Set(ByVal Value() As String)
                Throw New NotSupportedException("This editor does not support list mode.")
            End Set
        End Property


        Public Overridable Property Condition() As Engine.Query.cCondition Implements Engine.Common.ICustomEditor.Condition
            Get
                Return Me._condition
            End Get
            Set(ByVal Value As Engine.Query.cCondition)
                Me._condition = Value
                ' ConditionIndex is read here, so it must be set before Condition. The same array
                ' or string becomes both the editor value and the original.
                If Me.ConditionIndex = -1 Then
                    Me.ValueArray = Value.ConditionValues
                    Me.OriginalValue = Value.ConditionValues
                Else
                    Me.Value = Value.ConditionValue(Me.ConditionIndex)
                    Me.OriginalValue = Value.ConditionValue(Me.ConditionIndex)
                End If
            End Set
        End Property

        Public Overridable Property ConditionIndex() As Integer Implements Engine.Common.ICustomEditor.ConditionIndex
            Get
                Return Me._conditionIndex
            End Get
            Set(ByVal Value As Integer)
                Me._conditionIndex = Value
            End Set
        End Property

        ''' <summary>
        ''' Falls through to the default False when no difference is found. In list mode, an
        ''' original of {"a","b"} against a ValueArray of {"a","c"} differs at index 1 and returns
        ''' True, and {"a"} against {"a","b"} returns True on the length check.
        ''' </summary>
        Public Overridable Function HasValueChanged() As Boolean
            Dim i As Integer
            If Me.ConditionIndex = -1 Then
                ' The original is cast to String(), which assumes it was captured in list mode.
                Dim strOriginal() As String = CType(Me.OriginalValue, String())
                If strOriginal Is Nothing AndAlso Me.ValueArray Is Nothing Then Return False
                If Me.ValueArray Is Nothing AndAlso Me.OriginalValue IsNot Nothing Then
                    Return True
                End If
                If Me.ValueArray IsNot Nothing AndAlso Me.OriginalValue Is Nothing Then
                    Return True
                End If
                If TypeOf Me.ValueArray Is String() AndAlso TypeOf Me.OriginalValue Is String() Then
                    If Me.ValueArray.Length = strOriginal.Length Then
                        For i = 0 To strOriginal.Length - 1
                            ' String.Compare with no options is culture-sensitive and
                            ' case-sensitive, so "A" and "a" count as different.
                            If String.Compare(Me.ValueArray(i), strOriginal(i)) <> 0 Then Return True
                        Next
                    Else
                        Return True
                    End If
                End If
            Else
                If Me.Value Is Nothing AndAlso Me.OriginalValue Is Nothing Then Return False
                ' A cleared editor is turned into an empty string before the change is reported,
                ' so DoValidation validates and stores String.Empty rather than Nothing.
                If Me.Value Is Nothing AndAlso Me.OriginalValue Is Nothing = False Then
                    Me.Value = String.Empty
                    Return True
                End If
                If (Me.Value Is Nothing) = False AndAlso Me.OriginalValue Is Nothing Then Return True
                If TypeOf Me.Value Is String AndAlso TypeOf Me.OriginalValue Is String Then
                    If String.Compare(Me.Value.ToString, Me.OriginalValue.ToString) <> 0 Then Return True
                End If

            End If

        End Function


        ''' <summary>
        ''' The flag brackets only the event, so it is already cleared again when ValidateItem pulls
        ''' focus back.
        ''' </summary>
        Protected Overridable Sub OnValidationError(ByVal message As String)
            Me._preventCloseOnLostFocus = True
            RaiseEvent ValidationError(Me, message)
            Me._preventCloseOnLostFocus = False
        End Sub

        Protected Overridable Sub OnEditFinished()
            If Me._preventCloseOnLostFocus = False Then
                RaiseEvent EditFinished(Me)
            End If
        End Sub

        ''' <summary>
        ''' Unchanged values skip validation and go straight to EditFinished. On validation failure
        ''' the guard is released so the user can correct and retry, and False is returned so that
        ''' OnValidating cancels. A re-entrant call while the guard is set returns the default
        ''' False.
        ''' </summary>
        Public Overridable Function EndEdit() As Boolean Implements Engine.Common.ICustomEditor.EndEdit
            If Me._editorFinished = False Then
                Me._editorFinished = True
                If Me.HasValueChanged Then
                    If Me.DoValidation() = False Then
                        Me._editorFinished = False
                        Return False
                    End If
                End If
                OnEditFinished()
                Me._editorFinished = False
                Return True
            End If
        End Function

        ''' <summary>
        ''' Writes to the condition only after every item passes. The list loop stops at the first
        ''' failure and leaves ConditionValues untouched, and a Nothing list passes without writing
        ''' anything.
        ''' </summary>
        Public Overridable Function DoValidation() As Boolean
            Dim i As Integer
            If Me.ConditionIndex = -1 Then
                If Me.ValueArray Is Nothing Then Return True
                For i = 0 To Me.ValueArray.Length - 1
                    If Me.ValidateItem(Me.ValueArray(i)) = False Then Return False
                Next
                Me._condition.ConditionValues = Me.ValueArray
                Return True
            Else
                ' Me.Value is a property passed ByRef, so VB copies any NewValue from ValidateItem
                ' back through the Value setter before it is stored in the condition.
                If Me.ValidateItem(Me.Value) = True Then
                    Me._condition.ConditionValue(Me._conditionIndex) = Me.Value
                    Return True
                Else
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' Value is ByRef, so replacement text returned by validation (NewValue) reaches the
        ''' caller's item.
        ''' </summary>
        Private Function ValidateItem(ByRef Value As String) As Boolean
            Dim result As Engine.Common.ValidationResult = Engine.Common.Validate(Me._condition, CStr(Value))
            If result.Passed Then
                If result.NewValue IsNot Nothing Then Value = result.NewValue
                Return True
            Else
                Me.OnValidationError(result.ErrorMessage)  'Bubble message
                Me.Focus()  'Kick and punch the user focus back into this control
                Return False 'Halt execution; don't pass go; don't collect $200
            End If
        End Function

        Public Overridable Property EndEditMode() As Engine.Common.EndEditModes Implements Engine.Common.ICustomEditor.EndEditMode
            Get
                Return _endeditMode
            End Get
            Set(ByVal Value As Engine.Common.EndEditModes)
                Me._endeditMode = Value
            End Set
        End Property

        Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
            ' Runs for the container and, through ChildLostFocus, for each child, so the
            ' ContainsFocus test keeps moves between children from ending the edit. The base
            ' handler runs in every case.
            If Me._preventCloseOnLostFocus = False AndAlso Me._endeditMode = Engine.Common.EndEditModes.OnLostFocus _
                    AndAlso Me.ContainsFocus = False Then
                    'The container doesn't contain the focus because the newly focused control was not assigned
                    'to it.  End edit here in the case where the customer assigns the new focus to a parent
                Me.EndEdit()
            End If

            MyBase.OnLostFocus(e)

        End Sub

        Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
            ' When EndEdit returns False the event is cancelled. If this was reached from
            ' ChildValidating, that is the child's own CancelEventArgs, so the child keeps focus.
            If Me._endeditMode = Engine.Common.EndEditModes.OnValidating AndAlso Me.ContainsFocus = False Then
                'The container's focus is lost, assuming the newly focused control is not a child
                If Me.EndEdit() = False Then
                    e.Cancel = True
                End If
            End If
            MyBase.OnValidating(e)
        End Sub

        'The container's Validating event will be fired if the control's Validating event is fired and
        'the control does not assign the container's AutoValidate property.  We need to fire the editor's 
        'Validate event when the control's Validating event is fired
        Private Sub ChildLostFocus(ByVal sender As Object, ByVal e As EventArgs)
            Me.OnLostFocus(e)
        End Sub

        Private Sub ChildValidating(ByVal sender As Object, ByVal e As CancelEventArgs)
            Me.OnValidating(e)
        End Sub

        Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
            ' Only direct children are hooked, and OnControlRemoved detaches the handlers again so
            ' a removed control no longer drives this editor.
            AddHandler e.Control.LostFocus, AddressOf Me.ChildLostFocus
            AddHandler e.Control.Validating, AddressOf Me.ChildValidating
            MyBase.OnControlAdded(e)
        End Sub

        Protected Overrides Sub OnControlRemoved(ByVal e As System.Windows.Forms.ControlEventArgs)
            RemoveHandler e.Control.LostFocus, AddressOf Me.ChildLostFocus
            RemoveHandler e.Control.Validating, AddressOf Me.ChildValidating
            MyBase.OnControlRemoved(e)
        End Sub


    End Class

End Namespace
