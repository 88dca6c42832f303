' Provides a popup form where the user types a list of strings into a one-column DataGrid. Value
' converts between a String() array and a DataTable named "Table" with a "Value" column. Rows are
' validated against the popup editor's condition when the current row changes and again in
' DoValidation; blank rows are deleted, and failures raise ValidationError. The column width is
' recalculated whenever the grid's vertical scrollbar appears or disappears.
Imports Dalteno.SQLDesigner.WinUI.Mini.Editors.PopupControl
Imports Dalteno.SQLDesigner.Engine.Common
Imports System.Windows.Forms


Namespace Editors
Public Class UserSpecifiedList
    Inherits PopupFormBase

    Private dtbl As DataTable
    ''' <summary>
    ''' Rebuilt from the table on every read of Value, so it only mirrors the grid as it was at the
    ''' last read.
    ''' </summary>
    Private _value As String()
    ''' <summary>
    ''' Row the user was last on; CurrentCellChanged validates this row before letting the cursor
    ''' leave it.
    ''' </summary>
    Private _oldCurrentRow As Integer
    Private _GridVScrollBar As VScrollBar
    Private _GridHScrollBar As HScrollBar
    Public Event ValidationError(ByVal sender As ICustomEditor, ByVal Message As String)

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()

        'Init Form setup for DataGrid
        Dim dgt As New DataGridTableStyle
        With dgt
            ' Must equal the DataTable name created in the Value setter, or the grid ignores this
            ' style and its column settings.
            .MappingName = "Table"
            .RowHeaderWidth = 10
        End With

        'Set datagrid1 Properties to suit
        Me.DataGrid1.RowHeaderWidth = 15 'default 35

        'See if DataGrid1 contains scrollbars.
        'When scrollbars show in a grid it changes the size available to the column
        'and the width of the column should change accordingly.
        For Each ctl As Control In Me.DataGrid1.Controls
            If TypeOf ctl Is VScrollBar Then
                _GridVScrollBar = DirectCast(ctl, VScrollBar)

                'Subscribe to the VisibleChanged event which drives the column sizing
                AddHandler _GridVScrollBar.VisibleChanged, AddressOf GridScrollVisibleChanged
            ElseIf TypeOf ctl Is HScrollBar Then
                _GridHScrollBar = DirectCast(ctl, System.Windows.Forms.HScrollBar)
            End If
        Next

        'Init Form for User Input Grid
        Dim dgStrCol As New DataGridTextBoxColumn
        With dgStrCol
            .MappingName = "Value"
            .NullText = ""
            .HeaderText = "Enter Value"
            ' Only a starting width; ResizeColumn overwrites it at the end of the constructor.
            .Width = Me.DataGrid1.Width - 40
        End With
        With dgt
            .AllowSorting = False
            .GridColumnStyles.Add(dgStrCol)
        End With


        'Add the table style to our data grid
        Me.DataGrid1.TableStyles.Add(dgt)

        'Set the width of the column
        Me.ResizeColumn()


    End Sub

    Public Overloads Overrides ReadOnly Property DisplayValue() As String
        Get
            Dim s As String() = Me.Value
            If (s Is Nothing) Then
                Return String.Empty
            End If

            ' For example, {"a", "b"} is shown as "a, b".
            Return String.Join(", ", s)
        End Get
    End Property


    Public Overrides Property Value() As Object
        Get
            If Not (Me.dtbl Is Nothing) Then
                Dim I As Integer
                ReDim _value(Me.dtbl.Rows.Count - 1)
                For I = 0 To Me.dtbl.Rows.Count - 1
                    ' Empty cells come back as "" rather than DBNull, so callers always receive
                    ' strings.
                    If Me.dtbl.Rows(I).Item(0) Is DBNull.Value Then
                        _value(I) = ""
                    Else
                        _value(I) = Me.dtbl.Rows(I).Item(0)
                    End If
                Next
                Return _value
            Else
                ' Nothing is returned until Value has been assigned at least once.
                Return Nothing
            End If
        End Get
        Set(ByVal value As Object)
            ' Nothing is accepted and produces an empty table; any other non-array type raises
            ' FormatException.
            If (value Is Nothing _
                    OrElse TypeOf value Is String()) Then
                _value = CType(value, String())
                dtbl = New DataTable("Table")
                dtbl.Columns.Add("Value", GetType(String))
                If Not _value Is Nothing Then
                    Dim I As Integer
                    Dim r As DataRow
                    For I = 0 To UBound(_value)
                        r = dtbl.NewRow
                        r(0) = _value(I)
                        dtbl.Rows.Add(r)
                    Next
                End If
                Me.DataGrid1.DataSource = dtbl

                ' Refreshes the popup's summary text so it matches the new contents.
                Me.UpdateDisplayValue(Me.DisplayValue)

            Else
                Throw New System.FormatException( _
                     String.Format("Expecting string array but recieved '{0}'", _
                        TypeName(value)))
            End If
        End Set
    End Property


    Private Sub DataGrid1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.CurrentCellChanged
        Dim x As Integer
        x = DataGrid1.CurrentCell.RowNumber
        If (Not Me._oldCurrentRow = Me.DataGrid1.CurrentCell.RowNumber) _
                AndAlso (Me.dtbl.Rows.Count - 1) >= Me._oldCurrentRow Then
            If Me._validateRow(Me._oldCurrentRow) Then
                Me._oldCurrentRow = Me.DataGrid1.CurrentCell.RowNumber
            Else
                ' Validation failed, so the cursor is moved back to the bad row.
                Me.DataGrid1.CurrentCell = New DataGridCell(Me._oldCurrentRow, 0)
            End If
        End If
    End Sub

    Public Overloads Overrides Function DoValidation() As Boolean

        ' Commits any edit in progress to the DataTable so the rows checked below include the text
        ' still being typed.
        Me.DataGrid1.BindingContext(Me.DataGrid1.DataSource).EndCurrentEdit()

        Dim dgc As DataGridColumnStyle = Me.DataGrid1.TableStyles(0).GridColumnStyles(0)
        Me.DataGrid1.EndEdit(dgc, Me.DataGrid1.CurrentRowIndex, False)


        Dim iRow As Integer
        ' Going from the last row to the first keeps the indexes of unchecked rows stable when
        ' blank rows are deleted. The first failure found, which is the lowest failing row in the
        ' grid, gets the cursor.
        For iRow = Me.dtbl.Rows.Count - 1 To 0 Step -1
            If Not Me._validateRow(iRow) Then
                Me.DataGrid1.CurrentCell = New DataGridCell(iRow, 0)
                Return False
            End If
        Next
        Return True

    End Function

    Private Function _validateRow(ByVal row As Integer) As Boolean
        Dim v As Object = Nothing
        Dim vExists As Boolean
        Dim vr As ValidationResult
        Try
            ' The grid indexer throws IndexOutOfRangeException for a row it has no data for, and
            ' such a row is treated as valid.
            v = Me.DataGrid1(row, 0)
            vExists = True
        Catch ex As System.IndexOutOfRangeException
            vExists = False
        End Try
        If vExists Then
            If v Is DBNull.Value _
                OrElse String.IsNullOrEmpty(Me.DataGrid1(row, 0).ToString) Then
                Dim r As DataRow = Me.dtbl.Rows(row)
                ' Blank entries are dropped rather than rejected, so leaving an empty row always
                ' succeeds.
                r.Delete()
                Return True
            Else
                vr = Dalteno.SQLDesigner.Engine.Common.Validate( _
                    CType(Me.PopupEditor, ICustomEditor).Condition, Me.DataGrid1(row, 0).ToString)
                If vr.Passed Then
                    If vr.NewValue IsNot Nothing Then
                        Me.dtbl.Rows(row).Item(0) = vr.NewValue
                    End If
                    Return True
                Else
                    ' PreventClose stays set while ValidationError handlers run, then it is
                    ' cleared again.
                    PreventClose = True
                    RaiseEvent ValidationError(Me.PopupEditor, vr.ErrorMessage)
                    PreventClose = False
                    Return False
                End If
            End If
        Else
            Return True
        End If
    End Function


    'This event will fire when the contained Datagird1 gets focus
    Private Sub DataGrid1_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid1.GotFocus
        Me.PopupEditor.FocusParentForm()
    End Sub

    Private Sub GridScrollVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ResizeColumn()
    End Sub

    Private Sub ResizeColumn()

        Dim dgc As DataGridColumnStyle = DataGrid1.TableStyles(0).GridColumnStyles(0)
        ' Uses the table style's row header width (10), not the grid's own (15), because the table
        ' style is the one that applies while bound.
        Dim len As Integer = DataGrid1.TableStyles(0).RowHeaderWidth 'size of row heaser
        ' For example, with a client width of 200, a 17 px scrollbar and a 10 px header, the
        ' column gets 200 − 17 − 10 − 14 = 159 px; without the scrollbar it gets 176.
        Dim border As Integer = 14 'width of border and decorative area of the column style
        If Not Me._GridVScrollBar Is Nothing AndAlso Me._GridVScrollBar.Visible Then
            dgc.Width = Me.DataGrid1.ClientSize.Width - _GridVScrollBar.Width - len - border
            'Turn off horizontal scrollbar
            If Me._GridHScrollBar IsNot Nothing Then
                Me._GridHScrollBar.Visible = False
            End If
        Else
            dgc.Width = Me.DataGrid1.ClientSize.Width - len - border
            'Turn off horizontal scrollbar
            If Me._GridHScrollBar IsNot Nothing Then
                Me._GridHScrollBar.Visible = False
            End If
        End If
    End Sub

End Class
End Namespace
