' A WinForms control for the return-fields group of a query designer: a banner with the
' row-grouping choice and a Top N value, a stack of field rows, a sort-position menu and drag
' reordering of rows. It wraps an engine cReturnFields collection and writes user edits back to
' its query (Top, ResultGrouping, sort direction and order). The engine pushes state in through
' the ISelectGroup properties GroupBehavior and TopN. Drag reordering works through MoveMode,
' MoveRow and MessageFilter: setting MoveMode suspends query-change events, MessageFilter reorders
' rows as the mouse moves, and the button release clears MoveMode, which resumes the events once.
' Editing Top N swaps a link label for a text box and back, growing and shrinking the banner by
' matching amounts.
Option Explicit On
Option Strict On

Imports Dalteno.SQLDesigner.WinUI.CommonUI
Imports Dalteno.SQLDesigner.Engine.Common

<System.ComponentModel.ToolboxItem(False)> _
Partial Public Class uReturnGroup
    Inherits uGroupBase
    Implements Engine.Common.ISelectGroup

    ''' <summary>
    ''' The same engine collection handed to the base constructor; every row, sort slot and query
    ''' setting below is read or written through it.
    ''' </summary>
    Dim _engineGroup As Engine.Query.cReturnFields
    ''' <summary>
    ''' The word "Return " is 7 characters long, which is why every LinkArea set in GroupBehavior
    ''' starts at 7 and covers only the inserted phrase.
    ''' </summary>
    Const BannerText As String = "Return {0} of ..."

#Region " Class Variables "
    ''' <summary>
    ''' Holds whatever was last assigned through TopN; the banner and the query get their value from
    ''' SetTopN instead.
    ''' </summary>
    Dim _TopN As String
    Dim _designControl As uQueryPanel
    ''' <summary>
    ''' While true, query-change events stay suspended and MessageFilter drags MoveRow through the
    ''' rows.
    ''' </summary>
    Dim _MoveMode As Boolean
    Dim _MoveRow As uReturnFieldRow
#End Region

#Region " Class Constants "
    ''' <summary>
    ''' Standard Windows message IDs compared against Message.Msg in MessageFilter.
    ''' </summary>
    Const WM_MOUSEMOVE As Integer = 512
    Const WM_LBUTTONDOWN As Integer = 513
    Const WM_LBUTTONUP As Integer = 514
#End Region

#Region " Constructors "

    Public Sub New(ByVal engine As Engine.Query.cReturnFields, ByVal DesignControl As uQueryPanel)
        MyBase.New(engine, DesignControl)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The return group cannot be closed, so its close button is hidden.
        pic_GroupClose.Visible = False

        ' ContextMenuEx carries an Owner, so cm_Sort_ElementSelected can find out which row opened
        ' the menu.
        Me.cm_Sort = New ContextMenuEx

        _engineGroup = engine
        _designControl = DesignControl

        ' Banner colours are copied from the panel only when one is given; later handlers read
        ' _designControl without checking it.
        If _designControl IsNot Nothing Then
            lnk_TopN.BackColor = _designControl.BannerColor
            lnk_TopN.LinkColor = _designControl.BannerLinkColor
            lnk_TopN.ForeColor = _designControl.BannerTextColor
            lbl_Limit.ForeColor = _designControl.BannerTextColor
            lbl_Limit.BackColor = _designControl.BannerColor
        End If

        ' Goes through the GroupBehavior setter, which sets the banner text and link area and, for
        ' AllRows or Distinct, clears aggregation on the engine query.
        Me.GroupBehavior = _engineGroup.Query.ResultGrouping

        ' Starts in display mode: the link shows the query's Top value and its link area spans the
        ' whole text.
        txt_topN.Text = _engineGroup.Query.Top
        lnk_TopN.Text = txt_topN.Text
        lnk_TopN.LinkArea = New LinkArea(0, lnk_TopN.Text.Length)

        ' Recorded after the designer layout has run, so it is the banner height before any Top N
        ' editing changes it.
        _GroupHeaderHeightDefault = GroupHeaderHeight

    End Sub

    ''' <summary>
    ''' Rebuilds the menu on each call so its items match the current sort slots; the row becomes
    ''' the menu's owner, and the menu opens at the mouse position relative to the row's sort link.
    ''' </summary>
    Protected Friend Sub ShowSortMenu(ByVal row As uReturnFieldRow)

        'Exit if the report is read only.
        If _designControl.ReadOnly Then Exit Sub

        Me.BuildSortOrderMenu(row)

        Me.cm_Sort.Owner = row
        cm_Sort.Show(row.lnk_Sort, row.lnk_Sort.PointToClient(Control.MousePosition))

    End Sub

    Protected Friend Sub ResetReturnOrder()

        '**Purpose: Synchronizes each row's engine's return number to its current location in the group.

        Dim i As Integer
        'Loop through the engine collection and set the number for each field
        For i = 0 To _engineGroup.Count - 1
            ' Each field's ReturnSetOrder becomes its row's child index in Rows; for example, a
            ' row dragged to child index 0 gets order 0. Every field's UIObject must be a row
            ' inside Rows, because GetChildIndex throws for a control that is not in the
            ' collection.
            _engineGroup.Item(i).ReturnSetOrder = Rows.GetChildIndex(CType(_engineGroup.Item(i).UIObject, uReturnFieldRow))
        Next

    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property CommandArea() As System.Windows.Forms.Panel
        Get
            Return pnl_RGCommandArea
        End Get
    End Property

#End Region

#Region " uGroupBase "

    ''' <summary>
    ''' The group header is the banner panel, so reading or setting the header height reads or sizes
    ''' pnl_Banner.
    ''' </summary>
    Public Overloads Property [GroupHeaderHeight]() As Integer
        Get
            Return pnl_Banner.Height
        End Get
        Set(ByVal Value As Integer)
            pnl_Banner.Height = Value
        End Set
    End Property

    Private _GroupHeaderHeightDefault As Integer
    Public ReadOnly Property GroupHeaderHeightDefault() As Integer
        Get
            Return _GroupHeaderHeightDefault
        End Get
    End Property

    ''' <summary>
    ''' Nothing happens outside move mode. A mouse move inside this control looks up the row under
    ''' the cursor; when it differs from MoveRow, MoveRow takes that row's child index (dragging the
    ''' row at index 3 over index 1 moves it to 1 and shifts the others) and the engine order is
    ''' synced again. Moves outside the control are ignored.
    ''' </summary>
    Public Overloads Sub MessageFilter(ByVal m As System.Windows.Forms.Message, ByVal mousepoint As System.Drawing.Point)
        If Me.MoveMode Then
            If Me.ClientRectangle.Contains(Me.PointToClient(mousepoint)) AndAlso m.Msg = WM_MOUSEMOVE Then
                Dim c As Control = Me.RowsContainer.GetChildAtPoint(Me.RowsContainer.PointToClient(mousepoint))
                If TypeOf c Is uReturnFieldRow Then
                    If c IsNot Me.MoveRow Then
                        Me.Rows.SetChildIndex(Me.MoveRow, Me.Rows.GetChildIndex(c))
                        Me.ResetReturnOrder()
                    End If
                End If
            ElseIf m.Msg = WM_LBUTTONUP Then
                'Unselect move row
                _MoveRow.Selected = _MoveRow.Selected
                ' The button-up branch is reached wherever the mouse is, so releasing outside the
                ' control still ends the drag; clearing MoveMode resumes events and drops MoveRow.
                Me.MoveMode = False
            End If
        End If
    End Sub

#End Region

#Region " Local "

    ''' <summary>
    ''' Empty sort slots in SortOrderCollection are DBNull; they get no menu item but still count in
    ''' the position numbers. For slots [A, DBNull, B] and unsorted row C the menu reads "Sort
    ''' position 1", "Sort position 3", "Add to next sort position"; for row A it reads "Current
    ''' sort position", "Move to sort position 3", then an item with no direction.
    ''' </summary>
    Private Sub BuildSortOrderMenu(ByVal row As uReturnFieldRow)
        '**Purpose:  Populates a context menu which will be displayed when the sort key circle
        '            is clicked so the user can set the sort position/direction of the given row.

        Dim menu_info As CommonUI.SortPositionMenuItem
        Dim parentMenu As MenuItem
        Dim ufield As Engine.Query.cReturnField
        Dim fldName As String
        Dim _enabled As Boolean = False 'Tracks if the field can be moved.
        Dim x As Integer

        ' First pass only finds out whether the row already holds a slot, since the item wording
        ' and the last item both depend on it.
        For x = 0 To _engineGroup.SortOrderCollection.Count - 1
            If _engineGroup.SortOrderCollection.Item(x) IsNot DBNull.Value Then
                If CType(_engineGroup.SortOrderCollection.Item(x), Engine.Query.cReturnField) Is row.Engine Then
                    'This row currently has a sort positon.
                    _enabled = True
                End If
            End If
        Next

        'Remove any existing menu items.
        Me.cm_Sort.MenuItems.Clear()

        Dim i As Integer
        For i = 0 To _engineGroup.SortOrderCollection.Count - 1
            If _engineGroup.SortOrderCollection.Item(i) IsNot DBNull.Value Then
                ufield = CType(_engineGroup.SortOrderCollection.Item(i), Engine.Query.cReturnField)
                If ufield Is row.Engine Then
                    'Set name to current sort position
                    fldName = "Current sort position"
                Else
                    If _enabled Then
                        fldName = "Move to sort position " & CStr(i + 1)
                    Else
                        fldName = "Sort position " & CStr(i + 1)
                    End If
                End If
                ' Each slot gets an ascending and a descending child that carry the field now in
                ' that slot; the handler copies that field's sort order to the clicked row.
                parentMenu = New MenuItem(fldName)
                menu_info = New CommonUI.SortPositionMenuItem(ufield, Engine.Common.sortDirections.ascending)
                parentMenu.MenuItems.Add(menu_info)
                menu_info = New CommonUI.SortPositionMenuItem(ufield, Engine.Common.sortDirections.descending)
                parentMenu.MenuItems.Add(menu_info)

                cm_Sort.MenuItems.Add(parentMenu)
            End If
        Next

        ' A Nothing field tells the handler to append after the existing slots; "Sort" appears
        ' only when there are no slots at all.
        If _enabled = False Then 'This keeps me from setting a field to sort on in two separate positions.
            If _engineGroup.SortOrderCollection.Count = 0 Then
                'Set on primary sort position
                parentMenu = New MenuItem("Sort")
            Else
                'Set on next sort position
                parentMenu = New MenuItem("Add to next sort position")
            End If

            menu_info = New CommonUI.SortPositionMenuItem(Nothing, sortDirections.ascending)
            parentMenu.MenuItems.Add(menu_info)
            menu_info = New CommonUI.SortPositionMenuItem(Nothing, sortDirections.descending)
            parentMenu.MenuItems.Add(menu_info)
            Me.cm_Sort.MenuItems.Add(parentMenu)
        Else '_enabled = True
            ' For a row that is already sorted, the last item has direction none, which clears the
            ' row's direction and leaves its order alone.
            menu_info = New CommonUI.SortPositionMenuItem(Nothing, Engine.Common.sortDirections.none)
            Me.cm_Sort.MenuItems.Add(menu_info)
        End If

    End Sub

    Private Sub lnk_BannerText_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnk_BannerText.LinkClicked

        If _designControl.ReadOnly Then Exit Sub

        ' A click with the mouse over the label opens the menu at the cursor. Otherwise the menu's
        ' x is taken from the measured width of the text before the first link, and it opens at
        ' the label's bottom edge.
        If lnk_BannerText.ClientRectangle.Contains(lnk_BannerText.PointToClient(Control.MousePosition)) Then  'Looks better but only works when clicking on the text.
            'Clicking the banner link.
            cm_GroupBehavior.Show(lnk_BannerText, lnk_BannerText.PointToClient(Cursor.Position))
        Else
            'Determine where the first link area starts to measure the location where the menu should show.
            Dim linkStartX As Integer
            Using g As System.Drawing.Graphics = Me.lnk_BannerText.CreateGraphics
                linkStartX = CInt(g.MeasureString(Me.lnk_BannerText.Text.Substring(0, Me.lnk_BannerText.Links.Item(0).Start), Me.lnk_BannerText.Font).Width)
            End Using
            cm_GroupBehavior.Show(lnk_BannerText, lnk_BannerText.PointToClient(Me.PointToScreen(New Point(linkStartX, Me.lnk_BannerText.Bottom))))
        End If
    End Sub

    ''' <summary>
    ''' Only All and Distinct can be picked here; the grouped-rows banner is set only through
    ''' GroupBehavior.
    ''' </summary>
    Private Sub cm_GroupBehaviors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_GroupBehaviour_All.Click, mnu_GroupBehaviour_Distinct.Click
        If sender Is Me.mnu_GroupBehaviour_All Then
            _designControl.Query.ResultGrouping = ResultGroupingTypes.AllRows
        ElseIf sender Is Me.mnu_GroupBehaviour_Distinct Then
            _designControl.Query.ResultGrouping = ResultGroupingTypes.Distinct
        End If

    End Sub

    Private Sub cm_Sort_ElementSelected(ByVal sender As Object, ByVal RefObject As Object) Handles cm_Sort.ElementSelected
        Dim menuItem As SortPositionMenuItem = CType(sender, SortPositionMenuItem)
        ' The changed field is found through the menu's Owner, which ShowSortMenu set to the row.
        Dim rField As Engine.Query.cReturnField = CType(CType(CType(menuItem.GetContextMenu, ContextMenuEx).Owner, uReturnFieldRow).Engine, Engine.Query.cReturnField)
        Try
            ' Events are suspended so the direction and order changes raise a single change on
            ' resume, and the Finally block resumes them even if a setter throws.
            _engineGroup.Query.SuspendQueryDefinitionChangedEvent()

            'Set rows sort direction
            rField.ReturnSortDirection = menuItem.Direction


            'Set the order
            If menuItem.Direction <> sortDirections.none Then
                If Not menuItem.field Is Nothing Then
                    rField.ReturnSetSortOrder = menuItem.field.ReturnSetSortOrder
                Else
                    ' With no target slot the field takes the slot count as its order: with two
                    ' slots filled it gets 2, the next position.
                    rField.ReturnSetSortOrder = rField.Parent.SortOrderCollection.Count
                End If
            End If
        Finally
            _engineGroup.Query.ResumeQueryDefinitionChangedEvent(True)
        End Try
    End Sub

    Private Sub pic_Pad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_Pad.Click
        If _designControl.ReadOnly Then Exit Sub

        Dim da As Engine.Query.cReturnField
        da = _engineGroup.NewReturnField()
        ' The scroll position is saved before Add because adding and selecting the row can scroll
        ' the panel. The getter gives negative offsets and the setter takes positive ones, hence
        ' the negation when restoring.
        Dim mpos As Point = _designControl.AutoScrollPosition
        _engineGroup.Add(da)
        'Select the newly added element
        CType(da.UIObject, uRowBase).Selected = True
        If mpos <> _designControl.AutoScrollPosition Then _designControl.AutoScrollPosition = New Point(-mpos.X, -mpos.Y)
        If da.UIObject IsNot Nothing Then
            ' The new row is scrolled into view only when it lies outside the visible area, so the
            ' restored position stays otherwise.
            If Not _designControl.IsControlInScrollView(CType(da.UIObject, uReturnFieldRow)) Then
                _designControl.ScrollControlIntoView(CType(da.UIObject, Control))
            End If
        End If
    End Sub

    Private Sub lnk_TopN_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnk_TopN.LinkClicked
        If _designControl.ReadOnly Then Exit Sub

        lnk_TopN.Visible = False
        txt_topN.Visible = True
        txt_topN.Text = lnk_TopN.Text
        txt_topN.Focus()
        ' Banner +5 to 21 and control +5 for the text box; SetTopN undoes both with 16 and -5, so
        ' the two must stay paired.
        pnl_Banner.Height = 21
        Me.Height += 5
    End Sub

    Private Sub txt_topN_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_topN.LostFocus
        SetTopN(txt_topN.Text)
    End Sub

    ''' <summary>
    ''' Runs only while the text box is showing. After a commit the link is visible, so a later
    ''' LostFocus, for example after Enter, does nothing and the height is not shrunk twice. A TopN
    ''' assigned outside editing therefore changes only _TopN.
    ''' </summary>
    Private Sub SetTopN(ByVal val As String)
        '**Purpose:  Sets the value in the top n field.

        'Abort if in the midst of setting values.
        If lnk_TopN.Visible Then Exit Sub

        Dim result As Boolean
        Dim PercentIndex As Integer
        ' Empty input or "all" in any case becomes "All".
        If val.Length = 0 OrElse val.ToLower = "all" Then
            val = "All"
            result = True
        Else
            'Find the percentage within the string.
            PercentIndex = val.IndexOf("%"c)
            If PercentIndex > -1 Then
                'A % sign is at the end of the string.
                If PercentIndex = val.Length - 1 Then
                    Dim numValue As Integer = -1
                    Dim toEvaluate As String = val.Substring(0, PercentIndex)
                    ' The range check keeps CInt from overflowing: "99999999999%" leaves numValue
                    ' at -1 and is rejected. "%" alone fails IsNumeric; "50%" passes and "150%"
                    ' fails the 100 limit.
                    If IsNumeric(toEvaluate) AndAlso CDbl(toEvaluate) <= Integer.MaxValue AndAlso CDbl(toEvaluate) >= Integer.MinValue Then
                        numValue = CInt(toEvaluate)
                    End If
                    If numValue = -1 OrElse numValue > 100 Then
                        'The phrase lacks a numberatic entry, or the requested percentage > 100%
                        result = False
                    Else
                        result = True
                    End If
                Else
                    'The value is numberic and its first % sign is not at the end so the string is invalid.
                    result = False
                End If
            Else
                'No % sign so test for an integer.
                result = IsNumeric(val)
            End If
        End If

        ' A valid value closes the editor and is written to the query. An invalid one turns the
        ' box pink and keeps focus, so the user stays in the editor until the value is corrected.
        If result Then
            'Set color based on whether the value is valid.
            txt_topN.Text = val
            pnl_Banner.SuspendLayout()
            txt_topN.BackColor = System.Drawing.SystemColors.Window
            lnk_TopN.Text = txt_topN.Text
            lnk_TopN.LinkArea = New System.Windows.Forms.LinkArea(0, Len(lnk_TopN.Text))
            lnk_TopN.Visible = True
            txt_topN.Visible = False
            pnl_Banner.Height = 16
            Me.Height -= 5
            pnl_Banner.ResumeLayout(True)
            _designControl.Query.Top = val
        Else
            txt_topN.BackColor = Color.LightPink
            txt_topN.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Only digits, control characters and % get through. Enter commits through the LostFocus
    ''' handler. Escape restores the link's text and commits it, which validates the old value
    ''' again.
    ''' </summary>
    Private Sub txt_topN_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_topN.KeyPress
        If (Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) _
            AndAlso e.KeyChar <> "%"c) Then e.Handled = True
        'Enter key
        If e.KeyChar = ControlChars.Cr Then txt_topN_LostFocus(txt_topN, Nothing) : e.Handled = True
        'Escape key
        If e.KeyChar = ChrW(Keys.Escape) Then txt_topN.Text = lnk_TopN.Text : txt_topN_LostFocus(txt_topN, Nothing) : e.Handled = True
    End Sub
#End Region

#Region " Item Selection "

    <System.ComponentModel.Browsable(False)> _
    Public Property MoveMode() As Boolean
        Get
            Return _MoveMode
        End Get
        Set(ByVal Value As Boolean)
            ' The early exit keeps suspend and resume paired: only a real false-to-true change
            ' suspends, and only true-to-false resumes.
            If _MoveMode = Value Then Exit Property

            _MoveMode = Value

            If Value Then
                _engineGroup.Query.SuspendQueryDefinitionChangedEvent()
            Else
                _engineGroup.Query.ResumeQueryDefinitionChangedEvent(True)
                If Me.MoveRow IsNot Nothing Then
                    'Unselect move row
                    Me.MoveRow.Selected = Me.MoveRow.Selected
                    Me.MoveRow = Nothing
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' Set from outside before move mode starts; MessageFilter moves this row and leaving move mode
    ''' clears it.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property MoveRow() As uReturnFieldRow
        Get
            Return _MoveRow
        End Get
        Set(ByVal Value As uReturnFieldRow)
            _MoveRow = Value
        End Set
    End Property

#End Region

#Region " ISelectGroup Imp "

    ''' <summary>
    ''' Write-only: the engine pushes the grouping in. The link spans only the phrase: "all rows" is
    ''' 8 characters, "excluding duplicate rows" is 24 and "grouped rows" is 12. AllRows and
    ''' Distinct also clear aggregation on the query; GroupBy keeps it.
    ''' </summary>
    Public WriteOnly Property [GroupBehavior]() As ResultGroupingTypes Implements Engine.Common.ISelectGroup.GroupBehavior
        Set(ByVal Value As Engine.Common.ResultGroupingTypes)
            Select Case Value
                Case ResultGroupingTypes.AllRows
                    Me.lnk_BannerText.Text = String.Format(BannerText, "all rows")
                    Me.lnk_BannerText.LinkArea = New System.Windows.Forms.LinkArea(7, 8)
                    _engineGroup.Query.ClearReturnSetAggregation()
                Case ResultGroupingTypes.Distinct
                    Me.lnk_BannerText.Text = String.Format(BannerText, "excluding duplicate rows")
                    Me.lnk_BannerText.LinkArea = New System.Windows.Forms.LinkArea(7, 24)
                    _engineGroup.Query.ClearReturnSetAggregation()
                Case ResultGroupingTypes.GroupBy
                    Me.lnk_BannerText.Text = String.Format(BannerText, "grouped rows")
                    Me.lnk_BannerText.LinkArea = New System.Windows.Forms.LinkArea(7, 12)
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Stores the value, then tries to apply it through SetTopN, which has an effect only while the
    ''' text box editor is open.
    ''' </summary>
    Public Property [TopN]() As String Implements Engine.Common.ISelectGroup.TopN
        Get
            Return _TopN
        End Get
        Set(ByVal Value As String)
            _TopN = Value
            SetTopN(Value)
        End Set
    End Property

#End Region

End Class
