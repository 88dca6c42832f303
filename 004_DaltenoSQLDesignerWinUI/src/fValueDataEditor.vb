' Hosts a dialog for choosing where a field's value options come from: typed in by the user, a
' static option list, a query result or a data table. Setting Value loads a cValueData, picks its
' type and fills the matching panel. The radio button handlers then show the panel for the
' selected type and record it in _uiValueDatatype. On OK, ValidateOnExit checks that panel's input
' and writes it back to the same cValueData before the form is hidden.
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.Engine.Common

Public Class fValueDataEditor
    Inherits fEditorBase

    ''' <summary>
    ''' The object being edited; ValidateOnExit writes to it directly, and it is returned by Value.
    ''' </summary>
    Private _valueData As cValueData
    ''' <summary>
    ''' The type chosen in the UI; it reaches _valueData.ValueDataType only when ValidateOnExit
    ''' succeeds.
    ''' </summary>
    Private _uiValueDatatype As ValueDataTypes

    ''' <summary>
    ''' Rows of the static option list, taken from the edited object's StaticOptionView and bound to
    ''' grd_SOL.
    ''' </summary>
    Private _dv_SOL As DataView
    ''' <summary>
    ''' The cell that was current before the latest move in grd_SOL; GridCellChanged checks it once
    ''' the user leaves it.
    ''' </summary>
    Private _lastGridCell As DataGridCell

    Private _ValueDataDefinition As String
    Private _ValueDataValueID As String
    Private _ValueDataValueDisp As String

#Region " Properties "

    Public Overrides Property Value() As Object
        Get
            Return _valueData
        End Get
        Set(ByVal Value As Object)
            _valueData = Value

            _uiValueDatatype = _valueData.ValueDataType

            _ValueDataDefinition = _valueData.ValueDataDefinition
            _ValueDataValueID = _valueData.ValueDataValueID
            _ValueDataValueDisp = _valueData.ValueDataValueDisp

            ' A ComboEdit editor cannot use user-supplied values, so that option is disabled and a
            ' stored UserSupplied type is shown as a static option list instead.
            If _valueData.Field.ValueEditorData.ValueEditorType = ValueEditorTypes.ComboEdit Then
                rad_UserSupplied.Enabled = False
                If _uiValueDatatype = ValueDataTypes.UserSupplied Then _uiValueDatatype = ValueDataTypes.StaticOptionList
            Else
                rad_UserSupplied.Enabled = True
            End If

            Select Case _uiValueDatatype
                Case ValueDataTypes.UserSupplied
                    rad_UserSupplied.Checked = True

                Case ValueDataTypes.DataTableList
                    Me.txt_DTL_DataTable.Text = _valueData.ValueDataDefinition
                    Me.txt_DTL_KeyColumn.Text = _valueData.ValueDataValueID
                    Me.txt_DTL_DisplayColumn.Text = _valueData.ValueDataValueDisp
                    rad_DataTableList.Checked = True

                Case ValueDataTypes.QueryResultList
                    Me.txt_QRL_SQL.Text = _valueData.ValueDataDefinition
                    Me.txt_QRL_ID.Text = _valueData.ValueDataValueID
                    Me.txt_QRL_Display.Text = _valueData.ValueDataValueDisp
                    rad_QueryResultList.Checked = True

                Case ValueDataTypes.StaticOptionList
                    _dv_SOL = _valueData.StaticOptionView
                    rad_StaticOptionList.Checked = True
                    ' The grid is built only once; rad_StaticOptionList_CheckedChanged applies the
                    ' same check, so either path may come first.
                    If Me.grd_SOL.DataSource Is Nothing Then SetupStaticOptionListGrid()
            End Select
        End Set
    End Property

#End Region

#Region " Private "

    ''' <summary>
    ''' Binds the option rows and maps two text columns to the ID and Display columns of the view,
    ''' each half the grid width less 9; for a width of 370 that is CInt(185) - 9 = 176.
    ''' </summary>
    Private Sub SetupStaticOptionListGrid()
        Me.grd_SOL.DataSource = _dv_SOL

        Dim tsBase As New DataGridTableStyle
        Dim tcID As New DataGridTextBoxColumn
        Dim tcDisp As New DataGridTextBoxColumn

        tsBase.RowHeadersVisible = False

        tcID.MappingName = "ID"
        tcID.HeaderText = "Database Value"
        tcID.NullText = String.Empty
        tcID.Width = CInt(Me.grd_SOL.Width / 2) - 9

        tcDisp.MappingName = "Display"
        tcDisp.HeaderText = "Display Value"
        tcDisp.NullText = String.Empty
        tcDisp.Width = CInt(Me.grd_SOL.Width / 2) - 9

        tsBase.GridColumnStyles.AddRange(New DataGridColumnStyle() {tcID, tcDisp})
        Me.grd_SOL.TableStyles.Add(tsBase)
    End Sub

    ''' <summary>
    ''' Before _lastGridCell moves on, the cell just left is checked. Rows at or past the table's
    ''' row count are skipped, which leaves out the grid's new-row line. Text that IsNullTextToken
    ''' matches is replaced with NullValueToken.
    ''' </summary>
    Private Sub GridCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grd_SOL.CurrentCellChanged
        ' If lastgridcell had been the NewRowCell, then make sure the value was filled propperly
        If _lastGridCell.RowNumber < _dv_SOL.Table.Rows.Count AndAlso Not Me.grd_SOL(_lastGridCell.RowNumber, _lastGridCell.ColumnNumber) Is DBNull.Value Then
            If IsNullTextToken(CStr(grd_SOL(_lastGridCell.RowNumber, _lastGridCell.ColumnNumber))) Then
                grd_SOL(_lastGridCell.RowNumber, _lastGridCell.ColumnNumber) = NullValueToken
            End If
        End If

        _lastGridCell = Me.grd_SOL.CurrentCell
    End Sub

    ''' <summary>
    ''' Moves the given panel to the shared spot and raises it above the others; the other panels
    ''' stay visible underneath it.
    ''' </summary>
    Private Sub SwapPanels(ByVal pnl As Panel)
        pnl.Location = New Point(160, 10)
        pnl.Size = New Size(370, 190)
        pnl.Visible = True
        pnl.BringToFront()
    End Sub

    Private Sub btn_QRL_BuildQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Not Yet Implemented", MsgBoxStyle.Information)
    End Sub

#End Region

#Region " User Interface Events "

    ''' <summary>
    ''' Each radio handler shows its panel and records its type, so the last checked option decides
    ''' what ValidateOnExit checks.
    ''' </summary>
    Private Sub rad_UserSupplied_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rad_UserSupplied.CheckedChanged
        SwapPanels(Me.pnl_UserSupplied)
        _uiValueDatatype = ValueDataTypes.UserSupplied
    End Sub

    Private Sub rad_StaticOptionList_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rad_StaticOptionList.CheckedChanged
        If Me.grd_SOL.DataSource Is Nothing Then
            _dv_SOL = _valueData.StaticOptionView
            SetupStaticOptionListGrid()
        End If
        SwapPanels(Me.pnl_StaticOptionList)
        _uiValueDatatype = ValueDataTypes.StaticOptionList
    End Sub

    Private Sub rad_QueryResultList_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rad_QueryResultList.CheckedChanged
        SwapPanels(Me.pnl_QueryResultList)
        _uiValueDatatype = ValueDataTypes.QueryResultList
    End Sub

    Private Sub rad_DataTableList_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rad_DataTableList.CheckedChanged
        SwapPanels(Me.pnl_DataTableList)
        _uiValueDatatype = ValueDataTypes.DataTableList
    End Sub

    ''' <summary>
    ''' The dialog stays open when validation fails, so the user can correct the input.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        If Not ValidateOnExit(True) Then Exit Sub
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

#End Region

    ''' <summary>
    ''' Only the branch for the chosen type runs. Each failure path returns False before
    ''' ValidateOnExit writes the type back. DisplayMessage decides whether the reason is shown.
    ''' </summary>
    Private Function ValidateOnExit(ByVal DisplayMessage As Boolean) As Boolean
        'this sub returns TRUE when the validation passes
        'it seems reversed but helps here to just exit when failing vs when passing

        Select Case _uiValueDatatype
            Case ValueDataTypes.UserSupplied
                ' The user-supplied type keeps no definition, so all three stored strings are
                ' cleared.
                _valueData.ValueDataDefinition = String.Empty
                _valueData.ValueDataValueID = String.Empty
                _valueData.ValueDataValueDisp = String.Empty

            Case ValueDataTypes.StaticOptionList
                ' Detaches the grid while rows are changed and removed; every failure path below
                ' rebinds it so the user can keep editing.
                Me.grd_SOL.DataSource = Nothing

                Dim i As Int32
                Dim sVals() As String

                ' Runs backward so removing row i does not move rows that have not been checked
                ' yet. A row whose ID plus Display trims to nothing, such as ID " " with an empty
                ' Display, is dropped.
                For i = _dv_SOL.Table.Rows.Count - 1 To 0 Step -1
                    If _dv_SOL.Table.Rows(i)("ID") Is DBNull.Value Then _dv_SOL.Table.Rows(i)("ID") = String.Empty
                    If _dv_SOL.Table.Rows(i)("Display") Is DBNull.Value Then _dv_SOL.Table.Rows(i)("Display") = String.Empty

                    If Len(Trim(_dv_SOL.Table.Rows(i)("ID").ToString() & _dv_SOL.Table.Rows(i)("Display").ToString())) = 0 Then
                        _dv_SOL.Table.Rows.Remove(_dv_SOL.Table.Rows(i))
                    End If
                Next

                If _dv_SOL.Table.Rows.Count = 0 Then
                    Me.grd_SOL.DataSource = _dv_SOL
                    If DisplayMessage Then MsgBox("You must provide one or more valid rows of value options to ensure a valid value options list.", MsgBoxStyle.Critical, "Invalid Values")
                    Return False
                End If

                ' Sorting by ID puts equal keys next to each other, so one pass over neighbours
                ' finds duplicates. For IDs "b", "a", "b" the view reads a, b, b, and the check
                ' fails at i = 2. The comparison is on trimmed text.
                _dv_SOL.Sort = "ID"
                _dv_SOL.RowFilter = "ID = '0'"
                _dv_SOL.RowFilter = String.Empty

                For i = 1 To _dv_SOL.Table.Rows.Count - 1
                    If Trim(CStr(_dv_SOL(i)("ID"))) = Trim(CStr(_dv_SOL(i - 1)("ID"))) Then
                        Me.grd_SOL.DataSource = _dv_SOL
                        If DisplayMessage Then MsgBox(String.Format("The value {0} appears in the Key Value column of two or more value lookup rows. Key Value columns must be unique in a lookup list.", Trim(CStr(_dv_SOL(i)("ID")))), MsgBoxStyle.Critical, "Invalid Values")
                        Return False
                    End If
                Next

                ' The packed string follows table order, not the sorted view order.
                ReDim sVals(_dv_SOL.Table.Rows.Count - 1)

                For i = 0 To _dv_SOL.Table.Rows.Count - 1
                    If IsNullTextToken(CStr(_dv_SOL.Table.Rows(i)("ID"))) Then _dv_SOL.Table.Rows(i)("ID") = NullValueToken
                    If IsNullTextToken(CStr(_dv_SOL.Table.Rows(i)("Display"))) Then _dv_SOL.Table.Rows(i)("Display") = NullValueToken

                    ' Each row is packed as ID, ChrW(18), Display. Rows are then joined with
                    ' ChrW(20), so rows (1, Yes) and (2, No) become "1" & ChrW(18) & "Yes" &
                    ' ChrW(20) & "2" & ChrW(18) & "No".
                    sVals(i) = CStr(_dv_SOL.Table.Rows(i)("ID")) & ChrW(18) & CStr(_dv_SOL.Table.Rows(i)("Display"))
                Next

                ' For this type the key and display fields hold the column names of the option
                ' view rather than user input.
                _valueData.ValueDataValueID = "ID"
                _valueData.ValueDataValueDisp = "Display"
                _valueData.ValueDataDefinition = Join(sVals, ChrW(20))

            Case ValueDataTypes.QueryResultList
                ' Blank checks trim the text, but the untrimmed text is what gets stored.
                If Len(Me.txt_QRL_SQL.Text.Trim()) = 0 Then
                    If DisplayMessage Then MsgBox("A valid SQL statement must be provided for this property to provide a valid value options list.", MsgBoxStyle.Critical, "Invalid Values")
                    Return False
                ElseIf Len(Me.txt_QRL_ID.Text.Trim()) = 0 OrElse Len(Me.txt_QRL_Display.Text.Trim()) = 0 Then
                    If DisplayMessage Then MsgBox("Valid Column names must be specified for both the Key and Display Columns.", MsgBoxStyle.Critical, "Invalid Column Names")
                    Return False
                Else
                    _valueData.ValueDataDefinition = Me.txt_QRL_SQL.Text
                    _valueData.ValueDataValueID = Me.txt_QRL_ID.Text
                    _valueData.ValueDataValueDisp = Me.txt_QRL_Display.Text
                End If

            Case ValueDataTypes.DataTableList
                ' TextLength counts spaces, so text made only of spaces passes this check unlike
                ' the query-list check above.
                If Me.txt_DTL_DataTable.TextLength = 0 OrElse _
                   Me.txt_DTL_KeyColumn.TextLength = 0 OrElse _
                   Me.txt_DTL_DisplayColumn.TextLength = 0 Then
                    Me.grd_SOL.DataSource = _dv_SOL
                    If DisplayMessage Then MsgBox("All values on this property page must be completed to establish a valid Value Option List.", MsgBoxStyle.Critical, "Invalid Values")
                    Return False
                Else
                    _valueData.ValueDataDefinition = Me.txt_DTL_DataTable.Text
                    _valueData.ValueDataValueID = Me.txt_DTL_KeyColumn.Text
                    _valueData.ValueDataValueDisp = Me.txt_DTL_DisplayColumn.Text
                End If
        End Select

        ' Reached only after the chosen type's input passed, so the stored type always matches the
        ' data just written.
        _valueData.ValueDataType = _uiValueDatatype

        Return True
    End Function

    Private Sub Cancelchanges()
    End Sub

    ''' <summary>
    ''' Hides rather than closes, so the form and the cValueData it holds stay available to the
    ''' caller, which can read DialogResult.
    ''' </summary>
    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Cancelchanges()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Closing runs Cancelchanges only when DialogResult is Cancel; a cancel by button therefore
    ''' calls it twice if the form is closed afterwards.
    ''' </summary>
    Private Sub fValueDataEditor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            Cancelchanges()
        End If
    End Sub

End Class
