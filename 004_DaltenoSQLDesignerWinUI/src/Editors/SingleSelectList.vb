' Edits one slot of a query condition's values by picking from a drop-down list built on
' ComboBoxCustomDataSource. Setting Condition loads the slot's current value and selects it.
' EndEdit runs on Enter, and on loss of focus or validation depending on EndEditMode; it checks
' the selection and writes the value and its text back into the condition before raising
' EditFinished. Escape calls CancelEdit, which restores the original text. The _editorFinished
' flag makes both paths ignore calls made while one of them is already running.
Imports System.ComponentModel
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query


Namespace Editors
<System.ComponentModel.ToolboxItem(False)> _
Public Class SingleSelectList
	Inherits ComboBoxCustomDataSource
	Implements ICustomEditor, ICustomEditorHasDataSource

#Region "  Declarations  "
	Public Event EditFinished(ByVal sender As Dalteno.SQLDesigner.Engine.Common.ICustomEditor) Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditor.EditFinished

	Public Event ValidationError(ByVal sender As ICustomEditor, ByVal Message As String) Implements ICustomEditor.ValidationError

	Private _endEditMode As EndEditModes
	Private _conditionIndex As Integer
	Private _condition As Dalteno.SQLDesigner.Engine.Query.cCondition
	Private _editorFinished As Boolean
	Private _originalText As String        'used to determine if the Text value changes
#End Region

	Public Sub New()
		MyBase.New()

		' DropDownList prevents free typing, so the text can only come from the bound list.
		Me.DropDownStyle = ComboBoxStyle.DropDownList

	End Sub

	Public Property Condition() As Dalteno.SQLDesigner.Engine.Query.cCondition Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditor.Condition
		Get
			Return _condition
		End Get
		Set(ByVal Value As Dalteno.SQLDesigner.Engine.Query.cCondition)

			_condition = Value
			' Reads the slot at the current ConditionIndex, so ConditionIndex must be set before
			' Condition; the value read is kept so EndEdit can tell whether the text changed.
			_originalText = _condition.ConditionValue(_conditionIndex)
			Try
				' Any exception from selecting this value is swallowed, so a value missing from
				' the list doesn't stop the editor from opening.
				Me.SelectedValue = _condition.ConditionValue(_conditionIndex)
			Catch
			End Try
		End Set
	End Property

	Public Property ConditionIndex() As Integer Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditor.ConditionIndex
		Get
			Return _conditionIndex
		End Get
		Set(ByVal Value As Integer)
			_conditionIndex = Value
		End Set
	End Property

	Private Sub KeyPressHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
		Select Case e.KeyChar
			Case ChrW(13)
				'Return
				EndEdit()
				e.Handled = True

			Case ChrW(27)
				'ESC
				CancelEdit()
				e.Handled = True
		End Select
	End Sub
	Public Property EndEditMode() As EndEditModes Implements Dalteno.SQLDesigner.Engine.Common.ICustomEditor.EndEditMode
		Get
			Return _endEditMode
		End Get
		Set(ByVal Value As EndEditModes)
			_endEditMode = Value
		End Set
	End Property

	''' <summary>
	''' Ends the edit on focus loss only in OnLostFocus mode; in other modes that is left to Enter
	''' or validation.
	''' </summary>
	Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
		If _endEditMode = EndEditModes.OnLostFocus Then
			EndEdit()
		End If

	End Sub
	Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
		'will pass ValidationErrors to the caller 

		If _endEditMode = EndEditModes.OnValidating Then
			If Not EndEdit() Then
				e.Cancel = True
			End If
		End If
	End Sub

	''' <summary>
	''' Returns True when the edit was accepted; returns False on a validation error or when called
	''' while an edit is already finishing.
	''' </summary>
	Public Function EndEdit() As Boolean Implements ICustomEditor.EndEdit
		Dim UserInputIsValid As Boolean

		If _editorFinished = False Then
			_editorFinished = True

			'only validate if the text changed
			If _originalText <> Me.Text Then
				Dim flg = Validate(_condition, Me.SelectedValue)
				If flg.Passed = True Then
					If _condition.ValueSourceType = ValueSourceTypes.QueryEditor Then _
						_condition.DisplayConditionValue(_conditionIndex) = Me.Text
					_condition.ConditionValue(_conditionIndex) = Me.SelectedValue
					_condition.EditorDisplayText = {Me.Text}
				Else
					' A failed check with no selection is treated as clearing the slot: the
					' display text and custom arguments are emptied, and the edit still finishes
					' with True.
					If Me.SelectedValue Is Nothing Then
						If _condition.ValueSourceType = ValueSourceTypes.QueryEditor Then _
							_condition.DisplayConditionValue(_conditionIndex) = ""
						_condition.CustomArguments = Nothing
						_condition.EditorDisplayText = {""}
					Else
						' For any other failure the flag is reset so the user can retry, and the
						' False result lets OnValidating cancel the focus change.
						RaiseEvent ValidationError(Me, flg.ErrorMessage)
						_editorFinished = False
						Exit Function
					End If
				End If
			End If
			RaiseEvent EditFinished(Me)

			' Reset only after the handlers have run, so EndEdit or CancelEdit called from inside
			' an EditFinished handler is ignored.
			_editorFinished = False
			UserInputIsValid = True

		End If
		Return UserInputIsValid
	End Function
	Public Sub CancelEdit() Implements ICustomEditor.CancelEdit

		If Not _editorFinished Then

			_editorFinished = True

			' In drop-down-list style, restoring Text selects the matching item if there is one;
			' the condition itself is left untouched.
			Me.Text = _originalText

			RaiseEvent EditFinished(Me)
			_editorFinished = False
		End If
	End Sub
	Public Shadows Property DataSource() As Object Implements ICustomEditorHasDataSource.DataSource
		Get
			Return MyBase.DataSource
		End Get
		Set(ByVal Value As Object)
			' MyBase here is ComboBoxCustomDataSource, so these properties feed its
			' wrapper-building members rather than the plain ComboBox ones.
			MyBase.DataSource = Value

		End Set
	End Property
	Public Shadows Property DisplayMember() As String Implements ICustomEditorHasDataSource.DisplayMember
		Get
			Return MyBase.DisplayMember
		End Get
		Set(ByVal Value As String)
			MyBase.DisplayMember = Value
		End Set
	End Property
	Public Shadows Property ValueMember() As String Implements ICustomEditorHasDataSource.ValueMember
		Get
			Return MyBase.ValueMember
		End Get
		Set(ByVal Value As String)
			MyBase.ValueMember = Value
		End Set
	End Property

	Private _AutosizeDropdown As Boolean = True
	<DefaultValue(True)>
	Public Property AutosizeDropdown As Boolean
		Get
			Return _AutosizeDropdown
		End Get
		Set(value As Boolean)
			_AutosizeDropdown = value
		End Set
	End Property
	Private ddWidthSet As Boolean
	Protected Sub OnDropDown(sender As Object, e As EventArgs) Handles Me.DropDown
		' The width is measured only on the first drop-down; later item changes don't resize it,
		' because ddWidthSet is never cleared.
		If ddWidthSet Then
			Return

		ElseIf Not AutosizeDropdown Then
			Return

		End If

		Dim ddWidth As Integer = DropDownWidth
		For Each o As Object In Items
			' GetItemText returns each wrapper's Display text, since the base DisplayMember is set
			' to Display.
			Dim w As Integer = TextRenderer.MeasureText(GetItemText(o), Font).Width
			If w > ddWidth Then
				ddWidth = w
			End If
		Next
		' When the list will scroll, room is added for the scroll bar; e.g. a widest text of 180
		' px with more items than MaxDropDownItems gives 180 plus the scroll bar width plus 4.
		If Items.Count > MaxDropDownItems Then
			ddWidth = ddWidth + SystemInformation.VerticalScrollBarWidth
		End If
		ddWidth += 4
		Me.DropDownWidth = ddWidth
		ddWidthSet = True
	End Sub

End Class
End Namespace
