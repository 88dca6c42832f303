Imports System.Windows.Forms
Imports System.Data


Public Class fDBParamSpec

    ''' <summary>
    ''' The cell that was current before the latest CurrentCellChanged. The handler reads the
    ''' previous cell's row and column from it, so it must be updated only after that handler
    ''' has read it.
    ''' </summary>
    Dim _lastGridCell As DataGridCell

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Sub SetupGrid(ByVal dvDataSource As DataView)
        Dim gtsParams As New DataGridTableStyle
        Dim dgNameCol As New DataGridTextBoxColumn
        Dim dgValCol As New DataGridTextBoxColumn
        Dim dgNullChk As New CustomBooleanCol

        gtsParams.RowHeadersVisible = False
        ' The style applies only if this matches the name of the table behind the bound view.
        gtsParams.MappingName = "Params"

        dgNameCol.MappingName = "PARAMETER_NAME"
        dgNameCol.HeaderText = "Parameter"
        dgNameCol.ReadOnly = True
        ' With a 440-wide grid, CInt(440 / 3) is 147, so Parameter gets 2 * 147 - 39 = 255, Value
        ' gets 147 - 39 = 108, and Null gets 30.
        dgNameCol.Width = (2 * CInt(dg_Param.Width / 3)) - 9 - 30

        dgValCol.MappingName = "Value"
        dgValCol.HeaderText = "Value"
        dgValCol.Width = CInt(dg_Param.Width / 3) - 9 - 30
        dgValCol.NullText = String.Empty
        dgValCol.ReadOnly = False

        dgNullChk.MappingName = "Null"
        dgNullChk.HeaderText = "Null"
        dgNullChk.Width = 30
        dgNullChk.ReadOnly = False

        gtsParams.GridColumnStyles.AddRange(New DataGridColumnStyle() {dgNameCol, dgValCol, dgNullChk})
        dg_Param.TableStyles.Add(gtsParams)

        ' Set up our column mappings for the datatable
        Dim arrAllowedCols As String() = New String() {"PARAMETER_NAME", "Value", "Null"}
        Dim intLoop As Integer
        ' This changes the caller's table itself. Every column other than these three is marked
        ' Hidden.
        For intLoop = 0 To dvDataSource.Table.Columns.Count - 1
            If Array.IndexOf(arrAllowedCols, dvDataSource.Table.Columns(intLoop).ColumnName) = -1 Then
                dvDataSource.Table.Columns(intLoop).ColumnMapping = Data.MappingType.Hidden
            End If
        Next

        ' Set the data source for the grid contrl
        dg_Param.DataSource = dvDataSource

        ' Until this handler is attached, the Null column allows editing on every row.
        AddHandler dgNullChk.DatagridDisableCell, AddressOf CellDisableProc

    End Sub

    Private Sub CellDisableProc(ByVal sender As Object, ByVal e As CustomBooleanCol.DataGridDisableCellEventArgs)
        ' A Null cell holding DBNull is not editable. True or False is.
        If dg_Param.Item(e.Row, 2) Is DBNull.Value Then
            e.Enabled = False
        Else
            e.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Writing to cells and resetting CurrentCell below raise this event again. dg_Param.Tag guards
    ''' against that re-entry. Both early exits come before Tag is set, so Tag is never left set.
    ''' </summary>
    Private Sub GridCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dg_Param.CurrentCellChanged
        ' This handler deals with un-ticking the null checkbox when a value
        ' has been entered into the corresponding values column. This is a
        ' 1 click operation, as the value and null checkboxes are on the same
        ' cell, hence CurrentCellChanged also catches checkbox events

        ' Lets see if we are coming out of the last row, and that therefore
        ' we don't want to excute this handler
        If _lastGridCell.RowNumber >= CType(dg_Param.DataSource, DataView).Table.Rows.Count Then
            _lastGridCell = dg_Param.CurrentCell
            Exit Sub
        End If

        ' Determine if we are recursing ...
        If Not dg_Param.Tag Is Nothing Then Exit Sub

        ' Determine which cell we are moving to
        Dim newCell As DataGridCell = dg_Param.CurrentCell

        ' Prevent recursion
        dg_Param.Tag = "noRecurse"

        ' Determine which cell we were on ...
        ' and act accordingly
        Select Case _lastGridCell.ColumnNumber
            ' Null was ticked, so the value is cleared.
            Case 2
                ' We are leaving the chk column, but if we set the chkMull to false, then
                ' it implies that there is a value to work with, hence a value should be present,
                ' however, in this grid, that value has to be explicitly typed
                ' into the cell. This event catches this situation
                If dg_Param.Item(_lastGridCell.RowNumber, 2) IsNot DBNull.Value AndAlso CType(dg_Param.Item(_lastGridCell.RowNumber, 2), Boolean) Then
                    ' Clear the value
                    dg_Param.Item(_lastGridCell.RowNumber, 1) = DBNull.Value
                End If
            ' A non-empty value was typed, so the Null tick is cleared.
            Case 1
                ' This damned event gets called for a bunch of reasons other than just 'CurrentCellChanged'
                ' so we need to catch this other case as well ...
                If dg_Param.Item(_lastGridCell.RowNumber, 1) IsNot DBNull.Value AndAlso Len(CStr(dg_Param.Item(_lastGridCell.RowNumber, 1))) > 0 Then
                    ' Set the chkNull to false
                    dg_Param.Item(_lastGridCell.RowNumber, 2) = False
                End If
        End Select

        ' The cell writes above can move the current cell, so the target captured earlier is
        ' restored first. Tag is cleared last.
        dg_Param.CurrentCell = newCell
        _lastGridCell = dg_Param.CurrentCell
        dg_Param.Tag = Nothing

    End Sub

    ''' <summary>
    ''' The form is hidden rather than closed, so the caller can still read the grid's data
    ''' afterwards.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        DialogResult = DialogResult.OK
        Hide()
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        DialogResult = DialogResult.Cancel
        Hide()
    End Sub

    Private Sub dg_Param_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dg_Param.KeyPress
        ' Space toggles the Null box. When the box becomes ticked, the value on the row recorded
        ' in _lastGridCell is cleared.
        If dg_Param.CurrentCell.ColumnNumber = 2 AndAlso e.KeyChar = Chr(Keys.Space) AndAlso dg_Param.Item(dg_Param.CurrentCell.RowNumber, dg_Param.CurrentCell.ColumnNumber) IsNot DBNull.Value Then
            dg_Param.Item(dg_Param.CurrentCell.RowNumber, dg_Param.CurrentCell.ColumnNumber) = Not CType(dg_Param.Item(dg_Param.CurrentCell.RowNumber, dg_Param.CurrentCell.ColumnNumber), Boolean)
            If CType(dg_Param.Item(dg_Param.CurrentCell.RowNumber, dg_Param.CurrentCell.ColumnNumber), Boolean) Then
                dg_Param.Item(_lastGridCell.RowNumber, 1) = DBNull.Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' A left click in the Null column toggles it the same way Space does.
    ''' </summary>
    Private Sub dg_Param_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dg_Param.MouseUp
        If dg_Param.CurrentCell.ColumnNumber = 2 AndAlso e.Button = MouseButtons.Left AndAlso dg_Param.Item(dg_Param.CurrentCell.RowNumber, dg_Param.CurrentCell.ColumnNumber) IsNot DBNull.Value Then
            dg_Param.Item(dg_Param.CurrentCell.RowNumber, dg_Param.CurrentCell.ColumnNumber) = Not CType(dg_Param.Item(dg_Param.CurrentCell.RowNumber, dg_Param.CurrentCell.ColumnNumber), Boolean)
            If CType(dg_Param.Item(dg_Param.CurrentCell.RowNumber, dg_Param.CurrentCell.ColumnNumber), Boolean) Then
                dg_Param.Item(_lastGridCell.RowNumber, 1) = DBNull.Value
            End If
        End If
    End Sub

End Class

' This Boolean column class will permit conditional enabling of
' any boolean cell in a datagrid when the EVENTHANDLER is declared
' within the same class as the grid declaration
Public Class CustomBooleanCol
    Inherits DataGridBoolColumn

    Public Event DatagridDisableCell(ByVal sender As Object, ByVal e As DataGridDisableCellEventArgs)
    Public Event DataGridCellEdited(ByVal sender As Object, ByVal e As EventArgs)

    Protected Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As System.Int32, ByVal bounds As System.Drawing.Rectangle, ByVal [readOnly] As System.Boolean, ByVal instantText As System.String, ByVal cellIsVisible As System.Boolean)
        Dim args As DataGridDisableCellEventArgs = Nothing
        ' DatagridDisableCellEvent is the event's backing delegate. With no handler, args stays
        ' Nothing and editing is allowed.
        If Not DatagridDisableCellEvent Is Nothing Then
            args = New DataGridDisableCellEventArgs(rowNum, Me.MappingName)
            RaiseEvent DatagridDisableCell(Me, args)
        End If
        If args Is Nothing OrElse args.Enabled Then
            MyBase.Edit(source, rowNum, bounds, [readOnly], instantText, cellIsVisible)
            ' Raised only when the edit actually went ahead.
            RaiseEvent DataGridCellEdited(Me, Nothing)
        End If
    End Sub

    Public Class DataGridDisableCellEventArgs

        Private _row As Integer
        Private _ColumnName As String
        ''' <summary>
        ''' This defaults to True, so a handler that never sets Enabled leaves the cell editable.
        ''' </summary>
        Private _enabled As Boolean = True

        Sub New(ByVal row As Integer, ByVal ColumnName As String)
            _row = row
            _ColumnName = ColumnName
        End Sub

        Public ReadOnly Property Row() As Integer
            Get
                Return _row
            End Get
        End Property

        Public ReadOnly Property ColumnName() As String
            Get
                Return _ColumnName
            End Get
        End Property

        Public Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal Value As Boolean)
                If _enabled Xor Value Then
                    _enabled = Value
                End If
            End Set
        End Property

    End Class

End Class
