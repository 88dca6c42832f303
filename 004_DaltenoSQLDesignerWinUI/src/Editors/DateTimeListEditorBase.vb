' Popup editor whose dropdown is a DateTimeListBase and which edits a condition's whole value list
' rather than one entry. Format, OutputFormat and ShowUpDown forward to the popup control, so they
' act on whatever dtl holds. Assigning Condition loads ConditionValues and keeps the array as a
' snapshot. EndEdit writes the editor's Value and its display text back to the condition, and
' CancelEdit restores the snapshot. Popup requests, keys and focus events all route into those two
' methods.
Imports System.ComponentModel
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.WinUI.Editors.PopupControl

Namespace Editors

    <ToolboxItem(False)> _
    Partial Public Class DateTimeListEditorBase
        Inherits PopupEditor
        Implements ICustomEditor

        Private _endEditMode As EndEditModes
        Private _condition As cCondition
        Private _conditionIndex As Integer
        Private _editorFinished As Boolean
        ''' <summary>
        ''' Array reference taken from the condition on assignment, used both for change detection
        ''' and by CancelEdit.
        ''' </summary>
        Private _originalValue As String()
        Private dtl As DateTimeListBase

        Public Sub New()
            MyBase.new()
            dtl = New DateTimeListBase
            Me.PopupControl = dtl
        End Sub

        ''' <summary>
        ''' Lets callers set the display and storage formats at creation; the parameterless
        ''' constructor leaves them to the properties.
        ''' </summary>
        Public Sub New(ByVal format As String, ByVal outputFormat As String)
            MyBase.New()
            dtl = New DateTimeListBase
            Me.PopupControl = dtl
            dtl.Format = format
            dtl.OutputFormat = outputFormat
        End Sub

#Region " ICustomEditor Implementation - Edit logic ''Design logic in DateTimelist code editor'' "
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

#Region " ICustomEditor Implementation "
        Public Property Condition() As cCondition Implements ICustomEditor.Condition
            Get
                Return _condition
            End Get
            Set(ByVal Value As cCondition)
                _condition = Value
                Me.DataSource = Nothing
                _originalValue = _condition.ConditionValues
                Me.Value = _condition.ConditionValues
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

        Public Event EditFinished(ByVal sender As ICustomEditor) Implements ICustomEditor.EditFinished
        Public Event ValidationError(ByVal sender As ICustomEditor, ByVal message As String) Implements ICustomEditor.ValidationError

#End Region

#End Region

#Region " ICustomEditor Implementation "

        Private Sub KeyPressHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
            Select Case e.KeyChar
                Case Chr(13) 'Enter
                    Me.EndEdit()
                    e.Handled = True
                Case Chr(27) 'Esc
                    Me.CancelEdit()
                    e.Handled = True
            End Select
        End Sub

        Public Property EndEditMode() As EndEditModes Implements ICustomEditor.EndEditMode
            Get
                Return _endEditMode
            End Get
            Set(ByVal Value As EndEditModes)
                _endEditMode = Value
            End Set
        End Property

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            If _endEditMode = EndEditModes.OnLostFocus Then Me.EndEdit()
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As CancelEventArgs)
            If _endEditMode = EndEditModes.OnValidating Then
                If Not Me.EndEdit() Then e.Cancel = True
            End If
        End Sub

        Public Function EndEdit() As Boolean Implements ICustomEditor.EndEdit
            ' Returns False while the dropdown is shown or while another EndEdit or CancelEdit is
            ' running, which makes OnValidating keep focus in the editor.
            If _editorFinished OrElse Me.IsDropDownShown Then Exit Function
            _editorFinished = True

            ' The test compares array references, not contents, so any different array instance
            ' returned by Value counts as a change; display values are replaced by a
            ' single-element array holding the editor's one combined display string.
            If _originalValue IsNot CType(Me.Value, String()) Then
                _condition.ConditionValues = CType(Me.Value, String())
                _condition.DisplayConditionValues = New String() {Me.DisplayValue}
            End If

            RaiseEvent EditFinished(Me)
            _editorFinished = False
            Return True
        End Function

        Public Sub CancelEdit() Implements ICustomEditor.CancelEdit
            If _editorFinished Then Exit Sub
            _editorFinished = True
            ' Only the editor's Value is reset; the condition is left as it was, because only
            ' EndEdit writes to it.
            Me.Value = _originalValue
            RaiseEvent EditFinished(Me)
            _editorFinished = False
        End Sub

        ''' <summary>
        ''' Base-class overrides route to the same logic as the Esc and Enter keys, so the
        ''' reentrancy flag covers them too.
        ''' </summary>
        Protected Overrides Sub CancelEditRequested()
            Me.CancelEdit()
        End Sub

        Protected Overrides Sub EndEditRequested()
            Me.EndEdit()
        End Sub

#End Region

    End Class

End Namespace
