' A Windows Forms row shows one return field of a query inside its return group and lets the user
' change the field, its sort, its aggregate function and its position, or delete it. The row reads
' field name, sort order and direction from the engine's return field object. It keeps the owning
' group control, taken from the field's parent, which handles the sort menu and drag reordering.
' The field and aggregate menus come from the shared design panel. The click handlers and drag
' start do nothing when that panel is read-only.
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine

<ComponentModel.ToolboxItem(False)> _
Public Class uReturnFieldRow
    Inherits uRowBase
    Implements ISelectObject

    ''' <summary>
    ''' Return field this row shows; the sort properties below read straight through to it.
    ''' </summary>
    Private _engine As Engine.Query.cReturnField
    ''' <summary>
    ''' Owning group control, set once in the constructor; the drag handlers set its MoveMode and
    ''' MoveRow.
    ''' </summary>
    Private _group As uReturnGroup

    Public Sub New(ByVal engine As Engine.Query.cReturnField, _
                   ByVal DesignControl As uQueryPanel)
        MyBase.New(DesignControl)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        _engine = engine
        ' The engine and its Parent must already be set here, because the group is read from
        ' Parent.UIObject.
        _group = engine.Parent.UIObject

        ' Read-only panels hide the drag handle, so the row cannot be reordered.
        If DesignControl.ReadOnly Then pnl_Drag.Visible = False

        'Add any initialization after the InitializeComponent() call
        If Not Me.Engine Is Nothing AndAlso Not Me.Engine.Field Is Nothing Then
            Me.FieldName = _engine.DisplayName
            RefreshSort()
        End If

        ' Double buffering with all painting in WM_PAINT reduces flicker when rows repaint.
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.DoubleBuffer, True)

        Me.pnlRow.Visible = True

        lnk_Field.LinkColor = DesignControl.FieldLinkLabelColor
        lnk_Sort.LinkColor = DesignControl.SortLinkLabelColor

    End Sub

    ''' <summary>
    ''' Inverts the drag panel's visibility: True means the handle is hidden.
    ''' </summary>
    Public Property HideReorderHandle() As Boolean
        Get
            Return pnl_Drag.Visible = False
        End Get
        Set(ByVal Value As Boolean)
            pnl_Drag.Visible = Not Value
        End Set
    End Property

    Public ReadOnly Property Engine() As Engine.Query.cReturnField
        Get
            Return _engine
        End Get
    End Property

    Public Property FieldName() As String Implements ISelectObject.FieldName
        Get
            Return lnk_Field.Text
        End Get
        Set(ByVal Value As String)

            ' With full names switched on and a field bound, the full field name replaces Value;
            ' otherwise Value is shown with a trailing space.
            If DesignControl.DisplayFullFieldName AndAlso _
            Not Me.Engine Is Nothing AndAlso Not Me.Engine.Field Is Nothing AndAlso Not DesignControl Is Nothing Then
                lnk_Field.Text = Me.Engine.Field.FullFieldName
            Else
                lnk_Field.Text = Value & " "
            End If
            ' The link area spans the whole text, so "Name " (length 5) gives LinkArea(0, 5).
            lnk_Field.LinkArea = New LinkArea(0, Len(lnk_Field.Text))
            If Not Me.Engine Is Nothing AndAlso Not Me.Engine.Field Is Nothing AndAlso _
            Not DesignControl Is Nothing AndAlso Not DesignControl.ToolTip Is Nothing AndAlso _
            Not Me.lnk_Field Is Nothing Then
                ' The tooltip shows the full name whichever display mode is active.
                DesignControl.ToolTip.SetToolTip(Me.lnk_Field, "Full Field Name: " & Me.Engine.Field.FullFieldName)
            End If
        End Set
    End Property

    Public ReadOnly Property ReturnSetOrder() As Integer Implements ISelectObject.ReturnSetOrder
        Get
            Return _engine.ReturnSetOrder
        End Get
    End Property

    Public ReadOnly Property SortDirection() As sortDirections Implements ISelectObject.SortDirection
        Get
            Return _engine.ReturnSortDirection
        End Get
    End Property

    Public ReadOnly Property SortOrder() As Int32 Implements ISelectObject.SortOrder
        Get
            Return _engine.ReturnSetSortOrder
        End Get
    End Property

    ''' <summary>
    ''' SortOrder is zero-based and shown one higher, so ascending with order 0 reads "Sort
    ''' Ascending (1)".
    ''' </summary>
    Public Sub RefreshSort() Implements ISelectObject.RefreshSort

        Select Case Me.SortDirection
            Case sortDirections.Ascending
                Me.lnk_Sort.Text = "Sort Ascending (" & Me.SortOrder + 1 & ")"

            Case sortDirections.Descending
                Me.lnk_Sort.Text = "Sort Descending (" & Me.SortOrder + 1 & ")"

            Case sortDirections.None
                Me.lnk_Sort.Text = "Not Sorted"

        End Select

    End Sub

    ''' <summary>
    ''' A left press marks this row as the group's move row and tints it with the drag colour.
    ''' </summary>
    Private Sub pnl_Drag_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnl_Drag.MouseDown
        If DesignControl.ReadOnly Then Exit Sub
        If e.Button = MouseButtons.Left Then
            _group.MoveMode = True
            _group.MoveRow = Me
            Me.BackColor = DesignControl.DragRowColor
        End If
    End Sub

    ''' <summary>
    ''' Clears the move state on release, whether or not a move was started.
    ''' </summary>
    Private Sub pnl_Drag_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnl_Drag.MouseUp
        _group.MoveMode = False
        _group.MoveRow = Nothing
    End Sub

    Private Sub lnk_Field_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnk_Field.LinkClicked
        If DesignControl.ReadOnly Then Exit Sub
        ' The shared fields menu is pointed at this row before it is rebuilt for return-set mode.
        DesignControl.cm_Fields.Owner = Me
        DesignControl.RebuildFieldsMenu(PanelModes.ReturnSet)
        ' When the mouse is not over the label, the menu opens at the label's bottom-left corner
        ' instead of at the cursor.
        If lnk_Field.ClientRectangle.Contains(lnk_Field.PointToClient(Control.MousePosition)) Then
            'Mouse is over the control
            DesignControl.cm_Fields.Show(lnk_Field, lnk_Field.PointToClient(Cursor.Position))
        Else
            'Mouse is over the form but not over the control.
            DesignControl.cm_Fields.Show(lnk_Field, lnk_Field.PointToClient(Me.PointToScreen(New Point(lnk_Field.Left, lnk_Field.Bottom))))
        End If
    End Sub

    Private Sub lnk_Sort_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnk_Sort.LinkClicked
        If DesignControl.ReadOnly Then Exit Sub
        _group.ShowSortMenu(Me)
    End Sub

    Private Sub pic_Pad_Click(sender As Object, e As System.EventArgs) Handles pic_Pad.Click
        If DesignControl.ReadOnly Then Exit Sub

        ' The aggregate submenu is added only for this showing. It is removed again below, so each
        ' click starts from the fixed items.
        Me.cmRowMenu.MenuItems.Add(DesignControl.GetAggregateFunctionMenu(_engine))

        If pic_Pad.ClientRectangle.Contains(pic_Pad.PointToClient(Control.MousePosition)) Then
            'Mouse is over the control
            Me.cmRowMenu.Show(pic_Pad, pic_Pad.PointToClient(Control.MousePosition))
        Else
            'Mouse is over the form but not over the control.
            Me.cmRowMenu.Show(pic_Pad, pic_Pad.PointToClient(Me.PointToScreen(New Point(pic_Pad.Left, pic_Pad.Bottom))))
        End If

        cmRowMenu.MenuItems.RemoveAt(cmRowMenu.MenuItems.Count - 1)

    End Sub

    Private Sub cmRowMenu_DeleteRow_Click(sender As Object, e As System.EventArgs) Handles cmRowMenu_DeleteRow.Click
        Dim Group As uGroupBase = Me.Engine.Parent.UIObject
        Dim DeleteIndex As Int32
        Dim SelectMe As Control = Nothing

        ' Picks a neighbour to select after the delete: the previous row, or the next row when
        ' deleting the first. Deleting index 2 of three selects index 1, and deleting index 0
        ' selects index 1. A lone row leaves nothing selected.
        If Group.Rows.Count > 1 Then
            DeleteIndex = Group.Rows.GetChildIndex(Me)
            If DeleteIndex > 0 Then
                DeleteIndex = DeleteIndex - 1
            ElseIf DeleteIndex = 0 Then
                DeleteIndex = DeleteIndex + 1
            End If
            SelectMe = Group.Rows(DeleteIndex)
        End If

        ' Removal goes through the engine's parent collection, not by removing this control
        ' directly.
        Me.Engine.Parent.Remove(Me.Engine)

        ' When SelectMe is still Nothing, the TypeOf test is False, so nothing is selected.
        If TypeOf (SelectMe) Is uRowBase Then
            DirectCast(SelectMe, uRowBase).Selected = True
            If Not DesignControl.IsControlInScrollView(SelectMe) Then
                DesignControl.ScrollControlIntoView(SelectMe)
            End If
        End If
    End Sub

    Public Overrides Property Selected() As Boolean
        Get
            Return MyBase.Selected
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Selected = Value
            ' Focusing the field label sends keyboard input to the selected row.
            If Value Then
                lnk_Field.Focus()
            End If
        End Set
    End Property

    Private Sub lnk_Field_MouseEnter(sender As Object, e As System.EventArgs) Handles lnk_Field.MouseEnter
        If Not Me.Engine Is Nothing Then
            ' Hovering reports this row's field; leaving reports Nothing, so listeners can clear
            ' any highlight.
            DesignControl.RaiseFieldHoverEvent(Me.Engine.Field)
        End If
    End Sub

    Private Sub lnk_Field_MouseLeave(sender As Object, e As System.EventArgs) Handles lnk_Field.MouseLeave
        DesignControl.RaiseFieldHoverEvent(Nothing)
    End Sub

    Protected Overrides Sub Closing()
        ' Clears the tooltip set by FieldName, so the shared ToolTip keeps no text for this label.
        If Not DesignControl Is Nothing AndAlso Not DesignControl.ToolTip Is Nothing AndAlso Not Me.lnk_Field Is Nothing Then
            DesignControl.ToolTip.SetToolTip(Me.lnk_Field, "")
        End If
    End Sub

End Class
