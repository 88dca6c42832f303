Namespace DataGridTextBoxCombo
  ''' <summary>
  ''' A DataGrid text column that edits its cells through a drop-down list shown over the cell.
  ''' </summary>
  Public Class DataGridComboBoxColumn : Inherits DataGridTextBoxColumn

    ''' <summary>
    ''' One combo serves every row of the column; Edit moves it over whichever cell is being edited.
    ''' </summary>
    Private WithEvents _combo As New NoKeyUpCombo
    ''' <summary>
    ''' The source and row are stored by Edit because WriteBack also runs from the combo's Leave
    ''' event, which has no cell arguments.
    ''' </summary>
    Private _source As CurrencyManager
    Private _rowNum As Integer
    ''' <summary>
    ''' Commit and Leave both call WriteBack, so this flag makes the combo's text be written only
    ''' once per edit.
    ''' </summary>
    Private _editing As Boolean

    Public Sub New()
      MyBase.New()
      _combo.Visible = False
    End Sub

    Public ReadOnly Property ColumnComboBox() As NoKeyUpCombo
      Get
        Return _combo
      End Get
    End Property

    ''' <summary>
    ''' Shows the combo over the cell being edited, holding the cell's value.
    ''' </summary>
    Protected Overloads Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
      MyBase.Edit(source, rowNum, bounds, [readOnly], instantText, cellIsVisible)
      ' Read-only or hidden cells keep the base text box editing, and the combo stays hidden.
      If [readOnly] OrElse Not cellIsVisible Then Exit Sub
      _source = source
      _rowNum = rowNum
      ' The combo joins the grid's controls on the first edit; after that its Parent matches and
      ' it is not added again.
      If _combo.Parent IsNot Me.DataGridTableStyle.DataGrid Then Me.DataGridTableStyle.DataGrid.Controls.Add(_combo)
      _combo.Bounds = New Rectangle(bounds.X, bounds.Y, bounds.Width, _combo.Height)
      Dim value As Object = GetColumnValueAtRow(source, rowNum)
      Dim text As String = If(value Is Nothing OrElse value Is DBNull.Value, String.Empty, value.ToString)
      Dim index As Integer = _combo.FindStringExact(text)
      ' A DropDownList cannot hold free text, so an unmatched value sets index -1 (no selection).
      ' With other styles, a value such as "Berlin" that is not in the list is shown as typed
      ' text.
      If index >= 0 OrElse _combo.DropDownStyle = ComboBoxStyle.DropDownList Then
        _combo.SelectedIndex = index
      Else
        _combo.Text = text
      End If
      Me.TextBox.Visible = False
      _combo.Visible = True
      _combo.BringToFront()
      _combo.Focus()
      _editing = True
    End Sub

    Protected Overrides Function Commit(ByVal dataSource As CurrencyManager, ByVal rowNum As Integer) As Boolean
      WriteBack()
      Return MyBase.Commit(dataSource, rowNum)
    End Function

    Private Sub _combo_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles _combo.Leave
      WriteBack()
    End Sub

    ''' <summary>
    ''' Writes the combo's text to the edited cell and hides the combo.
    ''' </summary>
    Private Sub WriteBack()
      If Not _editing Then Exit Sub
      _editing = False
      ' An empty combo text leaves the cell's stored value unchanged.
      If _combo.Text.Length > 0 Then
        SetColumnValueAtRow(_source, _rowNum, _combo.Text)
        ' The text box is kept in step so the base Commit, which takes its value from the text
        ' box, stores the same text.
        Me.TextBox.Text = _combo.Text
      End If
      _combo.Visible = False
    End Sub

  End Class

End Namespace
