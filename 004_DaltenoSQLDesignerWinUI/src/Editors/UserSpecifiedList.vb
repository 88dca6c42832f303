' Two popup editors for list-valued fields. Each takes and returns its value as a String array
' through Value and shows a comma-joined summary through UpdateDisplayValue. MultiSelectList binds
' a checked list box to a DataTable or DataView and reports the ValueMember cell of each checked
' row. It maps database nulls to the engine's null token so that assigned values can be matched
' back to rows. UserSpecifiedList lets the user type free values into a one-column DataGrid backed
' by a private DataTable, and validates rows against the editor's Condition when the current row
' changes and in DoValidation. MultiSelectList needs DataSource set before a non-null Value,
' because assigning Value walks the data view to find the rows to check.
Imports System.ComponentModel
Imports Dalteno.SQLDesigner.Engine
Imports Dalteno.SQLDesigner.WinUI.Editors.PopupControl

Namespace Editors
    Partial Public Class MultiSelectList
        Inherits PopupFormBase

        ''' <summary>
        ''' View whose row order is assumed to match the list box item order, since the Value setter
        ''' checks items by row position.
        ''' </summary>
        Private _DataSource As DataView
        Private _value() As String
        ''' <summary>
        ''' Re-entrancy guard shared by the Value setter and the ItemCheck handler, so that
        ''' programmatic check changes neither recurse nor refresh the display once per item.
        ''' </summary>
        Private _skipItemCheckProcessing As Boolean

        Public Sub New()
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
        End Sub

        Public Overrides ReadOnly Property DisplayValue As String
            Get
                ' Joins the text of each checked item with ", " and then trims the trailing
                ' separator, so checked items A and B give "A, B, " and then "A, B"; with nothing
                ' checked it returns Nothing rather than an empty string.
                Dim i As Integer
                Dim RetVal As String = Nothing
                For Each item As Object In lst_Values.CheckedItems
                    RetVal += lst_Values.GetItemText(item) + ", "
                    i = i + 1
                Next
                If RetVal Is Nothing Then
                    Return Nothing
                Else
                    Return RetVal.TrimEnd(","c, " "c)
                End If
            End Get
        End Property

        ''' <summary>
        ''' With nothing checked this returns an empty array, unlike DisplayValue, which returns
        ''' Nothing in that case.
        ''' </summary>
        Public ReadOnly Property DisplayValueArray As String()
            Get
                Dim RetVal(lst_Values.CheckedItems.Count - 1) As String
                For i As Integer = 0 To lst_Values.CheckedItems.Count - 1
                    RetVal(i) = lst_Values.GetItemText(lst_Values.CheckedItems(i))
                Next
                If RetVal Is Nothing Then
                    Return Nothing
                Else
                    Return RetVal
                End If
            End Get
        End Property

        ''' <summary>
        ''' Normalizes a cell so that stored values and assigned values compare equal: Nothing
        ''' becomes an empty string, and DBNull or any text the engine treats as null becomes the
        ''' single NullValueToken.
        ''' </summary>
        Private Function NullCorrect(obj As Object) As String
            If obj Is Nothing Then
                Return String.Empty
            ElseIf obj Is DBNull.Value OrElse Engine.Common.IsNullTextToken(CStr(obj)) Then
                Return Engine.Common.NullValueToken
            Else
                Return CStr(obj)
            End If
        End Function

        Public Overrides Property Value As Object
            Get
                ' Reads the valMember cell of each checked row in ascending index order; returns
                ' Nothing, not an empty array, when no item is checked.
                If lst_Values.CheckedItems.Count > 0 Then
                    Dim i As Integer
                    Dim RetVal(lst_Values.CheckedItems.Count - 1) As String
                    For Each idx As Integer In lst_Values.CheckedIndices
                        RetVal(i) = NullCorrect(DirectCast(lst_Values.Items(idx), DataRowView).Item(valMember))
                        i += 1
                    Next
                    Return RetVal
                Else
                    Return Nothing
                End If
            End Get
            Set(value As Object)
                If value Is Nothing OrElse TypeOf value Is String() Then
                    _value = CType(value, String())
                    Try
                        ' Set while all checks are cleared and reapplied, so the ItemCheck handler
                        ' does not update the display for each item. The display is updated once
                        ' at the end. The checked indices are copied, since unchecking changes
                        ' them and Mono's collection is enumerated live.
                        _skipItemCheckProcessing = True
                        For Each i As Integer In New ArrayList(lst_Values.CheckedIndices)
                            lst_Values.SetItemCheckState(i, Windows.Forms.CheckState.Unchecked)
                        Next
                        If _value IsNot Nothing Then
                            Dim idx As Integer
                            Dim itemIndex As Integer
                            ' Walks the view in row order with a parallel item index, so a row
                            ' whose normalized value appears anywhere in the array is checked at
                            ' the same position. For example, value {"A","B"} over rows A, C, B
                            ' checks items 0 and 2.
                            For Each row As DataRowView In _DataSource
                                idx = Array.IndexOf(_value, NullCorrect(row(valMember)))
                                If idx > -1 Then
                                    lst_Values.SetItemCheckState(itemIndex, Windows.Forms.CheckState.Checked)
                                End If
                                itemIndex += 1
                            Next
                        End If
                    Finally
                        _skipItemCheckProcessing = False
                    End Try
                    ' A single display refresh after the guard is cleared replaces the per-item
                    ' refreshes that the guard suppressed.
                    UpdateDisplayValue(DisplayValue)
                Else
                    Throw New FormatException(String.Format("Expecting string array but recieved '{0}'", TypeName(value)))
                End If
            End Set
        End Property

        Public Overrides Property DataSource As Object
            Get
                Return _DataSource
            End Get
            Set(value As Object)
                ' A DataTable is reduced to its DefaultView so the Value setter can always
                ' enumerate DataRowView items; anything other than a table, a view or Nothing is
                ' rejected.
                If TypeOf value Is DataTable Then
                    _DataSource = DirectCast(value, DataTable).DefaultView

                ElseIf TypeOf value Is DataView Then
                    _DataSource = DirectCast(value, DataView)

                ElseIf value Is Nothing Then
                    _DataSource = Nothing
                Else
                    Throw New FormatException(String.Format("Expecting DataTable or DataView but recieved '{0}'", TypeName(value)))

                End If
                lst_Values.DisplayMember = dispMember
                lst_Values.ValueMember = valMember
                ' A fresh BindingContext gives the list its own currency manager, so its position
                ' is not shared with other controls bound to the same source.
                lst_Values.BindingContext = New BindingContext()
                lst_Values.DataSource = value
            End Set
        End Property

        Private Sub lst_Values_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lst_Values.ItemCheck
            ' ItemCheck fires before the new state is applied, so the state is set here explicitly
            ' to make CheckedItems, and therefore DisplayValue, reflect it. The guard stops the
            ' ItemCheck raised by that call from re-entering.
            If Not _skipItemCheckProcessing Then
                Try
                    _skipItemCheckProcessing = True
                    lst_Values.SetItemCheckState(e.Index, e.NewValue)
                    UpdateDisplayValue(DisplayValue)
                Finally
                    _skipItemCheckProcessing = False
                End Try
            End If
        End Sub

        Public Overrides Property DisplayMember As String
            Get
                Return MyBase.DisplayMember
            End Get
            Set(value As String)
                ' Kept in step with the list box so a later change of member takes effect on the
                ' bound list immediately.
                MyBase.DisplayMember = value
                lst_Values.DisplayMember = value
            End Set
        End Property

        Public Overrides Property ValueMember As String
            Get
                Return MyBase.ValueMember
            End Get
            Set(value As String)
                MyBase.ValueMember = value
                lst_Values.ValueMember = value
            End Set
        End Property

        Private Sub KeyDownHandler(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown, lst_Values.KeyDown
            Select Case e.KeyCode
                ' Tab, Enter and Escape all close the popup; other keys fall through to the list.
                Case Keys.Tab, Keys.Enter, Keys.Escape
                    Me.Hide()
                Case Else

            End Select

        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            ' Tab is normally consumed for focus navigation before any KeyDown is raised, so it is
            ' routed to KeyDownHandler here as well.
            If msg.Msg = 256 AndAlso keyData = Keys.Tab Then
                KeyDownHandler(Me, New KeyEventArgs(keyData))
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function
    End Class

    Partial Public Class UserSpecifiedList
        Inherits PopupFormBase

        Dim _value() As String
        ''' <summary>
        ''' Backing table recreated on every Value assignment; its name "Table" and column "Value"
        ''' must match the style mapping names set in the constructor.
        ''' </summary>
        Dim dtbl As DataTable
        ''' <summary>
        ''' Index of the row last known to be valid, used to move the current cell back when leaving
        ''' a row fails validation.
        ''' </summary>
        Private _oldCurrentRow As Integer
        ''' <summary>
        ''' The grid's own scroll bars, found among its child controls, so the column can be resized
        ''' when the vertical bar appears or disappears.
        ''' </summary>
        Private _GridVScrollBar As VScrollBar
        Private _GridHScrollBar As HScrollBar

        Public Event ValidationError(ByVal sender As Engine.Common.ICustomEditor, ByVal Message As String)


        Public Sub New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Dim ts As New DataGridTableStyle
            ' Mapping name matches the DataTable name used in the Value setter, otherwise the grid
            ' would ignore this style and its column.
            ts.MappingName = "Table"
            ts.RowHeaderWidth = 10
            DataGrid1.RowHeaderWidth = 15
            For Each ctl As Control In DataGrid1.Controls
                If TypeOf ctl Is VScrollBar Then
                    _GridVScrollBar = DirectCast(ctl, VScrollBar)
                    AddHandler _GridVScrollBar.VisibleChanged, AddressOf GridScrollVisibleChanged
                ElseIf TypeOf ctl Is HScrollBar Then
                    _GridHScrollBar = DirectCast(ctl, HScrollBar)
                End If
            Next
            ' Create text column style
            Dim TextCol As New DataGridTextBoxColumn()
            With TextCol
                .MappingName = "Value"
                .NullText = ""
                .HeaderText = "Enter Value"
                .Width = DataGrid1.Width - 40
            End With

            ts.AllowSorting = False

            ' Connect the table and column styles to the DataGrid control.
            ts.GridColumnStyles.Add(TextCol)
            DataGrid1.TableStyles.Add(ts)
            ' Replaces the provisional width set above with one computed from the client area and
            ' the scroll bar state.
            ResizeColumn()
        End Sub

        Public Overrides ReadOnly Property DisplayValue As String
            Get
                ' Reads through the Value getter, so the summary reflects what is currently in the
                ' table, for example "x, y"; an editor never assigned a value gives an empty
                ' string.
                Dim RetVal() As String = DirectCast(Value, String())
                If RetVal Is Nothing Then
                    Return String.Empty
                Else
                    Return String.Join(", ", RetVal)
                End If
            End Get
        End Property

        Public Overrides Property Value As Object
            Get
                ' Rebuilds the array from the table each time, turning DBNull cells into empty
                ' strings.
                If dtbl IsNot Nothing Then
                    ReDim _value(dtbl.Rows.Count - 1)
                    For i As Integer = 0 To dtbl.Rows.Count - 1
                        If dtbl.Rows(i)(0) Is DBNull.Value Then
                            _value(i) = ""
                        Else
                            _value(i) = CStr(dtbl.Rows(i)(0))
                        End If
                    Next
                    Return _value
                Else
                    Return Nothing
                End If
            End Get
            Set(value As Object)
                If value Is Nothing OrElse TypeOf value Is String() Then


                    _value = CType(value, String())
                    ' Each assignment builds a new table and rebinds the grid, discarding any rows
                    ' typed before.
                    dtbl = New DataTable("Table")
                    dtbl.Columns.Add("Value", GetType(String))

                    If _value IsNot Nothing Then
                        Dim row As DataRow
                        For i As Integer = 0 To UBound(_value)
                            row = dtbl.NewRow
                            row(0) = _value(i)
                            dtbl.Rows.Add(row)
                        Next
                    End If
                    DataGrid1.DataSource = dtbl

                    UpdateDisplayValue(DisplayValue)
                Else
                    Throw New FormatException(String.Format("Expecting string array but recieved '{0}'", TypeName(value)))
                End If
            End Set
        End Property

        Private Sub DataGrid1_CurrentCellChanged(sender As Object, e As System.EventArgs) Handles DataGrid1.CurrentCellChanged
            Dim currRow As Integer = DataGrid1.CurrentCell.RowNumber
            ' Nothing is validated when the cell moves within the same row, or when the row being
            ' left no longer exists, for example after an empty row was deleted.
            If _oldCurrentRow = DataGrid1.CurrentCell.RowNumber OrElse dtbl.Rows.Count - 1 < _oldCurrentRow Then
                Return
            End If
            If _validateRow(_oldCurrentRow) Then
                _oldCurrentRow = DataGrid1.CurrentCell.RowNumber
            Else
                ' Validation failed, so the cursor is returned to the offending row and the user
                ' must correct it before moving on.
                DataGrid1.CurrentCell = New DataGridCell(_oldCurrentRow, 0)
            End If
        End Sub

        Public Overrides Function DoValidation() As Boolean
            ' Commits any in-progress cell edit to the table first, since otherwise text still
            ' being typed would not be seen by the row checks below.
            DataGrid1.BindingContext(DataGrid1.DataSource).EndCurrentEdit()
            Dim c As DataGridColumnStyle = DataGrid1.TableStyles(0).GridColumnStyles(0)
            DataGrid1.EndEdit(c, DataGrid1.CurrentRowIndex, False)

            ' Iterates from the last row because _validateRow may delete the row; as rows added
            ' here are never accepted, Delete removes them at once and shifts only later indices.
            ' With rows 0 to 2 and row 2 empty, rows 1 and 0 still keep their indices.
            For row As Integer = dtbl.Rows.Count - 1 To 0 Step -1
                If Not _validateRow(row) Then
                    DataGrid1.CurrentCell = New DataGridCell(row, 0)
                    Return False
                End If
            Next row
            Return True
        End Function

        Private Function _validateRow(ByVal row As Integer) As Boolean
            Dim tmp As Object = Nothing
            Dim OK As Boolean
            Try
                ' Reading past the last row, such as the grid's new-row line, throws and is
                ' treated as nothing to validate.
                tmp = DataGrid1(row, 0)
                OK = True
            Catch ex As IndexOutOfRangeException
                OK = False
            End Try
            If OK Then
                If tmp Is DBNull.Value OrElse String.IsNullOrEmpty(DataGrid1(row, 0).ToString()) Then
                    ' Empty entries count as valid and are removed instead of being reported.
                    CType(dtbl.Rows(row), DataRow).Delete()
                    Return True
                End If

                ' Each entry is checked against the Condition of the owning editor; a passing
                ' result may carry a normalized NewValue that replaces the typed text.
                Dim vr As Engine.Common.ValidationResult = Engine.Common.Validate(CType(PopupEditor, Engine.Common.ICustomEditor).Condition, DataGrid1(row, 0).ToString)
                If vr.Passed Then
                    If vr.NewValue IsNot Nothing Then
                        dtbl.Rows(row)(0) = vr.NewValue
                    End If
                    Return True
                Else
                    ' The popup is held open while ValidationError handlers run, for instance
                    ' while they show a message, and then released.
                    PreventClose = True
                    RaiseEvent ValidationError(PopupEditor, vr.ErrorMessage)
                    PreventClose = False
                    Return False
                End If
            End If
            Return True
        End Function

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            ' Mono's grid starts a new row only when the current cell moves onto it, not on an empty
            ' table it was bound to, so the first value typed would be dropped.
            If Visible AndAlso dtbl.Rows.Count = 0 AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then
                DataGrid1.CurrentCell = New DataGridCell(0, 0)
            End If
        End Sub

        Private Sub DataGrid1_GotFocus(sender As Object, e As System.EventArgs) Handles DataGrid1.GotFocus
            ' Focus is handed to the parent form through the owning editor whenever the grid
            ' receives it.
            PopupEditor.FocusParentForm()
        End Sub

        Private Sub GridScrollVisibleChanged(sender As Object, e As EventArgs)
            ResizeColumn()
        End Sub

        ''' <summary>
        ''' The single column is sized to fill the client width minus the row header width, a
        ''' 14-pixel margin and, when visible, the vertical scroll bar. With a client width of 200,
        ''' a vertical bar of 17 and a header of 10, the column gets 159. The horizontal bar is
        ''' hidden in both cases.
        ''' </summary>
        Private Sub ResizeColumn()
            Dim c As DataGridColumnStyle = DataGrid1.TableStyles(0).GridColumnStyles(0)
            Dim rowHeaderWdith As Integer = DataGrid1.TableStyles(0).RowHeaderWidth
            Dim fudge As Integer = 14
            If _GridVScrollBar IsNot Nothing AndAlso _GridVScrollBar.Visible Then
                c.Width = DataGrid1.ClientSize.Width - _GridVScrollBar.Width - rowHeaderWdith - fudge
                If _GridHScrollBar IsNot Nothing Then
                    _GridHScrollBar.Visible = False
                End If
            Else
                c.Width = DataGrid1.ClientSize.Width - rowHeaderWdith - fudge
                If _GridHScrollBar IsNot Nothing Then
                    _GridHScrollBar.Visible = False
                End If
            End If
        End Sub
    End Class

End Namespace
