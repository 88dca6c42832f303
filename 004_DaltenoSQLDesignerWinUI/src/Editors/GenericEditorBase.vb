' Provides a base editor control for editing the values of a cCondition. It works in one of two
' modes chosen by ConditionIndex: with -1 the whole ConditionValues list is edited through
' ValueArray, and with any other index a single ConditionValue entry is edited through Value. Both
' properties throw NotSupportedException here, so a subclass overrides whichever mode it supports.
' Setting Condition reads ConditionIndex, so the index has to be assigned first; the setter also
' stores a snapshot in OriginalValue. EndEdit compares the current value with that snapshot,
' validates and writes back only changed values, and then raises EditFinished. Focus loss or
' validation of this control or any child control starts EndEdit, as EndEditMode selects.
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Common
Imports System.Windows.Forms
Imports System.ComponentModel

Namespace Editors
	Public Class GenericEditorBase

		Implements ICustomEditor

		Public Event EditFinished(obj As ICustomEditor) Implements ICustomEditor.EditFinished

		Public Event ValidationError(obj As ICustomEditor, ByVal message As String) Implements Engine.Common.ICustomEditor.ValidationError

		Private _condition As Dalteno.SQLDesigner.Engine.Query.cCondition
		Private _conditionIndex As Integer
		Private _endeditMode As EndEditModes
		''' <summary>
		''' Holds a String() in list mode and a String in single-entry mode, matching what the
		''' Condition setter stored.
		''' </summary>
		Private _originalValue As Object

		Public Sub New()
			InitializeComponent()
		End Sub

		Public Sub CancelEdit() Implements Engine.Common.ICustomEditor.CancelEdit

			' Restoring through ValueArray can throw in editors that support only single entry, so
			' that exception is swallowed and the cancel still completes.
			If (ConditionIndex = -1) AndAlso (TypeOf (OriginalValue) Is String()) Then

				Try
					ValueArray = DirectCast(OriginalValue, String())
				Catch ex As NotSupportedException
				End Try

			Else

				If (TypeOf (OriginalValue) Is String) Then
					Value = CStr(OriginalValue)
				End If

			End If

			' The guard stays set while EditFinished is raised, so an EndEdit started by a focus
			' change inside a handler returns True at once without validating.
			_editorFinished = True
			OnEditFinished()
			_editorFinished = False

		End Sub

		Public Overridable Property OriginalValue As Object
			Get
				Return (_originalValue)
			End Get
			Set(value As Object)
				_originalValue = value
			End Set
		End Property

		'Indicates value of the editor (as string)
		Public Overridable Property Value As String
			Get
				Throw New NotSupportedException("This editor does not support single entry mode.")
			End Get
			Set(value As String)
				Throw New NotSupportedException("This editor does not support single entry mode.")
			End Set
		End Property

		'Indicates value of the editor (as array of strings)
		Public Overridable Property ValueArray As String()
			Get
				Throw New NotSupportedException("This editor does not support list mode.")
			End Get
			Set(value As String())
				Throw New NotSupportedException("This editor does not support list mode.")
			End Set
		End Property

		Public Overridable Property Condition As Engine.Query.cCondition Implements Engine.Common.ICustomEditor.Condition
			Get
				Return (_condition)
			End Get
			Set(Value As Engine.Query.cCondition)
				' Value must not be Nothing because its members are read at once, and the mode
				' follows whatever ConditionIndex holds at this moment.
				_condition = Value
				If ConditionIndex = -1 Then
					ValueArray = Value.ConditionValues
					OriginalValue = Value.ConditionValues
				Else
					Me.Value = Value.ConditionValue(ConditionIndex)
					OriginalValue = Value.ConditionValue(ConditionIndex)
				End If
			End Set
		End Property

		Public Overridable Property ConditionIndex As Integer Implements Engine.Common.ICustomEditor.ConditionIndex
			Get
				Return (_conditionIndex)
			End Get
			Set(Value As Integer)
				_conditionIndex = Value
			End Set
		End Property

		Public Overridable Function HasValueChanged() As Boolean

			' List mode: if both sides are Nothing, nothing changed; if only one side is Nothing,
			' it changed; otherwise the lengths are compared and then each item. For example,
			' {"a","b"} against {"a"} counts as a change.
			If (ConditionIndex = -1) Then

				' Expects OriginalValue to be a String() or Nothing here, because DirectCast
				' throws for any other type.
				Dim original() As String = DirectCast(OriginalValue, String())

				If Not (ValueArray Is Nothing) OrElse Not (original Is Nothing) Then

					If (ValueArray Is Nothing) AndAlso (Not OriginalValue Is Nothing) Then
						Return True
					End If

					If (Not ValueArray Is Nothing) AndAlso (OriginalValue Is Nothing) Then
						Return True
					End If

					If (TypeOf (ValueArray) Is String()) AndAlso (TypeOf (OriginalValue) Is String()) Then

						If (ValueArray.Length = original.Length) Then
							For i As Integer = 0 To original.Length - 1
								If Not (String.Compare(ValueArray(i), original(i)) = 0) Then
									Return True
								End If
							Next
						Else
							Return True
						End If
					End If

				End If
				Return False

			Else

				If (Value Is Nothing) AndAlso (OriginalValue Is Nothing) Then
					Return False
				ElseIf (Value Is Nothing) AndAlso (OriginalValue IsNot Nothing) Then
					' As a side effect, a cleared value is normalised to an empty string before it
					' is reported as changed.
					Value = String.Empty
					Return True
				ElseIf (Value IsNot Nothing) AndAlso (OriginalValue Is Nothing) Then
					Return True
				ElseIf (TypeOf (Value) Is String) AndAlso (TypeOf (OriginalValue) Is String) Then
					' String.Compare without options is case-sensitive, so "abc" against "ABC"
					' counts as a change.
					Return (Not String.Compare(Value.ToString(), OriginalValue.ToString()) = 0)
				End If

			End If

		End Function

		Protected Overridable Sub OnValidationError(ByVal message As String)
			' While ValidationError handlers run, for example while they show a message, focus
			' changes do not end the edit, and OnEditFinished raises nothing.
			_preventCloseOnLostFocus = True
			RaiseEvent ValidationError(Me, message)
			_preventCloseOnLostFocus = False
		End Sub

		Protected Overridable Sub OnEditFinished()
			If (_preventCloseOnLostFocus = False) Then
				RaiseEvent EditFinished(Me)
			End If
		End Sub

		Private _preventCloseOnLostFocus As Boolean
		Private _editorFinished As Boolean

		''' <summary>
		''' Returns False only when a changed value fails validation, which leaves the editor open.
		''' An unchanged value finishes without anything being written to the condition.
		''' </summary>
		Public Overridable Function EndEdit() As Boolean Implements Engine.Common.ICustomEditor.EndEdit

			If Not _editorFinished Then

				_editorFinished = True
				If HasValueChanged() AndAlso Not DoValidation() Then
					_editorFinished = False
					Return False
				End If

				OnEditFinished()

				_editorFinished = False
				Return True
			End If

			Return True

		End Function

		Public Overridable Function DoValidation() As Boolean

			If (ConditionIndex = -1) Then
				If (ValueArray Is Nothing) Then Return True
				' ValidateItem takes each item by reference and may replace it with a normalised
				' value.
				For i As Integer = 0 To ValueArray.Length - 1
					If (Not ValidateItem(ValueArray(i))) Then Return False
				Next
				' The list is stored only after every item has passed, so one failure leaves the
				' condition unchanged.
				_condition.ConditionValues = ValueArray
				Return True
			Else
				' Value is a property passed ByRef, so VB writes any normalised value back through
				' the Value setter before it is stored.
				If (ValidateItem(Me.Value)) Then
					_condition.ConditionValue(_conditionIndex) = Me.Value
					Return True
				Else
					Return False
				End If
			End If

		End Function

		Private Function ValidateItem(ByRef Value As String) As Boolean

			Dim res As ValidationResult = Engine.Common.Validate(_condition, Value)
			If res.Passed = True Then

				If Not res.NewValue Is Nothing Then
					Value = res.NewValue
				End If

				Return True

			Else

				' Refocusing the editor lets the user correct the value in place.
				OnValidationError(res.ErrorMessage)
				Me.Focus()
				Return False

			End If

		End Function

		Public Overridable Property EndEditMode As EndEditModes Implements Engine.Common.ICustomEditor.EndEditMode
			Get
				Return (_endeditMode)
			End Get
			Set(Value As EndEditModes)
				_endeditMode = Value
			End Set
		End Property

		Protected Overrides Sub OnLostFocus(e As EventArgs)
			If (_preventCloseOnLostFocus = False) AndAlso (_endeditMode = EndEditModes.OnLostFocus) AndAlso
					(Me.ContainsFocus = False) Then
				EndEdit()
			End If
			MyBase.OnLostFocus(e)
		End Sub

		Protected Overrides Sub OnValidating(e As System.ComponentModel.CancelEventArgs)

			If (_endeditMode = EndEditModes.OnValidating) AndAlso (Me.ContainsFocus = False) Then

				If Not EndEdit() Then
					e.Cancel = True
				End If

			End If

			MyBase.OnValidating(e)

		End Sub

		''' <summary>
		''' Routes the events of child controls to this control's overrides, so that typing in any
		''' child follows the same end-edit rules.
		''' </summary>
		Private Sub ChildLostFocus(sender As Object, e As EventArgs)
			OnLostFocus(e)
		End Sub

		Private Sub ChildValidating(sender As Object, e As System.ComponentModel.CancelEventArgs)
			OnValidating(e)
		End Sub

		Protected Overrides Sub OnControlAdded(e As System.Windows.Forms.ControlEventArgs)
			AddHandler e.Control.LostFocus, AddressOf ChildLostFocus
			AddHandler e.Control.Validating, AddressOf ChildValidating
			MyBase.OnControlAdded(e)
		End Sub

		Protected Overrides Sub OnControlRemoved(e As System.Windows.Forms.ControlEventArgs)
			' Detaching the handlers stops a removed child from triggering EndEdit later.
			RemoveHandler e.Control.LostFocus, AddressOf ChildLostFocus
			RemoveHandler e.Control.Validating, AddressOf ChildValidating
			MyBase.OnControlRemoved(e)
		End Sub

	End Class

End Namespace
