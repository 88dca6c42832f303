' Turns a drop-down list into an in-place editor for one value of a condition. The host sets
' ConditionIndex, then Condition, which selects the current value and remembers it as the original
' text. Enter, losing focus or validation (depending on EndEditMode) calls EndEdit. EndEdit
' validates a changed selection, writes it back into the condition and raises EditFinished, or
' raises ValidationError on failure. Esc calls CancelEdit, which restores the original text. The
' drop-down also widens itself to fit its longest item.
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query

Namespace Editors
<System.ComponentModel.ToolboxItem(False)> _
Public Class SingleSelectList
    Inherits System.Windows.Forms.ComboBox
    Implements ICustomEditor, ICustomEditorHasDataSource


    Public Event EditFinished(ByVal sender As ICustomEditor) Implements ICustomEditor.EditFinished
    Public Event ValidationError(ByVal sender As ICustomEditor, ByVal Message As String) Implements ICustomEditor.ValidationError

    ''' <summary>
    ''' Chooses which trigger, lost focus or validating, makes the control commit its edit on its
    ''' own; Enter and Esc work in every mode.
    ''' </summary>
    Private _endEditMode As EndEditModes
    Private _conditionIndex As Integer
    Private _condition As cCondition
    ''' <summary>
    ''' Re-entrancy guard that stays True while EndEdit or CancelEdit raises its events. If a
    ''' handler moves focus and causes another EndEdit call, that nested call does nothing and
    ''' returns False.
    ''' </summary>
    Private _editorFinished As Boolean
    ''' <summary>
    ''' The condition value as it was when Condition was assigned. EndEdit compares it with Text to
    ''' decide whether anything changed, and CancelEdit restores it.
    ''' </summary>
    Private _originalText As String

    Public Sub New()
        MyBase.New()
        ' DropDownList lets the user pick only existing items, so Text always comes from the item
        ' list.
        Me.DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

    Public Property Condition() As cCondition Implements ICustomEditor.Condition
        Get
            Return Me._condition
        End Get
        Set(ByVal Value As cCondition)
            Me._condition = Value
            ' Reads the slot chosen by _conditionIndex, so ConditionIndex must be set before
            ' Condition; otherwise slot 0 is used.
            Me._originalText = Me._condition.ConditionValue(_conditionIndex)
            ' Any exception from selecting the value is swallowed, so assigning a condition never
            ' fails at this step.
            Try
                Me.SelectedValue = Me._condition.ConditionValue(_conditionIndex)
            Catch
            End Try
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

    Private Sub KeyPressHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Select Case e.KeyChar
            Case vbCr
                'Player pressed Enter - finish the edit
                EndEdit()
                e.Handled = True
            Case Chr(27)
                'Player pressed ESC - cancel the edit
                CancelEdit()
                e.Handled = True
        End Select
    End Sub

    Public Property EndEditMode() As EndEditModes Implements ICustomEditor.EndEditMode
        Get
            Return Me._endEditMode
        End Get
        Set(ByVal Value As EndEditModes)
            Me._endEditMode = Value
        End Set
    End Property


    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        If Me._endEditMode = EndEditModes.OnLostFocus Then
            EndEdit()
        End If
    End Sub

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        If Me._endEditMode = EndEditModes.OnValidating Then
            ' A False result cancels validation, so focus stays on the editor until the value
            ' passes or the edit is cancelled.
            If Not Me.EndEdit Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True after committing or when nothing changed. Returns False when validation fails
    ''' or when called again during its own events.
    ''' </summary>
    Public Function EndEdit() As Boolean Implements ICustomEditor.EndEdit
        If Me._editorFinished = False Then
            Me._editorFinished = True

            'Validation
            If Me._originalText <> Me.Text Then
                ' Validates SelectedValue, the bound value member, rather than the displayed text.
                Dim vr As ValidationResult = Dalteno.SQLDesigner.Engine.Common.Validate(Me._condition, Me.SelectedValue)
                If vr.Passed Then
                    ' For QueryEditor sources the display text is stored alongside the value,
                    ' before and after the value is written, so the condition can show the item's
                    ' caption rather than its key.
                    If _condition.ValueSourceType = ValueSourceTypes.QueryEditor Then
                        _condition.DisplayConditionValue(_conditionIndex) = Me.Text
                    End If
                    Me._condition.ConditionValue(Me._conditionIndex) = Me.SelectedValue
                    If _condition.ValueSourceType = ValueSourceTypes.QueryEditor Then
                        _condition.EditorDisplayText = New String() {Me.Text}
                    End If
                Else
                    'raise an event to inform the parent of the validation failure
                    RaiseEvent ValidationError(Me, vr.ErrorMessage)
                    ' Clears the guard so the user can correct the choice and commit again.
                    Me._editorFinished = False
                    Exit Function
                End If
            End If

            'End of validation - raise an event to inform the parent
            'that the editor has finished
            RaiseEvent EditFinished(Me)
            Me._editorFinished = False
            Return True
        End If
    End Function

    Public Sub CancelEdit() Implements ICustomEditor.CancelEdit
        If Me._editorFinished = False Then
            Me._editorFinished = True

            ' Only the text is reverted; the condition is left untouched because EndEdit never
            ' wrote to it.
            Text = Me._originalText

            'End of validation - raise an event to inform the parent
            'that the editor has finished
            RaiseEvent EditFinished(Me)
            Me._editorFinished = False
        End If
    End Sub

#Region " ICustomEditorHasDataSource "

    ''' <summary>
    ''' Shadows the base list-binding properties so they also satisfy ICustomEditorHasDataSource,
    ''' passing straight through to the combo box.
    ''' </summary>
    Public Overloads Property DataSource() As Object Implements ICustomEditorHasDataSource.DataSource
        Get
            Return MyBase.DataSource
        End Get
        Set(ByVal Value As Object)
            MyBase.DataSource = Value
        End Set
    End Property

    Public Overloads Property DisplayMember() As String Implements ICustomEditorHasDataSource.DisplayMember
        Get
            Return MyBase.DisplayMember
        End Get
        Set(ByVal Value As String)
            MyBase.DisplayMember = Value
        End Set
    End Property

    Public Overloads Property ValueMember() As String Implements ICustomEditorHasDataSource.ValueMember
        Get
            Return MyBase.ValueMember
        End Get
        Set(ByVal Value As String)
            MyBase.ValueMember = Value
        End Set
    End Property

#End Region

#Region " Dropdown width sizing "

    <System.ComponentModel.DefaultValue(True)> _
    Public Property AutosizeDropdown() As Boolean
        Get
            Return _AutosizeDropdown
        End Get
        Set(ByVal Value As Boolean)
            _AutosizeDropdown = Value
        End Set
    End Property
    Private ddWidthSet As Boolean
    Private _AutosizeDropdown As Boolean = True
    Protected Overrides Sub OnDropDown(ByVal e As System.EventArgs)
        ' The width only grows because the loop starts from the current DropDownWidth. For
        ' example, with DropDownWidth 121, a longest item of 150 px, 10 items, MaxDropDownItems 8
        ' and a 17 px scrollbar, the width becomes 167.
        If Not ddWidthSet AndAlso Me.AutosizeDropdown() Then
            Dim w As Integer
            Dim ww As Integer
            w = Me.DropDownWidth
            Dim g As System.Drawing.Graphics = Me.CreateGraphics
            Dim f As System.Drawing.Font = Me.Font
            Dim sw As Integer

            sw = 0
            'If the dropdown will require a vertical scrollbar
            'we must add that to the DropDownWidth to avoid it
            'obscuring the item text
            If Items.Count > MaxDropDownItems Then sw = SystemInformation.VerticalScrollBarWidth
            Dim o As Object
            For Each o In Items
                ' GetItemText honours DisplayMember, so bound items are measured by the caption
                ' the user actually sees.
                ww = CInt(g.MeasureString(MyBase.GetItemText(o), f).Width) + sw
                If w < ww Then w = ww
            Next
            g.Dispose()
            Me.DropDownWidth = w
        End If
        MyBase.OnDropDown(e)
    End Sub

#End Region

End Class
End Namespace
