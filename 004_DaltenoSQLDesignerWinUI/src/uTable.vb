' Shows one schema table as a box on a schema panel that can be moved, resized, minimized and
' closed, with a caption label, a field list and a status strip. Dragging the caption moves the
' box, and dragging the bottom-right corner of the status strip resizes it. Each bounds change is
' written back to the table's DrawLocation through PushLocation. OnParentChanged takes the
' parent's parent as the schema panel, which supplies the colors, fonts, read-only flag,
' active-object tracking and events, and many handlers use it without a null check. Dragging a
' field from one table's list onto another table's list opens the relationship editor.
Imports Dalteno.SQLDesigner.Engine.Common

<System.ComponentModel.ToolboxItem(False)> _
Public Class uTable
    Inherits System.Windows.Forms.UserControl
    Implements ITableObject

    ''' <summary>
    ''' Shared by the caption move drag and the status-strip resize drag. stb_Status_MouseMove reads
    ''' it to decide whether to resize or only set the cursor.
    ''' </summary>
    Private _mouseDown As Boolean
    ''' <summary>
    ''' Screen position of the last applied drag step. It is reset after each step, so each
    ''' xdiff/ydiff is the movement since the previous step, not since the press.
    ''' </summary>
    Private _StartXY As Point
    Private mousepos As Point
    Private _table As Engine.Schema.cTable
    ''' <summary>
    ''' Assigned only in OnParentChanged, and Nothing while the control is detached from a panel
    ''' inside a panel.
    ''' </summary>
    Private SchemaPanel As uSchemaPanel
    Private _cmIndex As Integer = -1
    ''' <summary>
    ''' Location as it was before the latest SetBoundsCore call, compared in OnMove.
    ''' </summary>
    Private _LastXYLocation As Point
    ''' <summary>
    ''' Full height saved by Minimize. A value of 0 means no height is stored, and RestoreHeight
    ''' does nothing then.
    ''' </summary>
    Private _restoreHeight As Integer = 0
    Private _IsMinimized As Boolean

    Public Sub New(ByVal Table As Engine.Schema.cTable)
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call
        _table = Table
        ' User painting with double buffering draws the box in one pass and reduces flicker while
        ' it is dragged.
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.DoubleBuffer, True)
    End Sub

#Region "Control Events"

    ''' <summary>
    ''' Moves the box by the pointer's change since the last step. For example, with the start at
    ''' (100,100), the pointer at (110,95), Left 20 and Top 3, the new Top would be -2, so the step
    ''' is refused. The box stays at least one pixel from the container's top-left corner.
    ''' </summary>
    Private Sub lbl_Caption_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbl_Caption.MouseMove
        If _mouseDown Then 'mouse button is down
            If Not SchemaPanel.ReadOnly Then
                mousepos = MousePosition()
                Dim xdiff As Integer = mousepos.X - _StartXY.X
                'mouse moved this much horizontally
                Dim ydiff As Integer = mousepos.Y - _StartXY.Y
                'mouse moved this much vertically
                If Left + xdiff >= 1 AndAlso Top + ydiff >= 1 Then
                    Left = Left + xdiff
                    Top = Top + ydiff
                    _StartXY = mousepos
                Else
                    ' Putting the cursor back at the start point makes the next delta come from
                    ' the same base, so the box and the pointer stay in step.
                    Cursor.Position = New Point(_StartXY.X, _StartXY.Y)
                End If
            End If
        End If
    End Sub

    Private Sub lbl_Caption_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbl_Caption.MouseDown
        ' Activates the table and clears its field selection for any button. Only a left press in
        ' an editable panel arms the move drag.
        SetActive(True, False)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Not SchemaPanel.ReadOnly Then
                ' Clears the caption hover report while a drag is under way.
                RaiseMouseOverCaptionEvent(True)
                _StartXY = MousePosition()
                _mouseDown = True
                MyBase.OnMouseDown(e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' On a left release over the caption, hover is reported again; the drag then ends and the
    ''' final bounds are stored. The caption check counts 0 as outside and Width/Height as inside.
    ''' </summary>
    Private Sub lbl_Caption_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbl_Caption.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso Not SchemaPanel.ReadOnly Then
            Dim Pt As Point = lbl_Caption.PointToClient(Windows.Forms.Cursor.Position)
            If lbl_Caption.Height >= Pt.Y AndAlso Pt.Y > 0 AndAlso lbl_Caption.Width >= Pt.X AndAlso Pt.X > 0 Then
                RaiseMouseOverCaptionEvent(False)
            End If
            _mouseDown = False
            PushLocation()
        End If
        ' A right release asks the panel for the table's context menu at the screen point of the
        ' click.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            SchemaPanel.RaiseSchemaElementContextMenuRequestEvent(_table, lbl_Caption.PointToScreen(New Point(e.X, e.Y)))
        End If
    End Sub

    Private Sub stb_Status_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles stb_Status.MouseMove
        If Not _mouseDown Then
            If Not SchemaPanel.ReadOnly Then
                ' Without a drag, the diagonal resize cursor shows only within 8 pixels of the
                ' status strip's bottom-right corner, which is the same zone stb_Status_MouseDown
                ' uses to arm a resize.
                If stb_Status.Width - e.X <= 8 AndAlso stb_Status.Height - e.Y <= 8 Then
                    Cursor = Cursors.SizeNWSE
                Else
                    Cursor = Cursors.Default
                End If
            Else
                Cursor = Cursors.Default
            End If
        Else
            mousepos = MousePosition()
            Dim xdiff As Integer = mousepos.X - _StartXY.X
            'mouse moved this much horizontally
            Dim ydiff As Integer = mousepos.Y - _StartXY.Y
            'mouse moved this much vertically
            If _IsMinimized OrElse Size.Width + xdiff >= 104 OrElse Size.Height + ydiff >= 64 Then
                Width = Width + xdiff
                Height = Height + ydiff
                _StartXY = mousepos
            Else
                Cursor.Position = New Point(_StartXY.X, _StartXY.Y)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every bounds change passes through here. When the box is not minimized, it enforces a 104x64
    ''' minimum. Minimize sets the flag before shrinking so that the caption-only height gets past
    ''' this check.
    ''' </summary>
    Protected Overrides Sub SetBoundsCore(ByVal x As Int32, ByVal y As Int32, ByVal width As Int32, ByVal height As Int32, _
        ByVal specified As System.Windows.Forms.BoundsSpecified)
        Dim Pt As Point
        Pt = Cursor.Position
        If Not _IsMinimized Then
            If width < 104 Then width = 104
            If height < 64 Then height = 64
        End If
        ' Recorded before the base call, so OnMove, raised from inside it, compares against the
        ' previous position.
        _LastXYLocation = Location
        MyBase.SetBoundsCore(x, y, width, height, specified)
    End Sub

    ''' <summary>
    ''' Activates the table and focuses it. A resize is armed only for a press in the 8-pixel corner
    ''' zone of an editable panel.
    ''' </summary>
    Private Sub stb_Status_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles stb_Status.MouseDown
        SetActive(True, True)
        If Not SchemaPanel.ReadOnly AndAlso stb_Status.Width - e.X <= 8 AndAlso stb_Status.Height - e.Y <= 8 Then
            _mouseDown = True
            _StartXY = MousePosition()
        End If
    End Sub

    Private Sub stb_Status_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles stb_Status.MouseUp
        If Not SchemaPanel.ReadOnly Then
            _mouseDown = False
            PushLocation()
        End If
    End Sub

    Private Sub stb_Status_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles stb_Status.MouseLeave
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Only removes the table from its schema's collection; this control is not removed here.
    ''' </summary>
    Private Sub pic_Close_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Close.Click
        SetActive(False, False)
        If Not SchemaPanel.ReadOnly Then
            _table.Schema.Tables.Remove(_table)
        End If
    End Sub

    Private Sub lst_Fields_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_Fields.Click
        SetActive(False, False)
    End Sub

    ''' <summary>
    ''' Copies Bounds into the table's DrawLocation. When the box is minimized, the stored height is
    ''' the saved full height, so bounds of (10,20,150,23) with _restoreHeight 200 are stored as
    ''' (10,20,150,200).
    ''' </summary>
    Private Sub PushLocation()
        If Not _table Is Nothing Then
            If Not _IsMinimized Then
                _table.DrawLocation = Bounds
            Else
                Dim MyRect As Rectangle = Bounds
                MyRect.Height = _restoreHeight
                _table.DrawLocation = MyRect
            End If
        End If
    End Sub

    Private Sub TableLostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnl.LostFocus, stb_Status.LostFocus, lbl_Caption.LostFocus, lst_Fields.LostFocus, pic_Close.LostFocus
        ' LostFocus is raised by each child, so the caption turns inactive only when focus has
        ' left the whole box.
        If Not ContainsFocus Then
            If Not SchemaPanel Is Nothing Then
                lbl_Caption.BackColor = SchemaPanel.TableUIProperties.InactiveCaptionBG
                lbl_Caption.ForeColor = SchemaPanel.TableUIProperties.InactiveCaptionFG
            End If
        End If
    End Sub

    Private Sub TableGotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnl.GotFocus, stb_Status.GotFocus, lbl_Caption.GotFocus, lst_Fields.GotFocus, pic_Close.GotFocus
        If ContainsFocus Then
            SetActive(False, False)
        End If
    End Sub

    ''' <summary>
    ''' Deactivates the previously active table and clears its selection, makes this table the
    ''' panel's active object, brings it to the front, optionally focuses it and paints the active
    ''' caption colors.
    ''' </summary>
    Public Sub SetActive(ByVal DeselectField As Boolean, ByVal SetFocus As Boolean)
        'Sets the table to active
        If DeselectField Then DeselectActiveField()
        If Not SchemaPanel Is Nothing Then
            If SchemaPanel.ActiveObject IsNot Me Then
                If TypeOf SchemaPanel.ActiveObject Is uTable Then
                    CType(SchemaPanel.ActiveObject, uTable).SetInactive(True)
                End If
                SchemaPanel.ActiveObject = Me
            End If
        End If
        BringToFront()
        If SetFocus Then Focus()
        If Not SchemaPanel Is Nothing Then
            lbl_Caption.BackColor = SchemaPanel.TableUIProperties.ActiveCaptionBG
            lbl_Caption.ForeColor = SchemaPanel.TableUIProperties.ActiveCaptionFG
        End If
    End Sub

    ''' <summary>
    ''' Changes only the caption colors and the field selection; the panel's ActiveObject is left as
    ''' it is.
    ''' </summary>
    Public Sub SetInactive(ByVal DeselectField As Boolean)
        'Sets the table to inactive
        If DeselectField Then DeselectActiveField()
        If Not SchemaPanel Is Nothing Then
            lbl_Caption.BackColor = SchemaPanel.TableUIProperties.InactiveCaptionBG
            lbl_Caption.ForeColor = SchemaPanel.TableUIProperties.InactiveCaptionFG
        End If
    End Sub

    Private Sub lst_Fields_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lst_Fields.DragDrop
        ' Accepts only a cField dropped as a Link, which is the format lst_Fields_MouseDown
        ' supplies. The editor opens only when the dragged field belongs to a table with a
        ' different alias, so a drop on the field's own table only resets the feedback.
        If e.Data.GetDataPresent(GetType(Engine.Schema.cField)) And e.AllowedEffect = DragDropEffects.Link Then
            'Show relationship dialog
            If CType(e.Data.GetData(GetType(Engine.Schema.cField)), Engine.Schema.cField).Table.AliasName <> Table.AliasName Then
                SchemaPanel.ShowRelationsEditor(CType(e.Data.GetData(GetType(Engine.Schema.cField)), Engine.Schema.cField), Table)
            End If
            stb_Status.Text = ""
            SetListBGColor(False)
        End If
    End Sub

    ''' <summary>
    ''' With no schema panel, fixed system colors are used in place of the panel's
    ''' TableUIProperties.
    ''' </summary>
    Public Sub SetListBGColor(ByVal DragEnter As Boolean)
        If SchemaPanel Is Nothing Then ' If in design view in Visual Studio, then set switch to designer colors
            If DragEnter Then
                lst_Fields.BackColor = Color.LightYellow
            Else
                lst_Fields.BackColor = SystemColors.Window
            End If
        Else
            If DragEnter Then
                lst_Fields.BackColor = SchemaPanel.TableUIProperties.FieldListDragEnterBG
            Else
                lst_Fields.BackColor = SchemaPanel.TableUIProperties.FieldListBG
            End If
        End If
    End Sub

    Private Sub lst_Fields_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_Fields.DragLeave
        stb_Status.Text = ""
        SetListBGColor(False)
    End Sub

    Private Sub lst_Fields_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lst_Fields.MouseDown
        ' IndexFromPoint returns -1 below the last row, and the range check then skips the drag.
        Dim index As Integer = lst_Fields.IndexFromPoint(e.X, e.Y)
        If Not SchemaPanel.ReadOnly And index >= 0 And index < lst_Fields.Items.Count Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Starts a Link drag that carries the field object. DoDragDrop returns only after
                ' the drop or cancel, so the next line runs after any relationship editor has been
                ' handled.
                lst_Fields.DoDragDrop(CType(lst_Fields.Items(index), CommonUI.ListBoxMember).ValueMember, DragDropEffects.Link)
            End If
        End If
        SchemaPanel.ActiveObject = Me
    End Sub

    ''' <summary>
    ''' Any cField drag is accepted as a Link. Only a field from another table highlights the list
    ''' and shows the join target in the status strip.
    ''' </summary>
    Private Sub lst_Fields_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lst_Fields.DragEnter
        If e.Data.GetDataPresent(GetType(Engine.Schema.cField)) And e.AllowedEffect = DragDropEffects.Link Then
            e.Effect = DragDropEffects.Link
            If CType(e.Data.GetData(GetType(Engine.Schema.cField)), Engine.Schema.cField).Table.AliasName <> Table.AliasName Then
                stb_Status.Text = "Join to " & CType(e.Data.GetData(GetType(Engine.Schema.cField)), Engine.Schema.cField).Table.AliasName
                SetListBGColor(True)
            Else
                stb_Status.Text = "Drag to table for new join"
            End If
        End If
    End Sub

    Public Sub Close() Implements ITableObject.Close
        ' Detaches the control from its parent before disposing it, which also runs
        ' OnParentChanged and clears SchemaPanel.
        Parent = Nothing
        Dispose()
    End Sub

    ''' <summary>
    ''' The list shows the display name or the raw field name, depending on the panel setting, and
    ''' keeps the field object as the item's value.
    ''' </summary>
    Public Sub AddField(ByVal fld As Engine.Schema.cField) Implements ITableObject.AddField
        If SchemaPanel.UseFriendlyNamesInPanel Then
            lst_Fields.Items.Add(New CommonUI.ListBoxMember(fld, fld.DisplayName))
        Else
            lst_Fields.Items.Add(New CommonUI.ListBoxMember(fld, fld.FieldName))
        End If
    End Sub

    ''' <summary>
    ''' Finds the item by object reference, not by name, and removes the first match only.
    ''' </summary>
    Public Sub RemoveField(ByVal fld As Engine.Schema.cField) Implements ITableObject.RemoveField
        Dim i As Integer
        For i = 0 To lst_Fields.Items.Count - 1
            If CType(CType(lst_Fields.Items(i), CommonUI.ListBoxMember).ValueMember, Engine.Schema.cField) Is fld Then
                lst_Fields.Items.Remove(lst_Fields.Items(i))
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears the list before refilling it from the table's Fields, so refreshing does not
    ''' duplicate rows.
    ''' </summary>
    Public Sub RefreshNames() Implements ITableObject.RefreshNames
        If SchemaPanel.UseFriendlyNamesInPanel Then
            TableName = _table.DisplayName
        Else
            TableName = _table.AliasName
        End If
        lst_Fields.Items.Clear()
        Dim fld As Engine.Schema.cField
        For Each fld In _table.Fields
            AddField(fld)
        Next
    End Sub

    ''' <summary>
    ''' The flag and _restoreHeight are set before Height changes. That way SetBoundsCore skips the
    ''' minimum, and the PushLocation call from OnResize stores the full height, not the
    ''' caption-only height.
    ''' </summary>
    Public Sub Minimize()
        If Not _IsMinimized Then
            _IsMinimized = True
            _table.IsDrawnMinimized = True
            _restoreHeight = Height
            stb_Status.Visible = False
            Height = lbl_Caption.Height + 3
            If Not SchemaPanel Is Nothing Then
                pic_MinRest.Image = SchemaPanel.iml_Images.Images(4)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The setter acts only on a real change and uses the same paths as the minimize button.
    ''' </summary>
    Public Property IsMinimized() As Boolean
        Get
            Return _IsMinimized
        End Get
        Set(ByVal Value As Boolean)
            If Value <> _IsMinimized Then
                If Value Then
                    Minimize()
                Else
                    RestoreHeight()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Height is set while _IsMinimized is still True, so the resize pass stores the saved height.
    ''' Only after that are the saved height cleared and the flags reset.
    ''' </summary>
    Public Sub RestoreHeight()
        If _restoreHeight > 0 AndAlso _IsMinimized Then
            Height = _restoreHeight
            _restoreHeight = 0
            _table.IsDrawnMinimized = False
            _IsMinimized = False
            stb_Status.Visible = True
            If Not SchemaPanel Is Nothing Then
                pic_MinRest.Image = SchemaPanel.iml_Images.Images(3)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stored as the caption label's text through the overridden Text property.
    ''' </summary>
    Public Property TableName() As String Implements Engine.Common.ITableObject.TableName
        Set(ByVal Value As String)
            Text = Value
        End Set
        Get
            Return Text
        End Get
    End Property

    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DefaultValue(GetType(Engine.Schema.cTable), Nothing)> _
     ReadOnly Property Table() As Engine.Schema.cTable
        Get
            Return _table
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no row is selected. Any exception while reading the item, such as a
    ''' failed cast, also yields Nothing and is not raised.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DefaultValue(GetType(Engine.Schema.cField), Nothing)> _
    ReadOnly Property SelectedField() As Engine.Schema.cField
        Get
            Try
                If lst_Fields.SelectedIndex > -1 Then
                    Return CType(CType(lst_Fields.Items(lst_Fields.SelectedIndex), CommonUI.ListBoxMember).ValueMember, Engine.Schema.cField)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Public Overrides Property Text() As String
        Get
            Return lbl_Caption.Text
        End Get
        Set(ByVal Value As String)
            lbl_Caption.Text = Value
        End Set
    End Property

    Public ReadOnly Property Caption() As System.Windows.Forms.Label
        Get
            ' This is useful if we need to snapshot a table UI for some reason
            Return lbl_Caption
        End Get
    End Property

    ''' <summary>
    ''' Stores the current bounds each time the box becomes visible.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        If Visible Then PushLocation()
        MyBase.OnVisibleChanged(e)
    End Sub

    Protected Overrides Sub OnMove(ByVal e As System.EventArgs)
        ' Adds the surface's scroll offset, which AutoScrollPosition gives as a negative value, to
        ' the location. It stores the bounds only when both X and Y differ from the recorded
        ' position, so a purely horizontal drag is stored at mouse-up.
        If SchemaPanel IsNot Nothing AndAlso (SchemaPanel.pnl_Surface.AutoScrollPosition.X * -1) + _
        Location.X <> _LastXYLocation.X AndAlso _
        (SchemaPanel.pnl_Surface.AutoScrollPosition.Y * -1) + Location.Y <> _LastXYLocation.Y Then
            PushLocation()
        End If
        MyBase.OnMove(e)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' Stores the new size, then asks the panel to redraw its surface.
        MyBase.OnResize(e)
        PushLocation()
        If Not SchemaPanel Is Nothing Then SchemaPanel.Redraw()
    End Sub

    Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
        ' Expects the nesting control → container → uSchemaPanel. The cast fails if the
        ' grandparent is another control type.
        If Parent Is Nothing OrElse Parent.Parent Is Nothing Then
            SchemaPanel = Nothing
        Else
            SchemaPanel = CType(Parent.Parent, uSchemaPanel)
            ' Reapplies the active or inactive caption colors, the list colors and the caption
            ' style from the new panel.
            If SchemaPanel.ActiveObject Is Me Then
                SetActive(False, False)
            Else
                SetInactive(False)
            End If
            SetListBGColor(False)
            lst_Fields.ForeColor = SchemaPanel.TableUIProperties.FieldListFG
            lbl_Caption.Font = SchemaPanel.TableUIProperties.CaptionFont
            lbl_Caption.Height = SchemaPanel.TableUIProperties.CaptionHeight
        End If
        MyBase.OnParentChanged(e)
    End Sub

    Public Sub CloseUI() Implements ITableObject.CloseUI
        ' Clears the table's back-reference and removes the control from its parent without
        ' disposing it.
        _table.TableUI = Nothing
        If Not (Parent Is Nothing) Then
            Parent.Controls.Remove(Me)
        End If
    End Sub

    Private Sub DeselectActiveField()
        With lst_Fields
            ' Switching SelectionMode to None and back, with ClearSelected around each switch,
            ' leaves no row selected. BeginUpdate/EndUpdate keep the list from repainting in
            ' between.
            .BeginUpdate()
            .ClearSelected()
            .SelectionMode = SelectionMode.None
            .ClearSelected()
            .SelectionMode = SelectionMode.One
            .ClearSelected()
            .EndUpdate()
        End With
    End Sub

    Public Function NewField() As Engine.Schema.cField
        Dim fld As Engine.Schema.cField
        ' The schema is flagged for saving only when the dialog returns a field.
        fld = fNewExpField.AddField(_table.Schema, _table)
        If Not fld Is Nothing Then _table.Schema.NeedsSaving = True
        Return fld
    End Function

    Private Sub mi_NewField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_NewField.Click
        NewField()
    End Sub

    Public Sub DeleteField()
        If Not SelectedField Is Nothing Then
            ' Only removes the field from the table's collection; this method does not touch the
            ' list.
            _table.Fields.Remove(SelectedField)
            _table.Schema.NeedsSaving = True
        End If
    End Sub

    Private Sub mi_DeleteField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mi_DeleteField.Click
        ' Only an ArgumentException from the removal is shown as a warning, and other exceptions
        ' propagate.
        Try
            DeleteField()
        Catch ex As ArgumentException
            MessageBox.Show(ex.Message, "SQL Designer", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub lst_Fields_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lst_Fields.MouseUp
        Dim Pt As Point = New Point(e.X, e.Y)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If Not SchemaPanel.ReadOnly Then
                Dim i As Integer
                i = lst_Fields.IndexFromPoint(Pt)
                ' A right-click first selects the row under the pointer, so SelectedField and the
                ' context-menu handlers refer to that row.
                lst_Fields.SelectedIndex = i
                If i >= 0 And i < lst_Fields.Items.Count Then
                    _cmIndex = i
                    ' Panel listeners get the first chance. The control's own menu opens only if
                    ' none of them reports the request as handled.
                    If Not FieldRightClicked(lst_Fields.PointToScreen(Pt)) Then
                        If lst_Fields.ClientRectangle.Contains(lst_Fields.PointToClient(Control.MousePosition)) Then
                            cm.Show(lst_Fields, Pt)
                        Else
                            ' If the pointer has left the list, the menu opens at the list's
                            ' bottom-left corner, converted from this control's coordinates to the
                            ' list's client coordinates.
                            cm.Show(lst_Fields, lst_Fields.PointToClient(PointToScreen(New Point(lst_Fields.Left, lst_Fields.Bottom))))
                        End If
                    End If
                Else
                    ' A right-click below the rows opens the table's context menu, not a field's.
                    SchemaPanel.RaiseSchemaElementContextMenuRequestEvent(_table, lst_Fields.PointToScreen(Pt))
                End If
            End If
        End If
    End Sub

    Private Function FieldRightClicked(ByVal pt As Point) As Boolean
        Dim handled As Boolean
        handled = SchemaPanel.RaiseFieldContextMenuRequestEvent(_table, pt)
        ' Or, not OrElse, so both events are always raised, and the request counts as handled if
        ' either reports it.
        handled = handled Or SchemaPanel.RaiseSchemaElementContextMenuRequestEvent(SelectedField, pt)
        Return handled
    End Function

    ''' <summary>
    ''' The selection change comes from a mouse or keyboard action in this list, so the table is
    ''' made active without clearing that selection.
    ''' </summary>
    Private Sub lst_Fields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_Fields.SelectedIndexChanged
        SetActive(False, False)
        If Not SchemaPanel Is Nothing Then
            SchemaPanel.ActiveObject = Me
        End If
    End Sub

    Private Sub pic_Close_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic_Close.MouseDown
        ' The close picture uses image 0 at rest, 1 while hovered and 2 while pressed, taken from
        ' the panel's image list.
        If Not SchemaPanel.ReadOnly Then pic_Close.Image = SchemaPanel.iml_Images.Images(2)
    End Sub

    Private Sub pic_Close_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Close.MouseEnter
        If Not SchemaPanel.ReadOnly Then pic_Close.Image = SchemaPanel.iml_Images.Images(1)
    End Sub

    Private Sub pic_Close_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic_Close.MouseLeave
        If Not SchemaPanel.ReadOnly Then pic_Close.Image = SchemaPanel.iml_Images.Images(0)
    End Sub

#End Region

    ''' <summary>
    ''' Ignored in a read-only panel. Otherwise it toggles between the two states.
    ''' </summary>
    Private Sub pic_MinRest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_MinRest.Click
        If Not SchemaPanel.ReadOnly Then
            If _IsMinimized Then
                RestoreHeight()
            Else
                Minimize()
            End If
        End If
    End Sub

    Private Sub lbl_Caption_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbl_Caption.MouseEnter
        RaiseMouseOverCaptionEvent(False)
    End Sub

    Private Sub lbl_Caption_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbl_Caption.MouseLeave
        RaiseMouseOverCaptionEvent(True)
    End Sub

    ''' <summary>
    ''' leaving=True raises the hover event with no element, which ends the hover report. False
    ''' reports this table as hovered.
    ''' </summary>
    Private Sub RaiseMouseOverCaptionEvent(ByVal leaving As Boolean)
        ' Mono raises MouseLeave also when the closing designer has taken the table off its panel.
        If leaving Then
            SchemaPanel?.RaiseSchemaElementMouseHoverEvent(Control.MousePosition)
        Else
            SchemaPanel?.RaiseSchemaElementMouseHoverEvent(_table, Control.MousePosition)
        End If
    End Sub

    ''' <summary>
    ''' Int32.MinValue means the pointer is not being tracked over the list. -1 means the last
    ''' position was over the empty area below the rows.
    ''' </summary>
    Private lastIndex As Integer = System.Int32.MinValue

    ''' <summary>
    ''' Raises events only when the row under the pointer changes. Entering at row 2 reports that
    ''' field directly. Moving below the rows (index -1) reports the table. Moving back onto row 0
    ''' from -1 first ends the table hover, then reports the field.
    ''' </summary>
    Private Sub lst_Fields_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lst_Fields.MouseMove
        Dim Pt As Point = New Point(e.X, e.Y)
        Dim index As Integer = lst_Fields.IndexFromPoint(Pt)
        If index <> lastIndex Then
            If index >= 0 AndAlso index < lst_Fields.Items.Count Then
                If lastIndex = -1 Then
                    RaiseMouseOverCaptionEvent(True)
                End If
                SchemaPanel.RaiseSchemaElementMouseHoverEvent(CType(CType(lst_Fields.Items(index), CommonUI.ListBoxMember).ValueMember, Engine.Schema.cField), lst_Fields.PointToScreen(Pt))
            Else
                RaiseMouseOverCaptionEvent(False)
            End If
            lastIndex = index
        End If
    End Sub

    ''' <summary>
    ''' Resets the sentinel, so the next entry reports its row even if it is the same row as before.
    ''' </summary>
    Private Sub lst_Fields_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_Fields.MouseLeave
        RaiseMouseOverCaptionEvent(True)
        lastIndex = System.Int32.MinValue
    End Sub

End Class
