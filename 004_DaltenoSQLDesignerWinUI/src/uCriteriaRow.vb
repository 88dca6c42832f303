' Shows one query condition as a clickable sentence: a field link, an operator link, and a run of
' value labels built from the operator's display template, plus a right-docked label for the next
' row's conjunction. The constructor shows the field and operator names, and setting the operator
' name rebuilds the value labels through PlaceConditionValues, GetNextConditionValuePart and
' GetValueLinkLabel. Every generated label goes into _linkCollection and carries a Tag code that
' later lookups, refreshes and key or click handlers read: -1 for a list, 0 to 8 for a value
' position, Nothing for literal text, and -2 for the conjunction label. Each menu this row opens
' belongs to the designer panel and is shared, so the row sets itself as Owner before building and
' showing it.
Option Strict Off
Option Explicit On

Imports Dalteno.SQLDesigner.Engine
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Schema

<System.ComponentModel.ToolboxItem(False)> Public Class uCriteriaRow
    Implements IConditionObject

    ''' <summary>
    ''' The condition this row displays and edits; every menu action and label text is read from or
    ''' applied to it.
    ''' </summary>
    Private _engine As cCondition

    ''' <summary>
    ''' The collection must exist before ComparisonTypeName is set, because that setter calls
    ''' PlaceConditionValues, which adds labels to the collection.
    ''' </summary>
    Public Sub New(ByVal engine As cCondition, ByVal DesignControl As uQueryPanel)
        MyBase.New(DesignControl)

        InitializeComponent()

        _engine = engine
        _linkCollection = New GenericCollection()

        If Not _engine Is Nothing AndAlso Not _engine.ComparisonField Is Nothing Then
            Me.FieldName = _engine.DisplayName
            Me.ComparisonTypeName = _engine.ComparisonTypeDisplayName
        End If

        ' User painting, painting only in WM_PAINT and double buffering together reduce flicker
        ' while labels are rebuilt.
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)

        lnk_Field.LinkColor = DesignControl.FieldLinkLabelColor
        lnk_Operator.LinkColor = DesignControl.OperatorLinkLabelColor

        ' In join conditions the row only shows the field, so the command pad and operator are
        ' hidden and the field link area is cleared.
        If engine.Parent.Mode = ConditionsModes.Join Then
            pnlCommand.Visible = False
            lnk_Operator.Visible = False
            lnk_Field.LinkArea = Nothing
        End If
    End Sub

    Private Sub pic_Pad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pic_Pad.Click
        If Not Me.DesignControl.ReadOnly Then
            ' The aggregate submenu is asked for again on each click, added only while the menu is
            ' shown, and removed afterwards so repeated clicks do not pile up copies.
            Dim SubMenu As MenuItem = Me.DesignControl.GetAggregateFunctionMenu(_engine)

            Me.mnuRowItem.MenuItems.Add(SubMenu)

            ' Remove moves the condition up one group level, so it is hidden when the condition's
            ' group has no parent group to move into.
            If Me.Engine.Parent.Parent Is Nothing Then
                mnuRowItem_Remove.Visible = False
            Else
                mnuRowItem_Remove.Visible = True
            End If

            ' A mouse click opens the menu at the cursor; when the cursor is outside the pad, as
            ' with keyboard activation, the menu is anchored at the pad's bottom-left corner
            ' instead.
            If pic_Pad.ClientRectangle.Contains(pic_Pad.PointToClient(Control.MousePosition)) Then
                mnuRowItem.Show(pic_Pad, pic_Pad.PointToClient(Control.MousePosition))
            Else
                mnuRowItem.Show(pic_Pad, pic_Pad.PointToClient(Me.PointToScreen(New Point(pic_Pad.Left, pic_Pad.Bottom))))
            End If
            ' ContextMenu.Show does not return until the menu closes, so the submenu can be
            ' detached right after it.
            Me.mnuRowItem.MenuItems.Remove(SubMenu)
        End If
    End Sub

#Region " Condition Values "

    ''' <summary>
    ''' Used only as part of the names given to literal-text labels.
    ''' </summary>
    Private _linkCount As Integer
    ''' <summary>
    ''' Every label created by PlaceConditionValues, in creation order, including the conjunction
    ''' label; ClearValueLabels empties it.
    ''' </summary>
    Private _linkCollection As GenericCollection
    ''' <summary>
    ''' Also stored in _linkCollection, so ClearValueLabels disposes it and resets this reference.
    ''' </summary>
    Private _conjunctionLabel As LinkLabel

    ''' <summary>
    ''' Reads and writes the conjunction label's text; before the labels are placed, or after they
    ''' are cleared, the getter returns an empty string and the setter does nothing.
    ''' </summary>
    Public Property ConjunctionLabel() As String
        Get
            If Not _conjunctionLabel Is Nothing Then Return _conjunctionLabel.Text
            Return String.Empty
        End Get
        Set(ByVal Value As String)
            If Not _conjunctionLabel Is Nothing Then
                _conjunctionLabel.Text = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Rebuilds all value labels from scratch; with no comparison type only the conjunction label
    ''' is created.
    ''' </summary>
    Public Sub PlaceConditionValues() Implements IConditionObject.PlaceConditionValues
        Dim fmt As String
        Dim link As LinkLabel
        Dim singleItem As Boolean = False

        ClearValueLabels()

        If Not Me.Engine.ComparisonType Is Nothing Then
            ' A query-editor value, or a function value with a provider, shows the whole template,
            ' while a prompt or field source shows a single label: "@l" for list operators, "@1"
            ' otherwise.
            Select Case Me.Engine.ValueSourceType
                Case ValueSourceTypes.QueryEditor
                    fmt = Me.Engine.ComparisonType.DisplayTemplate
                    ' Each call removes the part it turned into a label from fmt, so the loop ends
                    ' once the template is used up.
                    Do While Len(fmt) > 0
                        link = GetNextConditionValuePart(fmt)
                        Me.pnlRow.Controls.Add(link)
                        ' BringToFront moves each new left-docked label to the front of the
                        ' z-order, which WinForms docks last, so labels read left to right in
                        ' template order.
                        link.BringToFront()
                    Loop

                Case ValueSourceTypes.UserPrompt
                    If Me.Engine.ComparisonType.IsList Then
                        fmt = "@l"
                        link = GetNextConditionValuePart(fmt)
                    Else
                        fmt = "@1"
                        link = GetNextConditionValuePart(fmt)
                    End If
                    Me.pnlRow.Controls.Add(link)
                    link.BringToFront()

                Case ValueSourceTypes.FunctionResult
                    If Not Me.Engine.ValueProvider Is Nothing Then
                        fmt = Me.Engine.ComparisonType.DisplayTemplate
                        Do While Len(fmt) > 0
                            link = GetNextConditionValuePart(fmt)
                            Me.pnlRow.Controls.Add(link)
                            link.BringToFront()
                        Loop
                    End If

                Case ValueSourceTypes.FieldValue
                    fmt = "@1"
                    link = GetNextConditionValuePart(fmt)
                    Me.pnlRow.Controls.Add(link)
                    link.BringToFront()

            End Select
        End If

        'Create label which will show conjunction from row below [if present]
        link = New LinkLabel()
        With link
            .Size = New System.Drawing.Size(40, 16)
            .AutoSize = True
            .BackColor = System.Drawing.Color.Transparent
            .Dock = System.Windows.Forms.DockStyle.Right
            .TabStop = False
            .LinkArea = New LinkArea(0, 0)
            .Tag = -2
            .Text = String.Empty
            pnlRow.Controls.Add(link)
            link.BringToFront()
        End With
        _linkCollection.Add(link)
        _conjunctionLabel = link
    End Sub

    Private Function GetNextConditionValuePart(ByRef fmt As String) As LinkLabel

        ' AtPos is 1-based, so 0 means no "@" and 1 means fmt starts with one.
        Dim AtPos As Integer = fmt.IndexOf("@") + 1

        If AtPos = 1 Then
            ' LCase lets "@L" match the list marker as well; digits 1 to 9 become value item
            ' indexes 1 to 9.
            Select Case LCase(Mid(fmt, 1, 2))
                Case "@1", "@2", "@3", "@4", "@5", "@6", "@7", "@8", "@9"
                    GetNextConditionValuePart = GetValueLinkLabel(Me.Engine, CommonUI.ValueTemplatePart.ValueItem, CInt(Mid(fmt, 2, 1)))
                Case "@l"
                    GetNextConditionValuePart = GetValueLinkLabel(Me.Engine, CommonUI.ValueTemplatePart.ValueList, 0)
                ' An "@" not followed by a digit or "l" is kept as literal text up to the next
                ' "@"; for "@x@1" this yields the text "@x" and leaves "@1".
                Case Else
                    fmt = Mid$(fmt, 2)
                    AtPos = fmt.IndexOf("@") + 1
                    If AtPos > 0 Then
                        GetNextConditionValuePart = GetValueLinkLabel(Me.Engine, CommonUI.ValueTemplatePart.TextPart, 0, "@" & Mid$(fmt, 1, AtPos - 1))
                        fmt = Mid(fmt, AtPos)
                        ' fmt now starts at the next "@", so the two-character drop below is skipped.
                        Exit Function
                    ElseIf AtPos = 0 Then
                        GetNextConditionValuePart = GetValueLinkLabel(Me.Engine, CommonUI.ValueTemplatePart.TextPart, 0, "@" & fmt)
                        fmt = String.Empty
                    Else
                        GetNextConditionValuePart = Nothing
                    End If
            End Select
            ' Drops the two-character marker just handled; a marker at the very end leaves fmt
            ' empty.
            If Len(fmt) > 2 Then
                fmt = Mid(fmt, 3)
            Else
                fmt = String.Empty
            End If
        ElseIf AtPos > 0 Then
            GetNextConditionValuePart = GetValueLinkLabel(Me.Engine, CommonUI.ValueTemplatePart.TextPart, 0, Mid$(fmt, 1, AtPos - 1))
            fmt = Mid(fmt, AtPos)
        Else
            GetNextConditionValuePart = GetValueLinkLabel(Me.Engine, CommonUI.ValueTemplatePart.TextPart, 0, fmt)
            fmt = String.Empty
        End If

    End Function

    ''' <summary>
    ''' Returns the first list label (Tag -1) or first value label (Tag 0) in creation order, or
    ''' Nothing when the row has neither; text parts (Tag Nothing) and the conjunction label (-2)
    ''' never match.
    ''' </summary>
    Public Function GetReferenceToFirstValueLabel() As LinkLabel
        For Each lnk As LinkLabel In _linkCollection
            If Not lnk.Tag Is Nothing Then
                If CInt(lnk.Tag) = -1 OrElse CInt(lnk.Tag) = 0 Then
                    Return lnk
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Overload for value and list labels, which need no literal text.
    ''' </summary>
    Private Function GetValueLinkLabel(ByVal Condition As cCondition, ByVal Part As CommonUI.ValueTemplatePart, ByVal Index As Integer) As LinkLabel
        Return GetValueLinkLabel(Condition, Part, Index, String.Empty)
    End Function

    ''' <summary>
    ''' Creates, configures and records one label. Index is the 1-based template number for value
    ''' items and is ignored for lists and text; the label is added to _linkCollection but not to
    ''' the panel.
    ''' </summary>
    Private Function GetValueLinkLabel(ByVal Condition As cCondition, ByVal Part As CommonUI.ValueTemplatePart, ByVal Index As Integer, ByVal text As String) As LinkLabel

        Dim Link As New LinkLabel()
        Link.Size = New System.Drawing.Size(40, 16)
        Link.AutoSize = True
        Link.BackColor = System.Drawing.Color.Transparent
        Link.Dock = System.Windows.Forms.DockStyle.Left
        Link.LinkColor = Me.DesignControl.ValueLinkLabelColor

        Select Case Part
            Case CommonUI.ValueTemplatePart.ValueList
                Link.Name = "lnk_Value_List"
                ' A query-editor list shows a count instead of its values, e.g. three values give
                ' "<List: 3 Entries> " and one gives "<List: 1 Entry> ".
                If Me.Engine.ValueSourceType = ValueSourceTypes.QueryEditor Then
                    If Me.Engine.ConditionValues Is Nothing OrElse Me.Engine.ConditionValues.Length = 0 Then
                        Link.Text = "<Enter List> "
                    Else
                        Link.Text = String.Format("<List: {0} {1}> ", Me.Engine.ConditionValues.Length, IIf(Me.Engine.ConditionValues.Length = 1, "Entry", "Entries"))
                    End If
                Else
                    Select Case Condition.ValueSourceType
                        Case ValueSourceTypes.QueryEditor
                            ' template specifies constant value - return value from engine
                            Link.Text = Me.Engine.DisplayConditionValue(Index - 1).Trim()
                        Case ValueSourceTypes.UserPrompt
                            Link.Text = "Prompt: " & Me.Engine.ValueSourceTitle
                        Case ValueSourceTypes.FieldValue
                            ' Shows the display name of the schema field whose name is held in
                            ' ValueSourceTitle.
                            Link.Text = "Field: " & Me.Engine.Parent.Query.Schema.FindFieldByName(Me.Engine.ValueSourceTitle).DisplayName
                        Case ValueSourceTypes.FunctionResult
                            If Not _engine.ValueProvider Is Nothing Then
                                Link.Text = _engine.ValueProvider.GetDisplayText(_engine.ConditionValue(Index))
                            End If
                    End Select
                End If
                ' Each clickable label ends with a space, and the link area stops one character
                ' short so the space works as an unclickable gap.
                Link.LinkArea = New LinkArea(0, Len(Link.Text) - 1)
                AddHandler Link.LinkClicked, AddressOf LinkLabelValueL_Clicked
                AddHandler Link.KeyDown, AddressOf LinkLabelValue_KeyDown
                ' Tag -1 marks the list label for ClearValueLabels, the key handler, menus and
                ' GetReferenceToFirstValueLabel.
                Link.Tag = -1
                ' The list label tabs directly after the operator.
                Link.TabIndex = Me.lnk_Operator.TabIndex + 1

            Case CommonUI.ValueTemplatePart.ValueItem
                Select Case Condition.ValueSourceType
                    ' Template numbers are 1-based and engine values 0-based, so "@1" shows
                    ' DisplayConditionValue(0).
                    Case ValueSourceTypes.QueryEditor
                        ' template specifies constant value - return value from engine
                        Link.Text = Me.Engine.DisplayConditionValue(Index - 1)?.Trim()
                    Case ValueSourceTypes.UserPrompt
                        Link.Text = "Prompt: " & Me.Engine.ValueSourceTitle
                    Case ValueSourceTypes.FieldValue
                        Link.Text = "Field: " & Me.Engine.Parent.Query.Schema.FindFieldByName(Me.Engine.ValueSourceTitle)?.DisplayName
                    Case ValueSourceTypes.FunctionResult
                        If Not Me.Engine.ValueProvider Is Nothing Then
                            Link.Text = Me.Engine.ValueProvider.GetDisplayText(Me.Engine.ConditionValue(Index - 1))
                        End If
                End Select
                Link.Name = "lnk_Value_" & Index.ToString()
                ' A blank value shows a placeholder so the label still has clickable text.
                If Link.Text.Trim.Length = 0 Then Link.Text = "<Enter Value>"
                Link.Text = Link.Text & " "
                Link.LinkArea = New LinkArea(0, Len(Link.Text) - 1)
                AddHandler Link.LinkClicked, AddressOf LinkLabelValueI_Clicked
                AddHandler Link.KeyDown, AddressOf LinkLabelValue_KeyDown
                ' Tag is the 0-based value position (0 to 8 for "@1" to "@9"); it becomes the
                ' menu's ValueID and selects the label in RefreshValueLinkLabel.
                Link.Tag = Index - 1
                ' Value item n tabs n places after the operator, so tab order follows the template
                ' numbers.
                Link.TabIndex = Me.lnk_Operator.TabIndex + Index

            Case CommonUI.ValueTemplatePart.TextPart
                Link.Name = "lnk_Value_Text" & Me._linkCount.ToString() & "_" & text
                Link.Text = text
                ' An empty text part becomes a single space so the label still takes up room.
                If Link.Text.Length = 0 Then Link.Text = " "
                Link.TabStop = False
                Link.LinkArea = New LinkArea(0, 0)
                ' Tag Nothing makes text labels invisible to value lookups, handler removal and
                ' refreshes.
                Link.Tag = Nothing

        End Select

        _linkCollection.Add(Link)

        Return Link

    End Function

    ''' <summary>
    ''' Walks backwards because RemoveAt shifts later items; each label loses the handlers matching
    ''' its tag, leaves the panel and is disposed.
    ''' </summary>
    Private Sub ClearValueLabels()

        If _linkCollection.Count() > 0 Then
            Dim Link As LinkLabel
            Dim MaxIndex As Integer = _linkCollection.Count() - 1
            For I As Integer = MaxIndex To 0 Step -1
                Link = CType(_linkCollection(I), LinkLabel)
                If Not Link.Tag Is Nothing Then
                    Select Case Convert.ToInt16(Link.Tag)
                        Case -1
                            RemoveHandler Link.LinkClicked, AddressOf LinkLabelValueL_Clicked
                        Case 0 To 8
                            RemoveHandler Link.LinkClicked, AddressOf LinkLabelValueI_Clicked
                    End Select
                End If
                ' KeyDown is removed from every label; for text labels and the conjunction label,
                ' which never had it added, the removal changes nothing.
                RemoveHandler Link.KeyDown, AddressOf LinkLabelValue_KeyDown
                pnlRow.Controls.Remove(Link)
                _linkCollection.RemoveAt(I)
                Link.Dispose()
                Link = Nothing
            Next

            ' Reset only when labels were cleared, so the conjunction property stops touching a
            ' disposed label.
            _conjunctionLabel = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Updates label text without rebuilding the row. Index -1 refreshes every value label in
    ''' order, giving the nth one the nth engine value; any other index updates only the label whose
    ''' Tag equals it and then stops.
    ''' </summary>
    Public Sub RefreshValueLinkLabel(ByVal index As Integer) Implements IConditionObject.RefreshValueLinkLabel
        Dim intCurrentIndex As Integer

        If index = -1 Then
            intCurrentIndex = 0
        Else
            intCurrentIndex = index
        End If

        For Each Link As LinkLabel In _linkCollection
            Dim intPart As Integer
            intPart = CInt(Link.Tag)

            ' A list label is the only value label in its row, so once it is updated the loop
            ' ends.
            If intPart = -1 Then
                ' Show the String Value if the ValueList has 1 value
                If Me.Engine.ValueSourceType = ValueSourceTypes.QueryEditor Then
                    If Me.Engine.ConditionValues Is Nothing OrElse Me.Engine.ConditionValues.Length = 0 Then
                        Link.Text = "<Enter List> "
                    Else
                        Link.Text = String.Format("<List: {0} {1}> ", Me.Engine.ConditionValues.Length, IIf(Me.Engine.ConditionValues.Length = 1, "Entry", "Entries"))
                    End If
                Else
                    ' Any source other than the query editor shows the first engine value as the
                    ' list label's text.
                    Link.Text = Me.Engine.DisplayConditionValue(0) & " "
                End If
                Link.LinkArea = New LinkArea(0, Len(Link.Text) - 1)

                Exit For
            Else
                ' Skips text labels (Tag Nothing) and the conjunction label (Tag -2).
                If Not Link.Tag Is Nothing AndAlso (Not TypeOf Link.Tag Is Integer Or CInt(Link.Tag) <> -2) Then
                    ' Only show the 0 index of the value if the first Value is a Predefined TextChoices
                    If Me.Engine.ValueSourceType = ValueSourceTypes.UserPrompt AndAlso intCurrentIndex > 0 Then
                        Link.Visible = False
                    Else
                        If Not Link.Tag Is Nothing AndAlso (index = -1 OrElse CInt(Link.Tag) = index) Then

                            Link.Text = Trim(Me.Engine.DisplayConditionValue(intCurrentIndex)) & " "
                            If Link.Text.Trim.Length = 0 Then Link.Text = "<Enter Value> "

                            Link.LinkArea = New LinkArea(0, Len(Link.Text) - 1)

                            ' Only a refresh of all labels moves on to the next engine value; a
                            ' single-index refresh stops after its label.
                            If index = -1 Then
                                intCurrentIndex = intCurrentIndex + 1
                            Else
                                Exit For
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Refreshes the text of all value labels through the index -1 path.
    ''' </summary>
    Public Sub RefreshValueLinkLabels() Implements IConditionObject.RefreshValueLinkLabels

        Me.RefreshValueLinkLabel(-1)

    End Sub

    ''' <summary>
    ''' Space opens the inline editor for the focused value label; the context-menu key opens the
    ''' same menu a click does, chosen by the label's tag.
    ''' </summary>
    Private Sub LinkLabelValue_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)

        If Not Me.DesignControl.ReadOnly Then
            If e.KeyCode = Keys.Space Then
                DesignControl.ActivateEditor(Me, CType(sender, LinkLabel), False)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Apps Then
                If Not CType(sender, LinkLabel).Tag Is Nothing Then
                    Select Case Convert.ToInt16(CType(sender, LinkLabel).Tag)
                        Case -1
                            ' The click handlers ignore their event arguments, so Nothing is
                            ' passed.
                            LinkLabelValueL_Clicked(sender, Nothing)
                        Case 0 To 8
                            LinkLabelValueI_Clicked(sender, Nothing)
                    End Select
                End If
            End If
        End If

    End Sub

    Private Sub LinkLabelValueI_Clicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)

        LinkLabelValueShowMenu(CType(sender, LinkLabel))

    End Sub

    Private Sub LinkLabelValueL_Clicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)

        LinkLabelValueShowMenu(CType(sender, LinkLabel))

    End Sub

    ''' <summary>
    ''' Points the shared values menu at this row and at the label's tag (-1 for the list, otherwise
    ''' the value position), rebuilds it for this condition, then shows it at the cursor or below
    ''' the label.
    ''' </summary>
    Private Sub LinkLabelValueShowMenu(ByVal sender As LinkLabel)

        If Not Me.DesignControl.ReadOnly Then
            Me.DesignControl.cm_Values.Owner = Me
            Me.DesignControl.cm_Values.ValueID = CInt(sender.Tag)
            Me.DesignControl.BuildValueMenu(_engine)

            If sender.ClientRectangle.Contains(sender.PointToClient(Control.MousePosition)) Then
                DesignControl.cm_Values.Show(sender, sender.PointToClient(Control.MousePosition))
            Else
                DesignControl.cm_Values.Show(sender, sender.PointToClient(Me.PointToScreen(New Point(sender.Left, sender.Bottom))))
            End If
        End If

    End Sub


#End Region

    ''' <summary>
    ''' Points the shared fields menu at this row and rebuilds it in criteria mode before showing
    ''' it.
    ''' </summary>
    Private Sub lnk_Field_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnk_Field.LinkClicked

        If Not Me.DesignControl.ReadOnly Then
            Me.DesignControl.cm_Fields.Owner = Me
            Me.DesignControl.RebuildFieldsMenu(PanelModes.Criteria)

            If lnk_Field.ClientRectangle.Contains(lnk_Field.PointToClient(Control.MousePosition)) Then
                DesignControl.cm_Fields.Show(Me.lnk_Field, Me.lnk_Field.PointToClient(Cursor.Position))
            Else
                DesignControl.cm_Fields.Show(Me.lnk_Field, Me.lnk_Field.PointToClient(Me.PointToScreen(New Point(Me.lnk_Field.Left, lnk_Field.Bottom))))
            End If
        End If

    End Sub

    Private Sub lnk_Operator_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnk_Operator.LinkClicked

        If Not Me.DesignControl.ReadOnly Then
            ' Operators depend on the chosen field, so without one a throwaway menu with a hint is
            ' shown instead.
            If _engine.ComparisonField Is Nothing Then
                Dim cm As New ContextMenu()
                cm.MenuItems.Add("You need to select a field first.")
                If lnk_Operator.ClientRectangle.Contains(lnk_Operator.PointToClient(Control.MousePosition)) Then
                    cm.Show(lnk_Operator, lnk_Operator.PointToClient(Control.MousePosition))
                Else
                    cm.Show(Me.lnk_Operator, Me.lnk_Operator.PointToClient(Me.PointToScreen(New Point(Me.lnk_Operator.Left, Me.lnk_Operator.Bottom))))
                End If
            Else
                Me.DesignControl.cm_Operators.Owner = Me
                Me.DesignControl.BuildOperatorMenu(Me.Engine)

                If lnk_Operator.ClientRectangle.Contains(lnk_Operator.PointToClient(Control.MousePosition)) Then
                    DesignControl.cm_Operators.Show(Me.lnk_Operator, Me.lnk_Operator.PointToClient(Control.MousePosition))
                Else
                    DesignControl.cm_Operators.Show(Me.lnk_Operator, Me.lnk_Operator.PointToClient(Me.PointToScreen(New Point(Me.lnk_Operator.Left, Me.lnk_Operator.Bottom))))
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The group is added through the condition; the designer's scroll position is saved first and
    ''' put back afterwards.
    ''' </summary>
    Private Sub mnuRowItem_AddGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRowItem_AddGroup.Click
        Dim aPos As Point = Me.DesignControl.AutoScrollPosition

        Me.Engine.GroupifyAndAdd()

        Me.Selected = True

        ' AutoScrollPosition reads back negative offsets but takes positive ones, hence the sign
        ' flip; the row is then scrolled into view only when it lies outside the visible area.
        If aPos <> Me.DesignControl.AutoScrollPosition Then Me.DesignControl.AutoScrollPosition = New Point(-aPos.X, -aPos.Y)
        If ((Me.DesignControl.Height + Me.DesignControl.AutoScrollPosition.Y * -1) < Me.Bottom) OrElse ((Me.DesignControl.Height + Me.DesignControl.AutoScrollPosition.Y) < Me.Top) Then Me.DesignControl.ScrollControlIntoView(Me)

    End Sub
    ''' <summary>
    ''' Moves the condition out of its group into the group's parent, one level up; nothing happens
    ''' when the group is already top level.
    ''' </summary>
    Private Sub mnuRowItem_Remove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRowItem_Remove.Click
        Dim Engine As cConditionGroup = Me.Engine.Parent

        If Not Engine.Parent Is Nothing Then
            Engine.DeleteCondition(Me.Engine)
            Engine.Parent.AddCondition(Me.Engine)
        End If
    End Sub

#Region "Condition Display"

    Public ReadOnly Property Engine() As cCondition
        Get
            Return Me._engine
        End Get
    End Property

    Public Property ComparisonTypeName() As String Implements IConditionObject.ComparisonTypeName
        Get
            Return Me.lnk_Operator.Text
        End Get
        Set(ByVal Value As String)
            ' An empty or missing name shows "? " so the operator link can still be clicked;
            ' setting this property always rebuilds the value labels.
            If Value Is Nothing OrElse Value = String.Empty Then
                Me.lnk_Operator.Text = "?" & " "
                Me.lnk_Operator.LinkArea = New LinkArea(0, Me.lnk_Operator.Text.Length - 1)
            Else
                Me.lnk_Operator.Text = Value & " "
                Me.lnk_Operator.LinkArea = New LinkArea(0, Len(Value))
            End If

            Me.PlaceConditionValues()
        End Set
    End Property

    Public Property FieldName() As String Implements IConditionObject.FieldName
        Get
            Return Me.lnk_Field.Text
        End Get
        Set(ByVal Value As String)
            ' When full field names are turned on and the field is known, the passed value is
            ' ignored and the full name is shown without a trailing space.
            If DesignControl.DisplayFullFieldName AndAlso Not Me.Engine Is Nothing AndAlso Not Me.Engine.ComparisonField Is Nothing AndAlso Not DesignControl Is Nothing Then
                Me.lnk_Field.Text = Me.Engine.ComparisonField.FullFieldName
            Else
                Me.lnk_Field.Text = Value & " "
            End If
            Me.lnk_Field.LinkArea = New LinkArea(0, Len(Me.lnk_Field.Text))
            ' The tooltip always gives the full field name, whatever the label shows.
            If Not Me.Engine Is Nothing AndAlso Not Me.Engine.ComparisonField Is Nothing AndAlso Not DesignControl Is Nothing AndAlso Not DesignControl.ToolTip Is Nothing AndAlso Not lnk_Field Is Nothing Then
                DesignControl.ToolTip.SetToolTip(lnk_Field, "Full Field Name: " & Me.Engine.ComparisonField.FullFieldName)
            End If

        End Set
    End Property

#End Region

    ''' <summary>
    ''' Chooses the row to select after the delete before removing this one, since the sibling index
    ''' changes afterwards: the row above, or the row below when this is the first row. With rows 0
    ''' to 2, deleting row 0 selects the old row 1; a single row leaves nothing to select.
    ''' </summary>
    Private Sub mnuRowItem_DeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRowItem_DeleteRow.Click
        Dim G As uGroupBase = CType(Me.Engine.Parent.UIObject, uGroupBase)
        Dim I As Integer
        Dim C As Control = Nothing

        If G.Rows.Count > 1 Then
            I = G.Rows.GetChildIndex(Me)
            If I > 0 Then
                I = I - 1
            ElseIf I = 0 Then
                I = I + 1
            End If
            C = G.Rows.Item(I)
        End If

        Me.Engine.Parent.DeleteCondition(Me.Engine)

        ' No selection happens when this was the only row or the neighbour is not a row control.
        If TypeOf C Is uRowBase Then
            CType(C, uRowBase).Selected = True
            If Not DesignControl.IsControlInScrollView(C) Then
                DesignControl.ScrollControlIntoView(C)
            End If
        End If


    End Sub

#Region " Selected "
    ''' <summary>
    ''' Return or Set a value indicating whether cRow is selected 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Overrides Property Selected() As Boolean
        Get
            Return MyBase.Selected
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Selected = Value
            If Value AndAlso Not DesignControl.EditorOpen Then
                ' set focus on control ready for any keypress but dont set focus if 
                ' an Editor is about to become the active control
                Me.lnk_Field.Focus()
            End If

        End Set
    End Property

#End Region


    ''' <summary>
    ''' Mouse enter:
    '''     Raise hover event for designer control to handle
    ''' </summary>
    ''' <param name="sender">.NET Object</param>
    ''' <param name="e">.NET EventArgs</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub lnk_Field_MouseEnter(sender As Object, e As EventArgs) Handles lnk_Field.MouseEnter
        ' Raises the hover event with the condition's field, which may be Nothing before a field
        ' is picked.
        If Not Me.Engine Is Nothing Then DesignControl.RaiseFieldHoverEvent(Me.Engine.ComparisonField)
    End Sub

    ''' <summary>
    ''' Mouse leave:
    '''     Raise hover event for designer control to handle
    ''' </summary>
    ''' <param name="sender">.NET Object</param>
    ''' <param name="e">.NET EventArgs</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub lnk_Field_MouseLeave(sender As Object, e As EventArgs) Handles lnk_Field.MouseLeave
        ' Raising the hover event with Nothing lets listeners clear any field hover state.
        DesignControl.RaiseFieldHoverEvent(Nothing)
    End Sub


    ''' <summary>
    ''' Deactivate: 
    '''     Clear tooltip
    ''' </summary>
    ''' <remarks>
    ''' Fix VS2017 15.7 issue with tooltip remaining after row deleted
    ''' </remarks>
    Protected Overrides Sub Closing()

        ' An empty tooltip text removes the tooltip so it does not linger after the row closes.
        If Not DesignControl Is Nothing AndAlso Not DesignControl.ToolTip Is Nothing AndAlso Not lnk_Field Is Nothing Then DesignControl.ToolTip.SetToolTip(lnk_Field, "")

    End Sub



End Class
