' Implements a masked TextBox that edits a single condition value at ConditionIndex. In the mask,
' '#' accepts a digit, '&' a letter, '!' a letter or digit, and any other character is a fixed
' literal; empty placeholders show as '_'. The Condition setter loads the mask from the field's
' editor data, fills in the stored value and snapshots the unformatted text. Key handling places
' each typed character in the next placeholder, ends the edit on Enter and cancels it on Escape.
' EndEdit validates the formatted text only when the unformatted text differs from the snapshot,
' and stores the formatted text in the condition.
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Common
Imports System.Windows.Forms
Imports System.ComponentModel

Namespace Editors

	<ToolboxItem(False)>
	Public Class MaskedTextEdit
		Inherits System.Windows.Forms.TextBox

		Implements ICustomEditor

		Private _endEditMode As EndEditModes
		Private mstrMask As String = ""
		''' <summary>
		''' The placeholder characters. Every position in the mask that does not hold one of these
		''' is a literal.
		''' </summary>
		Private mParams() As Char = {"#"c, "&"c, "!"c}
		Private _condition As cCondition
		Private _conditionIndex As Integer
		Private _editorFinished As Boolean
		Private _originalValue As String

		Public Event EditFinished(obj As ICustomEditor) Implements ICustomEditor.EditFinished

		Public Event ValidationError(obj As ICustomEditor, ByVal message As String) Implements Engine.Common.ICustomEditor.ValidationError

		Public Sub New(Container As IContainer)

			MyClass.New()
			Container.Add(Me)

		End Sub

		Public Sub New()
			MyBase.New()

			'This call is required by the Windows Form Designer.
			InitializeComponent()

		End Sub

		''' <summary>
		''' Keeps only the filled placeholder positions. For example, mask "##-##" with text "12-3_"
		''' gives "123". Text must be at least as long as the mask.
		''' </summary>
		Public ReadOnly Property UnformatedText() As String
			Get
				Dim intIndex As Integer
				Dim strUnfrmtd As String = ""

				For intIndex = 0 To mstrMask.Length - 1
					If Array.IndexOf(mParams, mstrMask.Chars(intIndex)) > -1 Then
						If Me.Text.Chars(intIndex) <> "_" Then
							strUnfrmtd &= Me.Text.Chars(intIndex)
						End If
					End If
				Next

				Return (strUnfrmtd)
			End Get
		End Property

		Public Property Mask() As String
			Get
				Return mstrMask
			End Get
			Set(ByVal Value As String)
				mstrMask = Value
				Me.Text = mstrMask
				' Turns the mask into an empty template, so "##-##" shows as "__-__".
				Me.Text = Me.Text.Replace("#", "_").Replace("&", "_").Replace("!", "_")
			End Set
		End Property


		Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)

			Select Case e.KeyCode

				' Delete is suppressed because the default TextBox deletion would shift the
				' characters out of line with the mask.
				Case Keys.Delete
					e.Handled = True

				Case Keys.Enter
					EndEdit()
					e.Handled = True

				Case Keys.Escape
					CancelEdit()
					e.Handled = True

				' Backspace is left unhandled so that OnKeyPress receives it as Chr(8) and can
				' clear a placeholder.
				Case Keys.Back
					'allows backspace to be handled in keypress

			End Select

			MyBase.OnKeyDown(e)

		End Sub

		Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)

			Dim intIndex As Integer
			Dim intStart As Integer
			Dim intSelectEnd As Integer
			Dim newchar As Char
			Dim newvalue As String
			Dim bolInvalidChar As Boolean
			Dim bolRedraw As Boolean

			newchar = e.KeyChar
			intStart = Me.SelectionStart
			' Inclusive end of the selection; with no selection it is one less than the start, so
			' the clearing loop below only runs when a selection exists or after the backspace
			' adjustment.
			intSelectEnd = Me.SelectionStart + Me.SelectionLength - 1
			newvalue = Me.Text
			bolRedraw = False
			' The TextBox never inserts characters itself; Text is rebuilt below.
			e.Handled = True

			'Determine if Backspace has been pressed
			If e.KeyChar = Chr(Keys.Back) Then
				bolRedraw = True
				If intStart > 0 And intSelectEnd < intStart Then
					'We are deleting only one character or the previous character
					'if more than one character are selected, start remains the same
					intStart -= 1
				End If
			End If

			' Scans forward past literals to the first placeholder and fills it only if the key
			' fits its type. For example, in "12-__" with the caret at 2, typing '3' skips '-' and
			' gives "12-3_" with the caret at 4.
			For intIndex = Me.SelectionStart To mstrMask.Length - 1
				bolInvalidChar = True
				Select Case mstrMask.Chars(intIndex)
					Case "#"
						If Char.IsDigit(e.KeyChar) Then
							bolInvalidChar = False
						End If
					Case "&"
						If Char.IsLetter(e.KeyChar) Then
							bolInvalidChar = False
						End If
					Case "!"
						If Char.IsLetterOrDigit(e.KeyChar) Then
							bolInvalidChar = False
						End If
				End Select

				If Not bolInvalidChar Then
					newvalue = newvalue.Remove(intIndex, 1).Insert(intIndex, e.KeyChar)
					intStart = intIndex + 1
					bolRedraw = True
				End If

				If Array.IndexOf(mParams, mstrMask.Chars(intIndex)) > -1 Then
					Exit For
				End If
			Next

			If bolRedraw Then
				' Resets the placeholders in the affected range to '_' and leaves literals as they
				' are. For example, backspace at caret 4 in "12-3_" clears position 3, giving
				' "12-__" with the caret at 3.
				For intIndex = intStart To intSelectEnd
					If Array.IndexOf(mParams, mstrMask.Chars(intIndex)) > -1 Then
						newvalue = newvalue.Remove(intIndex, 1).Insert(intIndex, "_")
					End If
				Next

				Me.Text = newvalue
				Me.SelectionStart = intStart
				Me.SelectionLength = 0

			End If

		End Sub

		Public Property Condition As cCondition Implements ICustomEditor.Condition
			Get
				Return (_condition)
			End Get
			Set(Value As cCondition)
				' ConditionIndex must be set before Condition, as for TextBoxEditor. The mask is kept
				' under the empty key of the field's MaskProp element.
				_condition = Value
				Mask = Value.ComparisonField.ValueEditorData.PropElement(Dalteno.SQLDesigner.Engine.Schema.cValueEditorData.PropElementType.MaskProp, "").PropValue
				' An empty value keeps the mask's placeholders, which UnformatedText needs.
				If Value.ConditionValue(_conditionIndex).Length > 0 Then Text = Value.ConditionValue(_conditionIndex)
				' Snapshot that EndEdit compares against to decide whether validation and
				' write-back are needed.
				_originalValue = UnformatedText
			End Set
		End Property

		Public Property ConditionIndex As Integer Implements ICustomEditor.ConditionIndex
			Get
				Return (_conditionIndex)
			End Get
			Set(Value As Integer)
				_conditionIndex = Value
			End Set
		End Property

		Public Property EndEditMode As EndEditModes Implements Engine.Common.ICustomEditor.EndEditMode
			Get
				Return (_endEditMode)
			End Get
			Set(Value As Engine.Common.EndEditModes)
				_endEditMode = Value
			End Set
		End Property

		Protected Overrides Sub OnLostFocus(e As EventArgs)
			' Unlike the base editor, this ends the edit on any loss of focus, with no check on
			' where focus goes.
			If (_endEditMode = Global.Dalteno.SQLDesigner.Engine.Common.EndEditModes.OnLostFocus) Then
				EndEdit()
			End If
			MyBase.OnLostFocus(e)
		End Sub

		Protected Overrides Sub OnValidating(e As System.ComponentModel.CancelEventArgs)
			If (_endEditMode = EndEditModes.OnValidating) Then
				If Not EndEdit() Then
					e.Cancel = True
				End If
			End If
			MyBase.OnValidating(e)
		End Sub

		Public Function EndEdit() As Boolean Implements Engine.Common.ICustomEditor.EndEdit

			If Not _editorFinished Then

				_editorFinished = True
				' The change test uses the unformatted text, but the formatted text, including
				' literals and '_', is what gets validated and stored.
				If Not _originalValue = UnformatedText Then

					Dim res As ValidationResult = Engine.Common.Validate(_condition, MyBase.Text)
					If res.Passed Then
						If Not res.NewValue Is Nothing Then
							MyBase.Text = res.NewValue
						End If
						_condition.ConditionValue(_conditionIndex) = Me.Text
					Else
						' The guard is cleared before refocusing, so the next focus loss can try
						' the edit again.
						RaiseEvent ValidationError(Me, res.ErrorMessage)
						_editorFinished = False
						Me.Focus()
						Return False
					End If

				End If

				RaiseEvent EditFinished(Me)

				_editorFinished = False
				Return True

			End If

			Return True

		End Function

		Public Sub CancelEdit() Implements Engine.Common.ICustomEditor.CancelEdit

			' While the guard is set, an EndEdit started by the refocus or by an EditFinished
			' handler returns True without validating, so anything typed is discarded.
			If Not _editorFinished Then
				_editorFinished = True
				' The setter puts the mask back and the condition's stored value in it.
				Me.Condition = _condition
				RaiseEvent EditFinished(Me)
				_editorFinished = False
			End If

		End Sub

	End Class

End Namespace
