' Builds and drives the query designer's editing surface for one cQuery. The engine calls
' CreateGroup, CreateRow and AddToGroup through ISQLGUI, and this control creates and docks the
' matching group and row controls. Three shared context menus (fields, operators, values) are
' rebuilt for whichever row opens them, and their ElementSelected handlers write the pick back
' onto that row's engine object. A typed value is entered in an inline editor that takes the place
' of a link label until the editor raises EditFinished. PanelMode picks criteria or return-field
' rows, and a message filter routes mouse clicks to groups for row selection.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Dalteno.SQLDesigner.Engine
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query

<ToolboxBitmap(GetType(uSchemaPanel), _
 "uQueryPanel.bmp"), _
 DefaultEvent("FieldHover")> Partial Public Class uQueryPanel
    Implements ISQLGUI, IMessageFilter

#Region " Variables "
    ''' <summary>
    ''' The return-field group built by CreateGroup for a cReturnFields engine group. It stays
    ''' Nothing in criteria use, and a later return-field CreateGroup replaces it rather than adding
    ''' a second one.
    ''' </summary>
    Private _retGroup As uReturnGroup

    ''' <summary>
    ''' Raised through RaiseFieldHoverEvent when a schema element is highlighted in the fields menu,
    ''' carrying that element's FieldObject.
    ''' </summary>
    Public Event FieldHover(sender As Object, e As FieldHoverEventArgs)

    ''' <summary>
    ''' Raised after each new group control is docked and scrolled into view, whether it is a
    ''' criteria group or the return group. Exactly one of the argument's two group properties is
    ''' set.
    ''' </summary>
    Public Event NewGroupCreated As EventHandler(Of NewUIGroupCreatedEventArgs)
    ''' <summary>
    ''' Raised at the end of BuildFieldsMenu, and only when a handler is attached. Whatever the
    ''' handler puts in Items is appended after the schema's own entries.
    ''' </summary>
    Public Event FieldPickMenuBuild(sender As Object, e As FieldPickMenuBuildEventArgs)

#End Region

    Public Sub New()
        InitializeComponent()

        ' Opaque with UserPaint means the background is not erased before painting. With double
        ' buffering, the many nested row controls repaint without flicker, and UpdateStyles
        ' applies the new styles at once.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.Opaque Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        Me.UpdateStyles()

        ' One instance of each menu serves every row in this panel. The handlers learn which row
        ' and which link label opened a menu from its Owner and SourceControl, and they clear
        ' Owner once a choice is applied.
        cm_Fields = New CommonUI.ContextMenuEx
        cm_Operators = New CommonUI.ContextMenuEx
        cm_Values = New CommonUI.ContextMenuEx

        AddHandler cm_Fields.ElementSelected, AddressOf FieldClicked
        AddHandler cm_Operators.ElementSelected, AddressOf OperatorClicked
        AddHandler cm_Values.ElementSelected, AddressOf ValueClicked

        UISettings.OpenSurface()
    End Sub

    Public Sub New(ByVal Query As cQuery)
        ' Setting Query right after construction builds the fields menu with PanelMode still at
        ' its default value, so the menu starts out built for that default mode.
        Me.New()
        Me.Query = Query
    End Sub

#Region " ISQLGUI Members "

    Private _Query As cQuery
    Private WithEvents _Schema As Engine.Schema.cSchema
    Private _ReturnFields As cReturnFields

    ''' <summary>
    ''' Creates and adds the first group to the GUI.
    ''' </summary>
    ''' <returns>The first group-based UI object.</returns>
    ''' <remarks>May return a uConditionGroup or a uReturnGroup</remarks>
    Public Function CreateGroup(ByVal Engine As Engine.Common.IEngineGroup) As Engine.Common.IUIGroup Implements ISQLGUI.CreateGroup
        ' Query-definition-changed events stay suspended while the group control is built. They
        ' are resumed in Finally, so a failed cast below still resumes them.
        Try
            _Query.SuspendQueryDefinitionChangedEvent()

            ' Any engine group that is not a cConditionGroup is taken to be cReturnFields, and any
            ' other type fails the cast in the Else branch.
            If TypeOf Engine Is cConditionGroup Then
                Dim cg As cConditionGroup = CType(Engine, cConditionGroup)
                Dim tmpGroup As New uCriteriaGroup(cg, Me)

                pnlRows.SuspendLayout()

                ' A root condition group is added straight to this control, while a nested one is
                ' added to its parent's uCriteriaGroup. A parent's UI object therefore has to
                ' exist before its children are created.
                If cg.Parent Is Nothing Then
                    Me.Controls.Add(tmpGroup)
                Else
                    CType(cg.Parent.UIObject, uCriteriaGroup).Add(tmpGroup)
                End If
                ' BringToFront puts the group at child index 0, which WinForms docks last. A new
                ' Top group therefore appears below the Top groups already present, and a new
                ' Bottom (combo) group appears above earlier Bottom ones.
                If cg.Mode = ConditionsModes.Combo Then
                    tmpGroup.Dock = System.Windows.Forms.DockStyle.Bottom
                Else
                    tmpGroup.Dock = System.Windows.Forms.DockStyle.Top
                End If
                tmpGroup.BringToFront()

                ' ResumeLayout(True) forces the pending layout now, so the new group has its final
                ' bounds before ScrollControlIntoView measures it.
                pnlRows.ResumeLayout(True)
                pnlRows.ScrollControlIntoView(tmpGroup)

                RaiseEvent NewGroupCreated(Me, New NewUIGroupCreatedEventArgs(tmpGroup))

                Return tmpGroup
            Else
                ' The engine's return-field collection is kept so that Clear and ReadOnly can
                ' reach the group control through its UIObject.
                _ReturnFields = CType(Engine, cReturnFields)
                _retGroup = New uReturnGroup(_ReturnFields, Me)

                pnlRows.SuspendLayout()

                Me.Controls.Add(_retGroup)
                _retGroup.Dock = Windows.Forms.DockStyle.Top
                _retGroup.BringToFront()

                pnlRows.ResumeLayout(True)
                pnlRows.ScrollControlIntoView(_retGroup)

                RaiseEvent NewGroupCreated(Me, New NewUIGroupCreatedEventArgs(_retGroup))

                Return _retGroup
            End If
        Finally
            _Query.ResumeQueryDefinitionChangedEvent(True)
        End Try
    End Function

    Public ReadOnly Property ReturnGroup() As uReturnGroup
        Get
            ' Equivalent to returning _retGroup directly; the result is Nothing until CreateGroup
            ' has built a return group.
            If _retGroup IsNot Nothing Then
                Return _retGroup
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only constructs the row control; AddToGroup places it later. The row type follows PanelMode
    ''' alone, so in criteria mode engineObject must be a cCondition and in any other mode a
    ''' cReturnField, or the cast throws.
    ''' </summary>
    Public Function CreateRow(ByVal engineObject As Engine.Common.IEngineObject) As Engine.Common.IUIObject Implements ISQLGUI.CreateRow
        'ALWAYS created in the UI object when an object on the query is created.
        If PanelMode = PanelModes.Criteria Then
            Return New uCriteriaRow(CType(engineObject, Engine.Query.cCondition), Me)
        Else
            Return New uReturnFieldRow(CType(engineObject, Engine.Query.cReturnField), Me)
        End If
    End Function

    Public Sub AddToGroup(ByVal engineObject As Common.IEngineObject, ByVal group As Common.IEngineGroup) Implements ISQLGUI.AddToGroup
        ' Passing Nothing as InsertBefore appends the object at the end of its group.
        Me.AddToGroup(engineObject, group, Nothing)
    End Sub

    ''' <summary>
    ''' Condition engines go into the group's uCriteriaGroup and any other engine object into a
    ''' uReturnGroup. In both cases the row is docked Top and given a back-reference to its group.
    ''' The group is then resized, the row is scrolled into view and the tab order is rebuilt.
    ''' </summary>
    Public Sub AddToGroup(ByVal engineObject As Common.IEngineObject, ByVal group As Common.IEngineGroup, ByVal InsertBefore As Common.IEngineObject) Implements ISQLGUI.AddToGroup
        pnlRows.SuspendLayout()

        If TypeOf engineObject Is IConditionEngine Then
            Dim ConditionGroup As uCriteriaGroup = CType(group.UIObject, uCriteriaGroup)

            If InsertBefore IsNot Nothing Then            'Need to insert this object below the item "InsertBefore".
                Dim MoveThis As System.Windows.Forms.Control = CType(engineObject.UIObject, Control)
                Dim MoveBefore As System.Windows.Forms.Control = CType(InsertBefore.UIObject, Control)
                ' Insertion trace: Rows holds [C, B, A] with A shown on top, because higher
                ' indexes dock first. With InsertBefore = B, idx = 1. Add appends X as [C, B, A,
                ' X], and SetChildIndex(X, 1) gives [C, X, B, A], so X is shown directly below B.
                ' idx is read before Add, which appends at the end.
                Dim idx As Integer = ConditionGroup.Rows.GetChildIndex(MoveBefore)
                CType(group.UIObject, uCriteriaGroup).Add(engineObject.UIObject)
                ConditionGroup.Rows.SetChildIndex(MoveThis, idx)
            Else
                ' Without InsertBefore, a condition that has no UI object yet is skipped.
                ' Otherwise BringToFront gives the row index 0, which docks last and so shows it
                ' at the bottom of the group.
                If engineObject.UIObject IsNot Nothing Then
                    CType(group.UIObject, uCriteriaGroup).Add(engineObject.UIObject)
                    CType(engineObject.UIObject, Control).BringToFront()
                End If
            End If
            If engineObject.UIObject IsNot Nothing Then
                ' Only cCondition and cReturnField rows are cast to uRowBase and get the group
                ' back-reference. Docking Top is what stacks rows by their z-order.
                If TypeOf engineObject Is Engine.Query.cCondition OrElse TypeOf engineObject Is cReturnField Then CType(engineObject.UIObject, uRowBase).GroupBaseObject = CType(group.UIObject, uGroupBase)
                CType(engineObject.UIObject, System.Windows.Forms.Control).Dock = System.Windows.Forms.DockStyle.Top
            End If
            ' Row labels are refreshed only in criteria groups, after the row is in place and
            ' before the group resizes; the return-field branch has no such step.
            ConditionGroup.RefreshRowLabels()
            CType(group.UIObject, uGroupBase).DoResize()
        Else
            ' Same insert-below trace as the criteria branch, done on the uReturnGroup's Rows.
            ' Unlike that branch, the UI object is not tested for Nothing here.
            If InsertBefore IsNot Nothing Then            'Need to insert this object below the item "InsertBefore".
                Dim ReturnFieldGroup As uReturnGroup = CType(group.UIObject, uReturnGroup)
                Dim MoveThis As Control = CType(engineObject.UIObject, Control)
                Dim MoveBefore As Control = CType(InsertBefore.UIObject, Control)
                Dim idx As Integer = ReturnFieldGroup.Rows.GetChildIndex(MoveBefore)
                CType(group.UIObject, uReturnGroup).Add(engineObject.UIObject)
                ReturnFieldGroup.Rows.SetChildIndex(MoveThis, idx)
            Else
                CType(group.UIObject, uReturnGroup).Add(engineObject.UIObject)
                CType(engineObject.UIObject, System.Windows.Forms.Control).BringToFront()
            End If
            If TypeOf engineObject Is Engine.Query.cCondition OrElse TypeOf engineObject Is cReturnField Then CType(engineObject.UIObject, uRowBase).GroupBaseObject = CType(group.UIObject, uGroupBase)
            CType(engineObject.UIObject, System.Windows.Forms.Control).Dock = System.Windows.Forms.DockStyle.Top
            CType(group.UIObject, uGroupBase).DoResize()
        End If

        pnlRows.ResumeLayout(True)
        ' Layout resumes with a forced pass before scrolling, so the new row's bounds are final.
        ' tom then renumbers the tab order with the AcrossFirst scheme after every addition.
        pnlRows.ScrollControlIntoView(CType(engineObject.UIObject, Control))
        tom.SetTabOrder(TabOrderManager.TabScheme.AcrossFirst)
    End Sub

    Private _DisableUI As Boolean
    ''' <summary>
    ''' Shows message on the no-query label and records _DisableUI. The label is hidden again when a
    ''' non-Nothing Query is assigned.
    ''' </summary>
    Public Sub DisableUI(ByVal message As String) Implements ISQLGUI.DisableUI
        lbl_NoQueryLoaded.Visible = True
        lbl_NoQueryLoaded.Text = message
        _DisableUI = True
    End Sub

    ''' <summary>
    ''' Clears the UI
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear() Implements ISQLGUI.Clear
        ' Criteria mode hands clearing to the engine's WhereConditions and SchemaParameterValues,
        ' each skipped when Nothing. Return mode clears the return fields' GUI and removes their
        ' group control from this panel, while _retGroup keeps its reference.
        If PanelMode = Engine.Common.PanelModes.Criteria Then
            If _Query IsNot Nothing AndAlso _Query.WhereConditions IsNot Nothing Then _Query.WhereConditions.ClearUI()
            If _Query IsNot Nothing AndAlso _Query.SchemaParameterValues IsNot Nothing Then _Query.SchemaParameterValues.ClearUI()
        Else
            If _ReturnFields IsNot Nothing Then
                _ReturnFields.ClearGUI()
                Me.Controls.Remove(CType(_ReturnFields.UIObject, System.Windows.Forms.Control))
            End If
        End If
    End Sub

#End Region
    Private _editorOpen As ICustomEditor
    ''' <summary>
    ''' Commits or discards the open editor through ICustomEditor. _editorOpen is cleared only in
    ''' EditorFinished, so EditorOpen stays True after this call unless the editor raised
    ''' EditFinished. SelectedRow checks exactly that to keep the current row while an editor
    ''' remains open.
    ''' </summary>
    Public Sub CloseActiveEditor(ByVal SaveChanges As Boolean)
        If _editorOpen IsNot Nothing Then
            If SaveChanges Then
                _editorOpen.EndEdit()
            Else
                _editorOpen.CancelEdit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True for Nothing and checks only the bottom edge, so a control scrolled above the
    ''' top still counts as in view.
    ''' </summary>
    Public Function IsControlInScrollView(ByVal ctrl As System.Windows.Forms.Control) As Boolean
        'This method is only guaranteed for uCriteriaRow-like objects.

        If ctrl IsNot Nothing Then
            ' Without a parent, AutoScrollPosition is negative when scrolled, so Height minus it
            ' is the bottom of the visible area. Trace: Height 300 and AutoScrollPosition.Y -100
            ' give 400, so a control whose Bottom is 420 returns False. The second test compares
            ' Top with 300 - 100 = 200.
            If ctrl.Parent Is Nothing Then
                'Not sure how to handle...
                If (Me.Height + (Me.AutoScrollPosition.Y * -1)) < ctrl.Bottom OrElse (Me.Height + Me.AutoScrollPosition.Y) < ctrl.Top Then
                    Return False
                End If
            Else
                'This should be sufficient.
                If Me.PointToClient(ctrl.Parent.PointToScreen(ctrl.Location)).Y + ctrl.Height > Me.Height Then
                    Return False
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' The link label hidden while an editor sits in its place. EditorFinished shows it again and
    ''' hands it back the editor's tab index.
    ''' </summary>
    Private _editorsLabel As System.Windows.Forms.LinkLabel
    ''' <summary>
    ''' Swaps a link label for an editor control in the same parent. The editor takes the label's
    ''' child index, so docking puts it where the label was, along with its tab index and
    ''' DockStyle.Left. The row grows to the editor height plus 3.
    ''' </summary>
    Private Sub PlaceEditor(ByVal obj As Windows.Forms.Control, ByVal llbl As Windows.Forms.LinkLabel, ByVal Condition As Engine.Query.cCondition, ByVal ConditionIndex As Integer)
        If obj IsNot Nothing Then
            If TypeOf obj Is ICustomEditor Then
                _editorOpen = CType(obj, ICustomEditor)
                ' Scroll position is captured before the editor is added and focused, since
                ' WinForms can scroll a focused control into view; it is restored afterwards.
                Dim pntScroll As Point = Me.AutoScrollPosition
                Dim ced As ICustomEditor = CType(obj, ICustomEditor)
                ' Child index is read before Add, which appends the editor at the end of the
                ' parent's collection.
                Dim ctrlIndex As Integer = llbl.Parent.Controls.GetChildIndex(llbl)

                llbl.Visible = False
                obj.TabIndex = llbl.TabIndex
                CType(Condition.UIObject, uRowBase).Height = obj.Height + 3
                llbl.Parent.Controls.Add(obj)
                obj.Dock = DockStyle.Left
                llbl.Parent.Controls.SetChildIndex(obj, ctrlIndex)
                _editorsLabel = llbl
                ' ConditionIndex and Condition are given to the editor before it is made visible
                ' and focused.
                ced.ConditionIndex = ConditionIndex
                ced.Condition = Condition
                obj.Visible = True
                obj.Focus()

                ' Handlers are attached per editor and detached in EditorFinished, so each editor
                ' is subscribed only while it is open.
                AddHandler ced.EditFinished, AddressOf EditorFinished
                AddHandler ced.ValidationError, AddressOf EditorValidationError
                'Scroll editor into view (only the portion visible)
                If pntScroll <> Me.AutoScrollPosition Then
                    ' AutoScrollPosition reads back negative offsets but is set with positive
                    ' ones, hence the negation: a saved (0, -120) is restored by assigning (0,
                    ' 120).
                    Me.AutoScrollPosition = New System.Drawing.Point(0 - pntScroll.X, 0 - pntScroll.Y)
                End If

                ' The query is told an editor is active. The flag is True when the label's Tag is
                ' -1 or lower, the same Tag test ActivateEditor uses to choose between GetEditor
                ' variants.
                Query.RaiseValueEditorActivated(Condition, (CInt(llbl.Tag) <= -1), Me._editorOpen)
            Else
                ' A control that is not an ICustomEditor is reported and not placed; a Nothing
                ' editor gets a different message.
                MessageBox.Show("The specified editor is invalid.", "SQLDesigner", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            MessageBox.Show("There was no specified editor for this field/comparison type.", "SQLDesigner", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Undoes PlaceEditor. The label reappears, the handlers come off, the editor leaves its parent
    ''' and is disposed, the label takes over the editor's tab index, and focus moves past it. The
    ''' row height returns to a fixed 18, whatever it was before the editor opened.
    ''' </summary>
    Private Sub EditorFinished(ByVal sender As ICustomEditor)
        Dim ctrl As System.Windows.Forms.Control = CType(sender, Control)
        ' The tab index is read before the control is removed and disposed.
        Dim tabIndex As Integer = ctrl.TabIndex

        _editorsLabel.Visible = True
        RemoveHandler sender.EditFinished, AddressOf EditorFinished
        RemoveHandler sender.ValidationError, AddressOf EditorValidationError
        ctrl.Parent.Controls.Remove(ctrl)
        _editorsLabel.TabIndex = tabIndex
        _editorOpen = Nothing
        ctrl.Dispose()
        CType(sender.Condition.UIObject, uRowBase).Height = 18
        ' Focus moves to the next tab stop after the restored label, going forward, searching
        ' nested controls and wrapping at the end.
        Me.SelectNextControl(_editorsLabel, True, True, True, True)
    End Sub

    ''' <summary>
    ''' Validation messages are dropped while the owning form is minimized. Otherwise the query gets
    ''' the first chance to display them, and a message box is shown only when
    ''' RaiseQueryDisplayMessage returns False.
    ''' </summary>
    Private Sub EditorValidationError(ByVal sender As Engine.Common.ICustomEditor, ByVal message As String)
        Dim ownerForm As Form = Me.FindForm

        If ownerForm IsNot Nothing AndAlso ownerForm.WindowState = FormWindowState.Minimized Then Exit Sub

        If Not (_Query.RaiseQueryDisplayMessage(message)) Then MessageBox.Show(message, "Validation Error")
    End Sub

    ''' <summary>
    ''' Works with _ResetRebuildFieldsMenuFlag, both driven by the schema's
    ''' SchemaNeedsSavingChanged. A change sets this flag and a save sets the reset flag;
    ''' RebuildFieldsMenu rebuilds while this flag is set and clears it only after a save has been
    ''' reported.
    ''' </summary>
    Private _RebuildFieldsMenu As Boolean
    Private _ResetRebuildFieldsMenuFlag As Boolean
    ''' <summary>
    ''' Trace: the schema changes (flag True), and every call rebuilds until a save is reported; the
    ''' next call rebuilds once more and clears the flag. The reset flag is never cleared here, so
    ''' after the first save each later change leads to a single rebuild.
    ''' </summary>
    Friend Sub RebuildFieldsMenu(ByVal Mode As Common.PanelModes)
        If _RebuildFieldsMenu Then
            BuildFieldsMenu(Mode)
            If _ResetRebuildFieldsMenuFlag Then _RebuildFieldsMenu = False
        End If
    End Sub

    ''' <summary>
    ''' Fills cm_Fields from the schema's select elements for the mode. Each top-level element is
    ''' sorted before it is wrapped, and its children are added with no type filter. Listeners of
    ''' FieldPickMenuBuild may then append non-persistent entries.
    ''' </summary>
    Private Sub BuildFieldsMenu(ByVal Mode As Common.PanelModes)
        Dim sce() As Engine.Schema.cSchemaElement = Nothing

        If _Query.Schema IsNot Nothing Then
            If Mode = PanelModes.Criteria Then
                sce = _Query.Schema.ObtainSelectElements(Common.SelectElementContexts.SelectForCriteria)
            Else
                sce = _Query.Schema.ObtainSelectElements(Common.SelectElementContexts.SelectForReturnfields)
            End If
        End If

        'sce() should be set from ObtainSelectElements() now.
        cm_Fields.MenuItems.Clear()
        ' No schema or no elements array gives one disabled placeholder item. An empty array skips
        ' both the loop and the placeholder, leaving the menu empty unless a listener adds items.
        If sce Is Nothing Then
            cm_Fields.MenuItems.Add("There are no fields available to display").Enabled = False
        Else
            For i As Integer = 0 To UBound(sce)
                sce(i).Sort()

                Dim mnu As New CommonUI.SchemaElementMenuItem(sce(i))

                cm_Fields.MenuItems.Add(mnu)
                If mnu.Element.NumChildren > 0 Then
                    AddFieldsMenuItemChildren(mnu)
                End If
            Next i
        End If

        ' FieldPickMenuBuildEvent is the event's backing delegate, Nothing when no handler is
        ' attached, so the argument object is built only when someone listens.
        If FieldPickMenuBuildEvent IsNot Nothing Then
            Dim e As New FieldPickMenuBuildEventArgs(Mode)
            RaiseEvent FieldPickMenuBuild(Me, e)
            If e.Items IsNot Nothing Then
                For Each item As CommonUI.cNonPersistentTableSchemaElement In e.Items
                    Dim mnu As New CommonUI.NonPersistentTableSchemaElementMenuItem(item)

                    cm_Fields.MenuItems.Add(mnu)

                    If mnu.Element.Children IsNot Nothing Then AddFieldsMenuItemChildren(mnu)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills RootMenuItem, not cm_Values directly, with the elements offered for the comparison
    ''' field's data type. It recurses with that type, so child fields that are not compatible are
    ''' dropped. Schema and the returned array must not be Nothing, as neither is checked before
    ''' UBound.
    ''' </summary>
    Private Sub BuildComparableFieldsMenu(ByVal FieldToCompare As Engine.Schema.cField, ByVal RootMenuItem As CommonUI.ValueMenuItem)
        'This method copies the code of BuildFieldsMenu, but using a menu passed in as the root item, and
        'filtering by field type (instead of schema element type).
        Dim sce() As Engine.Schema.cSchemaElement

        sce = _Query.Schema.ObtainSelectElements(_Query.Schema.SchemaPresentationMode, _
                                                 Common.SelectElementContexts.SelectForCriteria, _
                                                 FieldToCompare.FieldDataType)

        'sce() should be set from ObtainSelectElements() now.
        cm_ValuesFields.MenuItems.Clear()
        For i As Integer = 0 To UBound(sce)
            sce(i).Sort()

            Dim mnu As New CommonUI.SchemaElementMenuItem(sce(i))

            RootMenuItem.MenuItems.Add(mnu)
            If mnu.Element.NumChildren > 0 Then AddFieldsMenuItemChildren(mnu, FieldToCompare.FieldDataType)
        Next i
    End Sub

    ''' <summary>
    ''' Asks the query for the function list for this condition and context, then adds global and
    ''' element-specific function items under RootMenuItem. It returns True when at least one item
    ''' was added, which callers use to decide whether to show the root item at all.
    ''' </summary>
    Private Function AddFunctionTokenList(ByVal ForThisCondition As cCondition, ByVal RootMenuItem As CommonUI.ValueMenuItem, ByVal Context As CriteriaContext) As Boolean
        Dim ret As Boolean
        Dim e As Engine.Common.QueryNeedsFunctionListEventArgs = Query.ObtainFunctionList(ForThisCondition, Context)

        'Should we build the functions list?
        If Context <> CriteriaContext.Value OrElse ForThisCondition.ValueProvider Is Nothing OrElse (ForThisCondition.ConditionValueCount = 1) Then
            'Note: This should never be greater than 1 value, the ValueMenuSetup editor supports singular values only.
            'Note: This check is here to support the old model of custom ConditionValueGroups where one of many values
            'is provided by the individual groups.
            If e.FunctionMenuCaptionOverride IsNot Nothing AndAlso e.FunctionMenuCaptionOverride.Length > 0 Then RootMenuItem.Text = e.FunctionMenuCaptionOverride

            'Add global functions first, unless told not to.
            If Not (e.HideGlobalFunctions) Then
                ' Global functions must match the comparison field's data type, since AlwaysValid
                ' is False.
                ret = AddFunctions(Query.Schema.ValueFunctions, ForThisCondition, RootMenuItem, False, Context)
            End If
        End If
        'Add the current element's supported functions (if any).
        If e.FunctionList IsNot Nothing AndAlso e.FunctionList.Count > 0 Then
            ' Element-specific functions pass AlwaysValid True, which bypasses the data-type check
            ' for functions without a provider. Or keeps True if the global pass already added
            ' items.
            ret = ret Or AddFunctions(e.FunctionList, ForThisCondition, RootMenuItem, True, Context)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Adds a FunctionElement menu item for each usable function. For a function without a
    ''' provider, each name in ImplementsComparisonTypes that the schema knows becomes one item
    ''' carrying the function and the name's index. OperatorClicked and ValueClicked later read that
    ''' index back to set ComparisonTypeName.
    ''' </summary>
    Private Function AddFunctions(ByVal FromThisFunctionList As cValueFunctionList, ByVal ForThisCondition As cCondition, ByRef RootMenuItem As CommonUI.ValueMenuItem, ByVal AlwaysValid As Boolean, ByVal Context As CriteriaContext) As Boolean
        Dim ret As Boolean

        ' Same gate as AddFunctionTokenList. The Else branch handles a provider-backed condition
        ' with several values, where only the function owning that same provider is offered.
        If Context <> CriteriaContext.Value OrElse ForThisCondition.ValueProvider Is Nothing OrElse (ForThisCondition.ConditionValueCount = 1) Then
            If FromThisFunctionList IsNot Nothing Then
                For Each fn As cValueFunction In FromThisFunctionList
                    If fn.ValueProvider Is Nothing Then
                        If fn.AppliesTo(ForThisCondition.ComparisonField.FieldDataType) OrElse AlwaysValid Then
                            Dim str As String() = fn.ImplementsComparisonTypes

                            If str IsNot Nothing Then
                                Dim tmp As System.Windows.Forms.MenuItem = Nothing
                                Dim lst As Integer

                                ' More than one comparison name groups the entries under a submenu
                                ' titled DisplayName; a single name adds its entry straight to the
                                ' root. Trace: names [X, Y] with Y unknown to the schema give a
                                ' submenu holding only X at index 0. The submenu is added even if
                                ' no name is found.
                                If str.Length > 1 Then
                                    tmp = New MenuItem(fn.DisplayName)
                                    RootMenuItem.MenuItems.Add(tmp)
                                End If
                                lst = str.GetUpperBound(0)

                                For i As Integer = 0 To lst
                                    Dim ct As cComparisonType = Query.Schema.ComparisonTypes.FindByName(str(i))
                                    If ct IsNot Nothing Then
                                        'Add the function as a system function (new schema element type)
                                        Dim nse As New Engine.Schema.cSchemaElement(Common.SchemaElementTypes.FunctionElement, fn, i)
                                        Dim nse2 As New CommonUI.SchemaElementMenuItem(nse)

                                        If tmp Is Nothing Then
                                            RootMenuItem.MenuItems.Add(nse2)
                                        Else
                                            tmp.MenuItems.Add(nse2)
                                        End If
                                        ' ret turns True only when an item was actually added, not
                                        ' merely when the submenu was created.
                                        ret = True
                                    End If
                                Next
                            End If
                        End If
                    Else
                        'IF OUR VALUE IS IS OR IS NOT IN (LIST)!!!
                        If Context = CriteriaContext.Value OrElse Context = CriteriaContext.Value Then
                            If fn.AppliesTo(ForThisCondition.ComparisonField.FieldDataType) Then
                                ' Provider-backed functions appear only in Value context, and for
                                ' a list comparison only when the provider supports list mode;
                                ' their element index is always 0.
                                If Not (ForThisCondition.ComparisonType.IsList) OrElse (ForThisCondition.ComparisonType.IsList AndAlso fn.ValueProvider.SupportsListMode) Then

                                    Dim nse As New Engine.Schema.cSchemaElement(Common.SchemaElementTypes.FunctionElement, fn, 0)
                                    Dim nse2 As New CommonUI.SchemaElementMenuItem(nse)

                                    RootMenuItem.MenuItems.Add(nse2)
                                    ret = True
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Else
            If (Context = CriteriaContext.Value) OrElse (Context = CriteriaContext.Value) Then
                ' The list is not tested for Nothing in this branch, so it must be non-Nothing.
                ' The provider is matched by reference, and the loop stops at the first matching
                ' function.
                For Each fn As cValueFunction In FromThisFunctionList
                    If fn.AppliesTo(ForThisCondition.ComparisonField.FieldDataType) Then
                        If ForThisCondition.ValueProvider Is fn.ValueProvider Then

                            If Not (ForThisCondition.ComparisonType.IsList) OrElse (ForThisCondition.ComparisonType.IsList AndAlso fn.ValueProvider.SupportsListMode) Then

                                Dim nse As New Engine.Schema.cSchemaElement(Common.SchemaElementTypes.FunctionElement, fn, 0)
                                Dim nse2 As New CommonUI.SchemaElementMenuItem(nse)

                                RootMenuItem.MenuItems.Add(nse2)
                                ret = True
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Handles both kinds of operator-menu item: a plain comparison type, or a function element
    ''' from the Choose Special Value submenu that BuildOperatorMenu appends. Owner is cleared at
    ''' the end in every case, so a later selection cannot act on a stale row.
    ''' </summary>
    Protected Sub OperatorClicked(ByVal sender As System.Object, ByVal RefObject As Object)
        If TypeOf sender Is CommonUI.OperatorMenuItem Then 'menu was the operator menu.
            Dim oType As Engine.Query.cComparisonType = CType(RefObject, Engine.Query.cComparisonType)

            ' Owner is set by whichever row opened the menu; focus then moves on from the link
            ' label that was clicked.
            If cm_Operators.Owner IsNot Nothing Then
                CType(cm_Operators.Owner, uCriteriaRow).Engine.ComparisonType = oType
                cm_Operators.Owner.SelectNextControl(cm_Operators.SourceControl, True, True, True, True)
            End If
        ElseIf TypeOf sender Is CommonUI.SchemaElementMenuItem Then 'Custom value function.
            If cm_Operators.Owner IsNot Nothing Then
                Dim ucr As uCriteriaRow = CType(cm_Operators.Owner, uCriteriaRow)
                Dim et As Common.SchemaElementTypes = CType(sender, CommonUI.SchemaElementMenuItem).Element.SchemaElementType

                Select Case et
                    Case Common.SchemaElementTypes.FunctionElement
                        ' A function without a provider fixes the comparison by name, taking
                        ' ImplementsComparisonTypes at the index stored in the menu element.
                        If CType(sender, CommonUI.SchemaElementMenuItem).Element.ValueFunction.ValueProvider Is Nothing Then
                            ucr.Engine.ValueSourceType = Common.ValueSourceTypes.FunctionResult
                            ucr.Engine.ValueSourceTitle = CType(sender, CommonUI.SchemaElementMenuItem).Element.ValueFunction.TokenName
                            ucr.Engine.ComparisonTypeName = CType(sender, CommonUI.SchemaElementMenuItem).Element.ValueFunction.ImplementsComparisonTypes(CType(sender, CommonUI.SchemaElementMenuItem).Element.ValueFunctionIndex)
                            Exit Select
                        Else

                            ' A provider-backed function resets the comparison to the first type
                            ' available for the field, or clears the name when the field has none,
                            ' before the provider takes over the value.
                            Dim lstCompTypes() As Engine.Query.cComparisonType = _Query.Schema.ComparisonTypes.ToArray(ucr.Engine.ComparisonField)

                            If lstCompTypes IsNot Nothing AndAlso lstCompTypes.Length > 0 Then
                                ucr.Engine.ComparisonType = lstCompTypes(0)
                            Else
                                ucr.Engine.ComparisonTypeName = ""
                            End If

                            ucr.Engine.ValueSourceType = Common.ValueSourceTypes.FunctionResult
                            ucr.Engine.ValueSourceTitle = CType(sender, CommonUI.SchemaElementMenuItem).Element.ValueFunction.TokenName
                            ucr.Engine.ValueProvider = CType(sender, CommonUI.SchemaElementMenuItem).Element.ValueFunction.ValueProvider
                        End If
                End Select
            End If
        End If
        cm_Operators.Owner = Nothing
    End Sub

    ''' <summary>
    ''' RefObject is either a schema element, whose FieldObject is used, or a non-persistent element
    ''' resolved by field name in the schema. When no field results, nothing changes and Owner stays
    ''' set.
    ''' </summary>
    Protected Sub FieldClicked(ByVal sender As System.Object, ByVal RefObject As Object)
        Dim ft As Engine.Schema.cField = Nothing

        If TypeOf RefObject Is Engine.Schema.cSchemaElement Then
            Dim se As Engine.Schema.cSchemaElement = CType(RefObject, Engine.Schema.cSchemaElement)
            ft = se.FieldObject
        ElseIf TypeOf RefObject Is CommonUI.cNonPersistentTableSchemaElement Then
            ft = _Query.Schema.FindFieldByName(CType(RefObject, CommonUI.cNonPersistentTableSchemaElement).FieldName)
        End If

        If ft Is Nothing Then Exit Sub

        If cm_Fields.Owner IsNot Nothing Then 'menu was the Field menu.

            ' PanelMode decides whether the owner is a criteria row, which gets a comparison
            ' field, or a return-field row, which gets its returned field. The cast fails if the
            ' owner is the other kind.
            If PanelMode = PanelModes.Criteria Then
                CType(cm_Fields.Owner, uCriteriaRow).Engine.ComparisonField = ft
            Else
                CType(cm_Fields.Owner, uReturnFieldRow).Engine.Field = ft
            End If
            cm_Fields.Owner.SelectNextControl(cm_Fields.SourceControl, True, True, True, True)
            cm_Fields.Owner = Nothing
            ' Schema parameters are refreshed after every successful field pick.
            Query.RefreshSchemaParameters()
        End If
    End Sub

    ''' <summary>
    ''' Applies a value-menu choice to the criteria row that opened cm_Values. The query's
    ''' condition-value-clicked event is raised before any change, for every choice.
    ''' </summary>
    Protected Sub ValueClicked(ByVal sender As System.Object, ByVal NoParam As Object)
        If cm_Values.Owner IsNot Nothing Then
            Dim ucr As uCriteriaRow = CType(cm_Values.Owner, uCriteriaRow)

            _Query.RaiseQueryConditionValueClicked(ucr.Engine)
            If TypeOf sender Is CommonUI.ValueMenuItem Then 'menu was the Values menu.
                ' The previous source type is kept to decide whether the value labels must be
                ' rebuilt, and to restore it if the prompt dialog is cancelled.
                Dim VSType As ValueSourceTypes = ucr.Engine.ValueSourceType

                Select Case CType(sender, CommonUI.ValueMenuItem).ValueSource
                    Case ValueSourceTypes.QueryEditor
                        ucr.Engine.ValueSourceType = ValueSourceTypes.QueryEditor

                        ' Switching to QueryEditor from another source rebuilds the row's value
                        ' labels, so the editor opens on the first new label. Staying on
                        ' QueryEditor opens it on the label that was clicked.
                        If VSType <> ucr.Engine.ValueSourceType Then
                            ucr.PlaceConditionValues()
                            ActivateEditor(ucr, ucr.GetReferenceToFirstValueLabel, CType(sender, CommonUI.ValueMenuItem).AlternateEditor)
                        Else
                            ActivateEditor(ucr, CType(cm_Values.SourceControl, System.Windows.Forms.LinkLabel), CType(sender, CommonUI.ValueMenuItem).AlternateEditor)
                        End If
                    Case ValueSourceTypes.UserPrompt
                        Dim PrevTitle As String = ucr.Engine.ValueSourceTitle

                        ' Coming from another source type blanks the title, so the prompt dialog
                        ' starts empty; re-editing an existing prompt keeps its title.
                        If VSType <> CType(sender, CommonUI.ValueMenuItem).ValueSource Then
                            ucr.Engine.ValueSourceTitle = ""
                        End If

                        Dim sTitle As String = ucr.Engine.ValueSourceTitle

                        Select Case fUserPromptSetup.ShowForm(sTitle)
                            Case Windows.Forms.DialogResult.OK
                                ucr.Engine.ValueSourceType = ValueSourceTypes.UserPrompt
                                ucr.Engine.ValueSourceTitle = sTitle
                            ' If the dialog is cancelled, the previous source type is
                            ' restored. A Value row gets an empty title and refreshed labels,
                            ' and a Field or Function row gets its old title back.
                            Case Else
                                ' Trace: cancelling an existing prompt titled T leaves VSType as
                                ' UserPrompt, so neither branch runs and both the type and the
                                ' title stay as they were.
                                If VSType = ValueSourceTypes.QueryEditor Then
                                    ucr.Engine.ValueSourceTitle = String.Empty
                                    ucr.RefreshValueLinkLabels()
                                ElseIf VSType = ValueSourceTypes.FieldValue OrElse VSType = ValueSourceTypes.FunctionResult Then
                                    ucr.Engine.ValueSourceTitle = PrevTitle
                                End If
                                ucr.Engine.ValueSourceType = VSType
                        End Select
                End Select
            ElseIf TypeOf sender Is CommonUI.SchemaElementMenuItem Then 'Custom value function.
                Dim et As Common.SchemaElementTypes = CType(sender, CommonUI.SchemaElementMenuItem).Element.SchemaElementType

                Select Case et
                    ' A field value records the chosen field's FullFieldName as the source title.
                    Case Common.SchemaElementTypes.FieldElement
                        ucr.Engine.ValueSourceType = ValueSourceTypes.FieldValue
                        ucr.Engine.ValueSourceTitle = CType(sender, CommonUI.SchemaElementMenuItem).Element.FieldObject.FullFieldName
                    Case Common.SchemaElementTypes.FunctionElement
                        ' A function without a provider sets the comparison name as
                        ' OperatorClicked does. A provider-backed one opens the provider's editor
                        ' on the clicked label, never the alternate editor.
                        If CType(sender, CommonUI.SchemaElementMenuItem).Element.ValueFunction.ValueProvider Is Nothing Then
                            ucr.Engine.ValueSourceType = ValueSourceTypes.FunctionResult
                            ucr.Engine.ValueSourceTitle = CType(sender, CommonUI.SchemaElementMenuItem).Element.ValueFunction.TokenName
                            ucr.Engine.ComparisonTypeName = CType(sender, CommonUI.SchemaElementMenuItem).Element.ValueFunction.ImplementsComparisonTypes(CType(sender, CommonUI.SchemaElementMenuItem).Element.ValueFunctionIndex)
                        Else
                            ucr.Engine.ValueSourceType = ValueSourceTypes.FunctionResult
                            ucr.Engine.ValueSourceTitle = CType(sender, CommonUI.SchemaElementMenuItem).Element.ValueFunction.TokenName
                            ucr.Engine.ValueProvider = CType(sender, CommonUI.SchemaElementMenuItem).Element.ValueFunction.ValueProvider
                            ActivateEditor(ucr, CType(cm_Values.SourceControl, System.Windows.Forms.LinkLabel), False)
                        End If
                End Select
            End If
            cm_Values.Owner = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Chooses and places the editor for one value label. Without a ValueProvider it asks
    ''' Editors.Helpers for a field-type editor; with one it uses the provider's EditorType, falling
    ''' back to the query's custom editor. No editor means nothing happens, and placement errors are
    ''' shown in a message box.
    ''' </summary>
    Public Sub ActivateEditor(ByVal CriteriaRowObj As uCriteriaRow, ByVal LinkLbl As System.Windows.Forms.LinkLabel, ByVal alternateEditor As Boolean)
        Dim Ctrl As System.Windows.Forms.Control

        If CriteriaRowObj.Engine.ValueProvider Is Nothing Then
            ' A date field switches to the alternate editor when any stored value parses, with the
            ' current culture, to a time of day other than midnight. A value at 14:30 switches;
            ' one at 00:00 does not.
            If Not (alternateEditor) AndAlso CriteriaRowObj.Engine.ComparisonField.FieldDataType = Common.fieldDataTypes.DateType Then
                Dim x As String() = CriteriaRowObj.Engine.ConditionValues
                Dim y As DateTime

                If x IsNot Nothing Then
                    For Each sx As String In x
                        If DateTime.TryParse(sx, y) Then
                            If (y.TimeOfDay <> TimeSpan.Zero) Then
                                alternateEditor = True
                            End If
                        End If
                    Next
                End If
            End If
            ' A Tag above -1 selects GetEditor with False, otherwise True; PlaceEditor receives
            ' the same Tag as the editor's ConditionIndex.
            If CInt(LinkLbl.Tag) > -1 Then
                Ctrl = Editors.Helpers.GetEditor(CriteriaRowObj.Engine, False, alternateEditor)
            Else
                Ctrl = Editors.Helpers.GetEditor(CriteriaRowObj.Engine, True, alternateEditor)
            End If
        Else
            Dim t As Type = CriteriaRowObj.Engine.ValueProvider.EditorType

            If t Is Nothing Then
                ' Fallback when the provider names no editor type; CreateEditor then builds the
                ' editor for the condition.
                t = CriteriaRowObj.Engine.Parent.Query.ObtainCustomEditor(CriteriaRowObj.Engine, False)
            End If

            Ctrl = Editors.Helpers.CreateEditor(t, CriteriaRowObj.Engine)
        End If

        'If there's an editor available for this fieldtype then use it and set the initial text values.
        If Ctrl IsNot Nothing Then
            Try
                PlaceEditor(Ctrl, LinkLbl, CriteriaRowObj.Engine, CInt(LinkLbl.Tag))
            Catch ex As Exception
                MessageBox.Show(String.Format("There was a problem creating the editor, the error was '{0}'.", ex.Message), "SQL Designer", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    'Supports the old style operators menu with multiple types of comparisons.
    Friend Sub BuildValueMenu(ByVal ForThisCondition As cCondition)
        ' Rebuilds cm_Values for one condition. The full menu appears only when the condition has
        ' no ValueProvider or exactly one value; otherwise only Choose Special Value can appear.
        ' Each entry is gated by its flag in CriteriaValueMenuItems, so with EnterValue Or Field
        ' (5) only Enter Value and Choose Field Value are offered.
        Dim Item As CommonUI.ValueMenuItem
        cm_Values.MenuItems.Clear()
        If ForThisCondition.ValueProvider Is Nothing OrElse (ForThisCondition.ConditionValueCount = 1) Then
            If IsEnumFlagSet(CriteriaValueMenuItems, ValueMenuItems.EnterValue) Then
                cm_Values.MenuItems.Add(New CommonUI.ValueMenuItem("Enter Value", Common.ValueSourceTypes.QueryEditor))
                ' The time-capable variant, whose third argument sets AlternateEditor for
                ' ValueClicked, is offered only for date fields with an auto-selected editor.
                If ForThisCondition.ComparisonField.ValueEditorData.ValueEditorType = Common.ValueEditorTypes.AutoSelect AndAlso
                   ForThisCondition.ComparisonField.FieldDataType = Common.fieldDataTypes.DateType Then _
                    cm_Values.MenuItems.Add(New CommonUI.ValueMenuItem("Enter Value (with Time)", Common.ValueSourceTypes.QueryEditor, True))
            End If
            If IsEnumFlagSet(CriteriaValueMenuItems, ValueMenuItems.Prompt) Then
                cm_Values.MenuItems.Add(New CommonUI.ValueMenuItem("Enter Prompt for Value", Common.ValueSourceTypes.UserPrompt))
            End If
            If IsEnumFlagSet(CriteriaValueMenuItems, ValueMenuItems.Field) Then
                ' Combo-mode groups never offer a comparison against another field's value.
                If Not (ForThisCondition.Parent.Mode = ConditionsModes.Combo) Then        'Don't allow this option if in a combobox group.
                    Item = New CommonUI.ValueMenuItem("Choose Field Value", Common.ValueSourceTypes.FieldValue)
                    BuildComparableFieldsMenu(ForThisCondition.ComparisonField, Item)
                    cm_Values.MenuItems.Add(Item)
                End If
            End If
            If IsEnumFlagSet(CriteriaValueMenuItems, ValueMenuItems.SpecialFunction) Then
                Item = New CommonUI.ValueMenuItem("Choose Special Value", Common.ValueSourceTypes.FunctionResult)
                ' Choose Special Value is added only when AddFunctionTokenList put at least one
                ' function under it.
                If AddFunctionTokenList(ForThisCondition, Item, CriteriaContext.Value) Then cm_Values.MenuItems.Add(Item)
            End If
        Else
            If IsEnumFlagSet(CriteriaValueMenuItems, ValueMenuItems.SpecialFunction) Then
                Item = New CommonUI.ValueMenuItem("Choose Special Value", Common.ValueSourceTypes.FunctionResult)
                If AddFunctionTokenList(ForThisCondition, Item, CriteriaContext.Value) Then cm_Values.MenuItems.Add(Item)
            End If
        End If
    End Sub

    Friend Shared Sub AddFieldsMenuItemChildren(ByVal mnu As CommonUI.SchemaElementMenuItem)
        ' A type of 0 means no filter: every child is added.
        AddFieldsMenuItemChildren(mnu, 0)
    End Sub

    ''' <summary>
    ''' Recursively mirrors an element's children as submenu items. With a type filter, captions and
    ''' variables always pass and fields pass when compatible; any other element type is left out
    ''' along with its subtree. Children that have their own children are sorted before recursing.
    ''' </summary>
    Friend Shared Sub AddFieldsMenuItemChildren(ByVal mnu As CommonUI.SchemaElementMenuItem, ByVal CompatableWith As Common.fieldDataTypes)
        For y As Integer = 0 To mnu.Element.NumChildren - 1
            'NOTE: This subclassed menu item only uses the cSchemaElement object only.
            'NOTE: I cannot see a scenario where a cTable object needs to be processed here.

            'Skip adding things directly to the menu, as they must be checked.  Always add all other objects.
            If CompatableWith = 0 OrElse mnu.Element.Child(y).SchemaElementType = SchemaElementTypes.MenuCaption OrElse mnu.Element.Child(y).SchemaElementType = SchemaElementTypes.Variables OrElse _
               (mnu.Element.Child(y).SchemaElementType = SchemaElementTypes.FieldElement AndAlso mnu.Element.Child(y).FieldObject.CheckCompatable(CompatableWith)) Then
                Dim mnu2 As New CommonUI.SchemaElementMenuItem(mnu.Element.Child(y))

                mnu.MenuItems.Add(mnu2)
                If mnu2.Element.NumChildren > 0 Then
                    mnu2.Element.Sort()
                    AddFieldsMenuItemChildren(mnu2, CompatableWith)
                End If
            End If
        Next y
    End Sub

    ''' <summary>
    ''' Non-persistent elements are copied as they are, with no filtering or sorting, down every
    ''' level of Children.
    ''' </summary>
    Friend Shared Sub AddFieldsMenuItemChildren(ByVal mnu As CommonUI.NonPersistentTableSchemaElementMenuItem)
        If mnu.Element.Children IsNot Nothing Then
            For i As Integer = 0 To mnu.Element.Children.Length - 1
                Dim newMnu As New CommonUI.NonPersistentTableSchemaElementMenuItem(mnu.Element.Children(i))

                mnu.MenuItems.Add(newMnu)
                If newMnu.Element.Children IsNot Nothing Then AddFieldsMenuItemChildren(newMnu)
            Next
        End If
    End Sub

    'Supporting the old style operators menu with multiple operators.
    Friend Sub BuildOperatorMenu(ByVal ForThisCondition As cCondition)
        ' Rebuilds cm_Operators from the comparison types valid for the condition's field, or one
        ' placeholder when there are none. It then appends a function submenu built in Operator
        ' context, when that submenu has any items.
        If _Query.Schema.ComparisonTypes IsNot Nothing Then
            Dim ctypes() As Engine.Query.cComparisonType = _Query.Schema.ComparisonTypes.ToArray(ForThisCondition.ComparisonField)

            If ctypes IsNot Nothing Then
                Dim menu As CommonUI.OperatorMenuItem

                cm_Operators.MenuItems.Clear()
                If ctypes IsNot Nothing Then
                    For i As Integer = 0 To UBound(ctypes)
                        menu = New CommonUI.OperatorMenuItem(ctypes(i))
                        cm_Operators.MenuItems.Add(menu)
                    Next
                End If
            Else
                cm_Operators.MenuItems.Clear()
                cm_Operators.MenuItems.Add("No Comparison Operators are available for this field.")
            End If
        End If

        Dim fMenu As New CommonUI.ValueMenuItem("Choose Special Value", Common.ValueSourceTypes.FunctionResult)
        ' Picks from this submenu arrive at OperatorClicked as SchemaElementMenuItem senders.
        If AddFunctionTokenList(ForThisCondition, fMenu, CriteriaContext.Operator) Then cm_Operators.MenuItems.Add(fMenu)
    End Sub

#Region " Property Get Methods "

    ''' <summary>
    ''' Returns the aggregate functions as an AggregateMenuItem object.
    ''' </summary>
    ''' <param name="engineObject">The column to return the aggregate functions for.</param>
    ''' <remarks></remarks>
    Friend Function GetAggregateFunctionMenu(ByVal engineObject As Engine.Common.IEngineObject) As CommonUI.AggregateMenuItem
        ' One AggregateMenuItem is created lazily and reused for every row, with its click handler
        ' attached once. Each call resets Text, Visible and Enabled for the given engine object
        ' and returns the same instance.
        If _aggregateFunctionMenu Is Nothing Then
            _aggregateFunctionMenu = New CommonUI.AggregateMenuItem
            AddHandler _aggregateFunctionMenu.AggregateFunctionClick, AddressOf AggregateMenuClick
        End If
        ' Return fields can be aggregated unless the field is missing or already returns an
        ' aggregate.
        If TypeOf engineObject Is Engine.Query.cReturnField Then
            If CType(engineObject, Engine.Query.cReturnField).Field IsNot Nothing AndAlso Not (CType(engineObject, Engine.Query.cReturnField).Field.ReturnsAggregate) Then
                _aggregateFunctionMenu.Enabled = True
                _aggregateFunctionMenu.Visible = True
                _aggregateFunctionMenu.Text = "Aggregation..."
                ToggleAggregateFunctions(CType(engineObject, Engine.Query.cReturnField))
            Else
                _aggregateFunctionMenu.Text = "Aggregation change not available."
                _aggregateFunctionMenu.Visible = True
                _aggregateFunctionMenu.Enabled = False
            End If
        ElseIf TypeOf engineObject Is Engine.Query.cCondition Then
            Dim cnd As Engine.Query.cCondition = CType(engineObject, Engine.Query.cCondition)

            ' In a GROUP BY query, a condition on a non-aggregate field is checked against its
            ' group, passing the opposite of the condition's current ReturnsAggregate. The result
            ' chooses between the enabled menu and two disabled explanations. A result not listed
            ' leaves the shared menu as the previous call set it.
            If cnd.Parent.Query.ResultGrouping = Common.ResultGroupingTypes.GroupBy Then
                If cnd.ComparisonField IsNot Nothing AndAlso Not (cnd.ComparisonField.ReturnsAggregate) Then
                    Select Case cnd.Parent.IsGroupOKForConditionType(cnd, Not (cnd.ReturnsAggregate))
                        Case cConditionGroup.ConditionAggregationValidationResults.PassedAllChecks
                            _aggregateFunctionMenu.Enabled = True
                            _aggregateFunctionMenu.Visible = True
                            _aggregateFunctionMenu.Text = "Aggregation..."
                            ToggleAggregateFunctions(CType(engineObject, Engine.Query.cCondition))
                        Case cConditionGroup.ConditionAggregationValidationResults.FailedParentCheck
                            _aggregateFunctionMenu.Text = "Cannot mix aggregation types with parent group."
                            _aggregateFunctionMenu.Visible = True
                            _aggregateFunctionMenu.Enabled = False
                        Case cConditionGroup.ConditionAggregationValidationResults.FailedSiblingTypeCheck
                            _aggregateFunctionMenu.Text = "Cannot mix aggregation in an 'or group'."
                            _aggregateFunctionMenu.Visible = True
                            _aggregateFunctionMenu.Enabled = False
                    End Select
                Else
                    _aggregateFunctionMenu.Text = "Aggregation change not available."
                    _aggregateFunctionMenu.Visible = True
                    _aggregateFunctionMenu.Enabled = False
                End If
            Else
                ' Without grouping, the menu shows only for a condition that already returns an
                ' aggregate, so that aggregate can be changed; otherwise the menu is hidden.
                If cnd.ComparisonField IsNot Nothing AndAlso cnd.ReturnsAggregate Then
                    _aggregateFunctionMenu.Enabled = True
                    _aggregateFunctionMenu.Visible = True
                    _aggregateFunctionMenu.Text = "Aggregation..."
                    ToggleAggregateFunctions(CType(engineObject, Engine.Query.cCondition))
                Else
                    _aggregateFunctionMenu.Visible = False
                End If
            End If
        End If
        Return _aggregateFunctionMenu
    End Function

    ''' <summary>
    ''' Enables or disables individual aggregate functions by the field's data type. hasAggregation
    ''' reports whether the object already has an aggregate other than None.
    ''' </summary>
    Private Sub ToggleAggregateFunctions(ByVal engineObject As Engine.Common.IEngineObject)
        Dim fld As Engine.Schema.cField = Nothing
        Dim hasAggregation As Boolean
        Dim IsGroupedCriteria As Boolean

        If TypeOf engineObject Is Engine.Query.cCondition Then
            fld = CType(engineObject, Engine.Query.cCondition).ComparisonField
            hasAggregation = (CType(engineObject, Engine.Query.cCondition).AggregationType <> Common.AggregateFunctions.None)
            If CType(engineObject, Engine.Query.cCondition).Parent.Query.ResultGrouping = Common.ResultGroupingTypes.GroupBy Then IsGroupedCriteria = True
        ElseIf TypeOf engineObject Is Engine.Query.cReturnField Then
            fld = CType(engineObject, Engine.Query.cReturnField).Field
            hasAggregation = (CType(engineObject, Engine.Query.cReturnField).AggregationType <> Common.AggregateFunctions.None)
        End If

        ' Return fields and grouped criteria get type-based restrictions: Boolean excludes Avg,
        ' Sum, Min and Max; Date and NotSpecified exclude Avg and Sum; Integer, Decimal and String
        ' pass False instead of a mask. Ungrouped criteria call DisableAggregateFunctions(True,
        ' True).
        If TypeOf engineObject Is Engine.Query.cReturnField OrElse IsGroupedCriteria Then
            ' GetAggregateFunctionMenu calls here only with the field set, so this branch is not
            ' reached from there.
            If fld Is Nothing Then
                _aggregateFunctionMenu.Enabled = False
            Else
                Select Case fld.FieldDataType
                    Case Common.fieldDataTypes.BooleanType
                        _aggregateFunctionMenu.DisableAggregateFunctions(Common.AggregateFunctions.fnAvg Or _
                                                                         Common.AggregateFunctions.fnSum Or _
                                                                         Common.AggregateFunctions.fnMin Or _
                                                                         Common.AggregateFunctions.fnMax, hasAggregation)
                    Case Common.fieldDataTypes.DateType
                        _aggregateFunctionMenu.DisableAggregateFunctions(Common.AggregateFunctions.fnAvg Or _
                                                                         Common.AggregateFunctions.fnSum, hasAggregation)
                    Case Common.fieldDataTypes.IntegerType
                        _aggregateFunctionMenu.DisableAggregateFunctions(False, hasAggregation)
                    Case Common.fieldDataTypes.DecimalType
                        _aggregateFunctionMenu.DisableAggregateFunctions(False, hasAggregation)
                    Case Common.fieldDataTypes.StringType
                        _aggregateFunctionMenu.DisableAggregateFunctions(False, hasAggregation)
                    Case Common.fieldDataTypes.NotSpecified
                        _aggregateFunctionMenu.DisableAggregateFunctions(Common.AggregateFunctions.fnAvg Or _
                                                                         Common.AggregateFunctions.fnSum, hasAggregation)
                End Select
            End If
        Else
            _aggregateFunctionMenu.DisableAggregateFunctions(True, True)
        End If
    End Sub

    ''' <summary>
    ''' Applies the picked aggregate to SelectedRow, so the row that opened the menu has to be the
    ''' selected row; PanelMode decides the cast.
    ''' </summary>
    Private Sub AggregateMenuClick(ByVal sender As CommonUI.AggregateMenuItem, ByVal e As System.EventArgs)
        If PanelMode = PanelModes.ReturnSet Then
            CType(SelectedRow, uReturnFieldRow).Engine.AggregationType = sender.AggregateFunction
        Else
            CType(SelectedRow, uCriteriaRow).Engine.AggregationType = sender.AggregateFunction
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Created on first use by GetAggregateFunctionMenu, which is also the only place
    ''' AggregateMenuClick is attached.
    ''' </summary>
    Private _aggregateFunctionMenu As CommonUI.AggregateMenuItem            'out here in case we rebuild other menus.

#Region " Classes "
    ''' <summary>
    ''' Carries the field a hover refers to; cm_Fields_ElementHighlighted passes a schema element's
    ''' FieldObject.
    ''' </summary>
    Public Class FieldHoverEventArgs
        Inherits EventArgs

        Private _fld As Engine.Schema.cField
        Public Sub New(ByVal fld As Engine.Schema.cField)
            _fld = fld
        End Sub

        Public ReadOnly Property Field() As Engine.Schema.cField
            Get
                Return _fld
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each constructor fills one of the two group properties, so a handler tests which one is
    ''' non-Nothing to tell a criteria group from the return group.
    ''' </summary>
    Public Class NewUIGroupCreatedEventArgs
        Inherits EventArgs

        Private _CriteriaGroup As uCriteriaGroup
        Private _returnGroup As uReturnGroup

        Public Sub New(ByVal group As uCriteriaGroup)
            _CriteriaGroup = group
        End Sub

        Public Sub New(ByVal group As uReturnGroup)
            _returnGroup = group
        End Sub

        Public ReadOnly Property CriteriaGroup() As uCriteriaGroup
            Get
                Return _CriteriaGroup
            End Get
        End Property

        Public ReadOnly Property ReturnGroup() As uReturnGroup
            Get
                Return _returnGroup
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Lets FieldPickMenuBuild listeners see which mode the fields menu is built for and return
    ''' extra non-persistent elements in Items. Leaving Items as Nothing leaves the menu unchanged.
    ''' </summary>
    Public Class FieldPickMenuBuildEventArgs
        Inherits EventArgs

        Private _PanelMode As Common.PanelModes
        Private _Items() As CommonUI.cNonPersistentTableSchemaElement

        Public Sub New(ByVal mode As Common.PanelModes)
            _PanelMode = mode
        End Sub

        Public ReadOnly Property PanelMode() As Common.PanelModes
            Get
                Return _PanelMode
            End Get
        End Property

        Public Property Items() As CommonUI.cNonPersistentTableSchemaElement()
            Get
                Return _Items
            End Get
            Set(ByVal value As CommonUI.cNonPersistentTableSchemaElement())
                _Items = value
            End Set
        End Property
    End Class

#End Region

#Region " Properties "
    ''' <summary>
    ''' Backing fields for the designer-visible colors, set from their initializers; the setters
    ''' below only store the value and do not repaint.
    ''' </summary>
    Private _GroupColor1 As Color = SystemColors.Control
    Private _GroupColor2 As Color = SystemColors.ControlLight
    Private _GroupColor3 As Color = SystemColors.ControlLightLight
    Private _SelectedRowColor As Color = Color.LemonChiffon
    Private _InvalidColor As Color = Color.PeachPuff
    Private _DragRowColor As Color = Color.Azure

    ''' <summary>
    ''' The highlighted row; the setter keeps a single row marked Selected.
    ''' </summary>
    Private _SelectedRow As uRowBase
    <Browsable(False)> _
    Public Property SelectedRow() As uRowBase
        Get
            Return _SelectedRow
        End Get
        Set(ByVal value As uRowBase)
            ' Moving to a different row first commits any open editor. If the editor is still open
            ' afterwards, the setter exits and the old row stays selected. Setting the current row
            ' again skips this and just marks it once more.
            If _SelectedRow IsNot Nothing AndAlso Not (_SelectedRow Is value) Then
                If EditorOpen Then CloseActiveEditor(True)
                If EditorOpen Then Exit Property
                _SelectedRow.Selected = False
            End If
            _SelectedRow = value
            If value IsNot Nothing Then value.Selected = True
        End Set
    End Property

    ''' <summary>
    ''' Keeps the designer from writing SelectedRow into form code.
    ''' </summary>
    Private Function ShouldSerializeSelectedRow() As Boolean
        Return False
    End Function

    Public Property Query() As cQuery Implements ISQLGUI.Query
        Get
            Return _Query
        End Get
        Set(ByVal Value As cQuery)
            ' The fields menu is built from the new query's schema before _Schema is assigned.
            ' Reassigning a WithEvents field moves the SchemaNeedsSavingChanged handler to the new
            ' schema. Nothing shows the disabled no-query label instead.
            _Query = Value
            If Value IsNot Nothing Then
                BuildFieldsMenu(PanelMode)
                _Schema = _Query.Schema
                lbl_NoQueryLoaded.Visible = False
            Else
                _Schema = Nothing
                lbl_NoQueryLoaded.Text = "There is no query currently loaded."
                lbl_NoQueryLoaded.Enabled = False
                lbl_NoQueryLoaded.Visible = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' The designer serializes Query only when one is set.
    ''' </summary>
    Private Function ShouldSerializeQuery() As Boolean
        Return _Query IsNot Nothing
    End Function

    <Category("UI Colors"), _
        DefaultValue(GetType(Color), "SystemColors.Control"), _
        Description("The colors used for alternating groups.")> _
    Public Property GroupColor1() As Color
        Get
            Return _GroupColor1
        End Get
        Set(ByVal Value As Color)
            _GroupColor1 = Value
        End Set
    End Property

    <Category("UI Colors"), _
        DefaultValue(GetType(Color), "SystemColors.ControlLight"), _
        Description("The colors used for alternating groups.")> _
    Public Property GroupColor2() As Color
        Get
            Return _GroupColor2
        End Get
        Set(ByVal Value As Color)
            _GroupColor2 = Value
        End Set
    End Property

    <Category("UI Colors"), _
    DefaultValue(GetType(Color), "SystemColors.ControlLightLight"), _
    Description("The colors used for alternating groups.")> _
    Public Property GroupColor3() As Color
        Get
            Return _GroupColor3
        End Get
        Set(ByVal Value As Color)
            _GroupColor3 = Value
        End Set
    End Property


    <Category("UI Colors"), _
            DefaultValue(GetType(Color), "Color.LemonChiffon"), _
            Description("The color of a selected row.")> _
    Public Property SelectedRowColor() As Color
        Get
            Return _SelectedRowColor
        End Get
        Set(ByVal Value As Color)
            _SelectedRowColor = Value
        End Set
    End Property

    <Category("UI Colors"), _
            DefaultValue(GetType(Color), "Color.PeachPuff"), _
            Description("The color of an invalid row.")> _
    Public Property InvalidColor() As Color
        Get
            Return _InvalidColor
        End Get
        Set(ByVal Value As Color)
            _InvalidColor = Value
        End Set
    End Property

    <Category("UI Colors"), _
            DefaultValue(GetType(Color), "Color.Azure"), _
            Description("The color of a row while dragging it.")> _
    Public Property DragRowColor() As Color
        Get
            Return _DragRowColor
        End Get
        Set(ByVal Value As Color)
            _DragRowColor = Value
        End Set
    End Property

    Private _ColorSortLinkLabel As Color = Color.Navy
    <Category("UI Colors"), _
            DefaultValue(GetType(Color), "Color.Navy"), _
            Description("The color of Field Placeholder LinkLabels.")> _
    Public Property FieldLinkLabelColor() As Color
        Get
            Return _ColorFieldLinkLabel
        End Get
        Set(ByVal Value As Color)
            _ColorFieldLinkLabel = Value
        End Set
    End Property

    Private _ColorOperatorLinkLabel As Color = Color.Navy
    <Category("UI Colors"), _
            DefaultValue(GetType(Color), "Color.FireBrick"), _
            Description("The color of Operator Placeholder LinkLabels.")> _
    Public Property OperatorLinkLabelColor() As Color
        Get
            Return _ColorOperatorLinkLabel
        End Get
        Set(ByVal Value As Color)
            _ColorOperatorLinkLabel = Value
        End Set
    End Property

    Private _ColorValueLinkLabel As Color = Color.Navy
    <Category("UI Colors"), _
            DefaultValue(GetType(Color), "Color.ForestGreen"), _
            Description("The color of Value Placeholder LinkLabels.")> _
    Public Property ValueLinkLabelColor() As Color
        Get
            Return _ColorValueLinkLabel
        End Get
        Set(ByVal Value As Color)
            _ColorValueLinkLabel = Value
        End Set
    End Property

    Private _ColorFieldLinkLabel As Color = Color.Navy
    <Category("UI Colors"), _
            DefaultValue(GetType(Color), "Color.Teal"), _
            Description("The color of Sort Placeholder LinkLabels.")> _
    Public Property SortLinkLabelColor() As Color
        Get
            Return _ColorSortLinkLabel
        End Get
        Set(ByVal Value As Color)
            _ColorSortLinkLabel = Value
        End Set
    End Property

    ''' <summary>
    ''' Auto-implemented property with its own initializer, unlike the other colors, which use
    ''' explicit backing fields.
    ''' </summary>
    <Category("UI Colors"), _
                DefaultValue(GetType(Color), "Color.Black"), _
                Description("The color of banner text.")> _
    Public Property BannerTextColor() As Color = Color.Black

    Private _ColorBannerLink As Color = Color.Blue
    <Category("UI Colors"), _
                DefaultValue(GetType(Color), "Color.Blue"), _
                Description("The color of banner links.")> _
    Public Property BannerLinkColor() As Color
        Get
            Return _ColorBannerLink
        End Get
        Set(ByVal Value As Color)
            _ColorBannerLink = Value
        End Set
    End Property
    Private _BannerColor As Color = Color.FloralWhite
    <Category("UI Colors"), _
        DefaultValue(GetType(Color), "Color.FloralWhite"), _
        Description("The background color of the banner at the top of the first group.")> _
    Public Property BannerColor() As Color
        Get
            Return _BannerColor
        End Get
        Set(ByVal Value As Color)
            _BannerColor = Value
        End Set
    End Property

    Private _AllowGlobalValueFunctions As Boolean = True
    ''' <summary>
    ''' Created with this control and used by AddToGroup to renumber the tab order after every row
    ''' insertion.
    ''' </summary>
    Private tom As TabOrderManager = New TabOrderManager(Me)

    Private _panelMode As Common.PanelModes
    ''' <summary>
    ''' Read by CreateRow, Clear, FieldClicked, AggregateMenuClick and the message filter. Setting
    ''' it does not rebuild cm_Fields, which keeps the entries built for the mode in effect at its
    ''' last build.
    ''' </summary>
    Public Property PanelMode() As Common.PanelModes Implements Engine.Common.ISQLGUI.PanelMode
        Get
            Return _panelMode
        End Get
        Set(ByVal Value As Common.PanelModes)
            _panelMode = Value
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property EditorOpen() As Boolean
        Get
            ' True from PlaceEditor until EditorFinished clears _editorOpen.
            Return _editorOpen IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' The getter always returns False and the setter ignores its value. The ShouldSerialize method
    ''' below keeps the property out of designer code.
    ''' </summary>
    <Browsable(False), Obsolete("This method has been replaced by CriteriaValueMenuItems, Use the SpecialFunction flag in CriteriaValueMenuItems.")> _
    Public Property AllowGlobalValueFunctionsInCriteria() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Private Function ShouldSerializeAllowGlobalValueFunctionsInCriteria() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The default is all four flags (1 Or 2 Or 4 Or 8 = 15). BuildValueMenu reads the value each
    ''' time it runs, so a change applies from the next BuildValueMenu call.
    ''' </summary>
    Private _CriteriaValueMenuItems As ValueMenuItems = ValueMenuItems.EnterValue Or ValueMenuItems.Prompt Or ValueMenuItems.Field Or ValueMenuItems.SpecialFunction
    <Description("Gets/Sets which menu items are available in the criteria's value menu (Default is all)."), Editor(GetType(CommonUI.EnumEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property CriteriaValueMenuItems() As ValueMenuItems
        Get
            Return _CriteriaValueMenuItems
        End Get
        Set(ByVal value As ValueMenuItems)
            _CriteriaValueMenuItems = value
        End Set
    End Property

#End Region

#Region " Methods "

#Region " IMessageFilter "
    ''' <summary>
    ''' Called for every message in the application's queue while registered, not just this
    ''' control's. The function never assigns its result, so it returns False and every message
    ''' still reaches its target.
    ''' </summary>
    Public Shadows Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements IMessageFilter.PreFilterMessage
        ' MousePosition is in screen coordinates; each test converts it with PointToClient.
        Dim CursorPosition As System.Drawing.Point = MousePosition

        If Not (Me.IsDisposed) Then
            ' On a button-down inside this control, the control owning the clicked window and the
            ' direct child under the cursor are found. When that child is a group containing the
            ' clicked control, the group selects the row at the cursor. Contains matches only
            ' descendants, so a click on the group's own surface selects nothing.
            If (m.Msg = WM_LBUTTONDOWN OrElse m.Msg = WM_RBUTTONDOWN) AndAlso Me.ClientRectangle.Contains(Me.PointToClient(CursorPosition)) Then   'Mouse click inside this control.

                Dim pnlClicked As Control = Control.FromChildHandle(m.HWnd)

                If pnlClicked IsNot Nothing Then
                    Dim ctlUnder As Control = Me.GetChildAtPoint(Me.PointToClient(CursorPosition))

                    If ctlUnder IsNot Nothing AndAlso ctlUnder.Contains(pnlClicked) Then
                        If TypeOf ctlUnder Is uGroupBase Then
                            CType(ctlUnder, uGroupBase).SetSelectedRow(CursorPosition)
                        End If
                    End If
                End If
            Else
                ' Every other message, including mouse moves and button-ups, goes to the return
                ' group under the cursor when in ReturnSet mode.
                If _panelMode = PanelModes.ReturnSet Then
                    Dim underCursor As Control = Me.GetChildAtPoint(Me.PointToClient(CursorPosition))

                    If TypeOf underCursor Is uReturnGroup Then
                        CType(underCursor, uReturnGroup).MessageFilter(m, CursorPosition)
                    End If
                End If
            End If
        End If
    End Function
#End Region    'IMessageFilter.

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' A 16-pixel bottom scroll margin keeps room below the last row when scrolling to it.
        pnlRows.AutoScrollMargin = New Size(pnlRows.AutoScrollMargin.Width, 16)
        If Not (Me.Enabled) Then lbl_NoQueryLoaded.Visible = True
        ' Calling OnParentChanged here hooks the form's Closing event for a control that is
        ' already parented when it loads.
        Me.OnParentChanged(New EventArgs)
        ' Registration happens only when visible; OnVisibleChanged adds and removes the filter as
        ' visibility changes.
        If Me.Visible Then Application.AddMessageFilter(Me)
        MyBase.OnLoad(e)
    End Sub

    Private _parentForm As Form
    Protected Overrides Sub OnParentChanged(ByVal e As System.EventArgs)
        ' ParentForm is the nearest containing form. When it changes, the Closing handler moves
        ' from the old form to the new one, so only one form is watched.
        If Not (Me.ParentForm Is _parentForm) Then
            If _parentForm IsNot Nothing Then RemoveHandler _parentForm.Closing, AddressOf ParentClosing
            If Me.ParentForm IsNot Nothing Then AddHandler Me.ParentForm.Closing, AddressOf ParentClosing
            _parentForm = Me.ParentForm
        End If

        MyBase.OnParentChanged(e)
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        If Not (Me.Visible) Then
            Application.RemoveMessageFilter(Me)
        Else
            ' Removing before adding keeps this path from registering the filter twice; removing a
            ' filter that is not registered does nothing.
            Application.RemoveMessageFilter(Me)
            Application.AddMessageFilter(Me)
        End If

        MyBase.OnVisibleChanged(e)
    End Sub

    ''' <summary>
    ''' When the form closes, any open editor is cancelled, discarding its changes, and this handler
    ''' unhooks itself.
    ''' </summary>
    Private Sub ParentClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Me.CloseActiveEditor(False)

        If _parentForm IsNot Nothing Then
            RemoveHandler _parentForm.Closing, AddressOf ParentClosing
            _parentForm = Nothing
        End If
    End Sub

    ''' <summary>
    ''' NeedsSaving True requests menu rebuilds; False arms the reset flag that RebuildFieldsMenu
    ''' uses to stop rebuilding.
    ''' </summary>
    Private Sub _Schema_SchemaNeedsSavingChanged(ByVal sender As Engine.Schema.cSchema, ByVal NeedsSaving As Boolean) Handles _Schema.SchemaNeedsSavingChanged
        If NeedsSaving Then _RebuildFieldsMenu = True Else _ResetRebuildFieldsMenuFlag = True
    End Sub

    Protected Friend Sub RaiseFieldHoverEvent(ByVal fld As Engine.Schema.cField)
        ' FieldHoverEvent is the event's backing delegate, so the arguments are created only when
        ' a listener is attached.
        If FieldHoverEvent IsNot Nothing Then
            RaiseEvent FieldHover(Me, New FieldHoverEventArgs(fld))
        End If
    End Sub

    Private Sub cm_Fields_ElementHighlighted(ByVal sender As Object, ByVal RefObject As Object) Handles cm_Fields.ElementHighlighted
        ' Only schema elements raise FieldHover; non-persistent items added through
        ' FieldPickMenuBuild do not.
        If TypeOf RefObject Is Engine.Schema.cSchemaElement Then
            Dim NewObj As Engine.Schema.cSchemaElement = CType(RefObject, Engine.Schema.cSchemaElement)

            RaiseFieldHoverEvent(NewObj.FieldObject)
        End If
    End Sub

    <Browsable(False)> _
    Public ReadOnly Property ToolTip() As System.Windows.Forms.ToolTip
        Get
            ' Exposes ToolTip1 to code outside this control.
            Return ToolTip1
        End Get
    End Property

    <Description("Get/set whether ToolTips will be shown indicating the full field name."), DefaultValue(False)> _
    Public Property EnableToolTips() As Boolean
        Get
            Return ToolTip1.Active
        End Get
        Set(ByVal value As Boolean)
            ' Ignored while DisplayFullFieldName is True, and turning DisplayFullFieldName off
            ' again does not re-enable tips.
            If Not (DisplayFullFieldName) Then ToolTip1.Active = value
        End Set
    End Property

    Private _DisplayFullFieldName As Boolean
    <Description("Get/set whether The full field name will be shown in the query panel."), DefaultValue(False)> _
    Public Property DisplayFullFieldName() As Boolean
        Get
            Return _DisplayFullFieldName
        End Get
        Set(ByVal value As Boolean)
            ' Tooltips are switched off before the flag is stored, because EnableToolTips ignores
            ' changes once the flag is True.
            If value Then EnableToolTips = False
            _DisplayFullFieldName = value
        End Set
    End Property

#Region " Repaint logic "

    Private _canRedraw As Boolean = True
    Public Property Redraw() As Boolean Implements ISQLGUI.Redraw
        Get
            Return _canRedraw
        End Get
        Set(ByVal Value As Boolean)
            ' Only real changes act. Turning redraw off sends WM_SETREDRAW so the window stops
            ' painting. Turning it on resumes painting, repaints the whole control at once and
            ' refreshes schema parameters, which needs Query to be set. The Boolean wParam
            ' converts to -1 for True and 0 for False.
            If Value <> _canRedraw Then
                _canRedraw = Value
                SendMessage(Me.Handle, WM_SETREDRAW, Value, 0)
                If Value Then
                    Me.Refresh()
                    Query.RefreshSchemaParameters()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain user32 SendMessage import, used here only for WM_SETREDRAW.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto)> _
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As IntPtr
    End Function

#End Region

    Private _ReadOnly As Boolean
    <Category("Behavior"), _
    Description("When true prevents editing of query, while allowing scrolling and hover events."), _
    DefaultValue(False)> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return _ReadOnly
        End Get
        Set(ByVal value As Boolean)
            ' Besides storing the flag, hides or shows the reorder handle of each return-field row
            ' currently in the group. Rows added later and criteria rows are not touched here.
            _ReadOnly = value

            If _ReturnFields IsNot Nothing Then
                Dim group As uReturnGroup = CType(_ReturnFields.UIObject, uReturnGroup)

                If group IsNot Nothing Then
                    Dim rows As System.Windows.Forms.Control.ControlCollection = group.Rows

                    If rows IsNot Nothing Then
                        For idx As Integer = 0 To rows.Count - 1
                            If TypeOf rows.Item(idx) Is uReturnFieldRow Then
                                CType(rows.Item(idx), uReturnFieldRow).HideReorderHandle = value
                            End If
                        Next
                    End If
                End If
            End If
        End Set
    End Property
#End Region

#Region " Private Windows Messages "
    ''' <summary>
    ''' Standard Windows message identifiers. The filter tests the two button-down messages, and
    ''' Redraw sends WM_SETREDRAW.
    ''' </summary>
    Private Const WM_MOUSEMOVE As Integer = &H200
    Private Const WM_LBUTTONDOWN As Integer = &H201
    Private Const WM_LBUTTONUP As Integer = &H202
    Private Const WM_RBUTTONDOWN As Integer = &H204
    Private Const WM_RBUTTONUP As Integer = &H205
    Private Const WM_SETREDRAW As Integer = &HB
#End Region

#Region " Basic menus "

#Region " CM objects "
    ''' <summary>
    ''' WithEvents lets Handles clauses such as cm_Fields_ElementHighlighted bind when the
    ''' constructor assigns these fields. The ElementSelected handlers are added separately with
    ''' AddHandler.
    ''' </summary>
    Friend WithEvents cm_Fields As CommonUI.ContextMenuEx
    Friend WithEvents cm_Operators As CommonUI.ContextMenuEx
    Friend WithEvents cm_Values As CommonUI.ContextMenuEx

#End Region

#End Region

    ''' <summary>
    ''' Flag values are powers of two so they can be combined in CriteriaValueMenuItems; None turns
    ''' off every entry BuildValueMenu would add.
    ''' </summary>
    <Flags()> _
    Public Enum ValueMenuItems
        None = 0
        EnterValue = 1
        Prompt = 2
        Field = 4
        SpecialFunction = 8
    End Enum

End Class
