' Shows the fields of a cSchema in a tree and lets the user work with them. Table mode lists each
' table with its fields under it. Group mode lists fields under nested groups rebuilt from each
' field's DisplayGroupName and ordered by its DisplayOrder. Every toolbar or property change
' rebuilds the tree with ClearList and then CreateList, saving and restoring the expanded nodes
' around the rebuild. Selecting a node either raises ActiveObjectChanged or sets the object shown
' in the property bag. In group mode DragOver draws an insertion marker and records where the drop
' should go in shared fields, and DragDrop reads them to move the node and write the new order and
' group paths back onto the field objects.
Option Strict On
Option Explicit On 

Imports Dalteno.SQLDesigner.Engine
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Schema

<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.TreeView))> _
Partial Public Class uFieldView

    ''' <summary>
    ''' Indexes into tvw_Fields.ImageList: a closed folder (tables and groups), an open folder (set
    ''' by AfterExpand and cleared by AfterCollapse), and a field leaf.
    ''' </summary>
    Private Const ParentClosedNodeImageIndex As Integer = 0
    Private Const ParentOpenNodeImageIndex As Integer = 1
    Private Const ChildNodeImageIndex As Integer = 2

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Events "
    ''' <summary>
    ''' Raised with no EventArgs. While at least one handler is attached, this replaces the
    ''' control's own update of the property bag.
    ''' </summary>
    <System.ComponentModel.Description("This event is raised whenever the selected object is changed")> _
    Public Event ActiveObjectChanged As System.EventHandler

    ''' <summary>
    ''' Any handler attached means the event is raised and the property bag is left alone. Otherwise
    ''' the bag's active object comes from the node: Nothing for no node, the table for a table
    ''' element in table mode only, the field for any other tagged element, and Nothing for an
    ''' untagged group node. In group mode a tagged table node clears the bag, because there tables
    ''' act only as containers.
    ''' </summary>
    Private Sub OnActiveObjectChanged(ByVal node As System.Windows.Forms.TreeNode)
        ' ActiveObjectChangedEvent is the delegate behind the ActiveObjectChanged event and is
        ' Nothing while no handler is attached.
        If ActiveObjectChangedEvent IsNot Nothing Then
            RaiseEvent ActiveObjectChanged(Me, Nothing)
        Else
            If node Is Nothing Then
                _schemaPropertyBag.ActiveEngineObject = Nothing
            Else
                ' Group nodes carry no Tag, so the cast yields Nothing and control falls to the
                ' group branch below.
                Dim element As cSchemaElement = CType(node.Tag, cSchemaElement)
                If element IsNot Nothing Then
                    If element.SchemaElementType = SchemaElementTypes.TableElement Then
                        If _fieldViewCategory = FieldViewCategories.TableMode Then
                            _schemaPropertyBag.ActiveEngineObject = CType(node.Tag, cSchemaElement).TableObject
                        Else
                            _schemaPropertyBag.ActiveEngineObject = Nothing
                        End If
                    Else
                        _schemaPropertyBag.ActiveEngineObject = CType(node.Tag, cSchemaElement).FieldObject
                    End If
                Else
                    'This means a group is selected
                    _schemaPropertyBag.ActiveEngineObject = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Raised from tvw_Fields_MouseMove only when the node under the pointer changes. It carries
    ''' the table or field plus the pointer position, or only the position when the pointer is over
    ''' empty space.
    ''' </summary>
    <System.ComponentModel.Description("This event is raised whenever when a field or table is hovered over (will not fire for groups).")> _
    Public Event SchemaElementMouseHover As uSchemaPanel.SchemaElementMouseHoverEventHandler

#End Region


#Region " Drawing/ClearList helpers "

    ''' <summary>
    ''' Schema whose elements fill the tree. It is only set through the Schema property, which also
    ''' moves the table added and removed handlers to the new schema.
    ''' </summary>
    Private _schema As cSchema

    ''' <summary>
    ''' Takes screen coordinates, as DragEventArgs gives them, and scrolls by one row when the
    ''' pointer is within 50 pixels of the tree's top or bottom edge. With a tree 300 pixels high, a
    ''' client Y of 260 is past 250, so the next visible node is brought into view. Calling this on
    ''' each DragOver gives continuous scrolling while the pointer stays near an edge.
    ''' </summary>
    Private Sub ScrollTreeView(ByVal x As Integer, ByVal y As Integer)
        Dim pt As System.Drawing.Point = tvw_Fields.PointToClient(New System.Drawing.Point(x, y))
        Dim node As System.Windows.Forms.TreeNode = tvw_Fields.GetNodeAt(pt)
        If node Is Nothing Then Exit Sub
        ' Nothing happens when the pointer is in the middle band or over no node at all.
        If pt.Y < 50 Then
            If Not node.PrevVisibleNode Is Nothing Then
                node = node.PrevVisibleNode
                node.EnsureVisible()
            End If
        ElseIf pt.Y > tvw_Fields.Size.Height - 50 Then
            If Not node.NextVisibleNode Is Nothing Then
                node = node.NextVisibleNode
                node.EnsureVisible()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the schema's top-level elements to the tree without clearing it first, so every caller
    ''' runs ClearList beforehand. The three Show flags are OR-ed into one context value. For
    ''' example, showing criteria and return fields gives SelectForCriteria Or
    ''' SelectForReturnfields. Each returned element is sorted, then added recursively by
    ''' AddNodeGroupMode or AddNode depending on the view mode.
    ''' </summary>
    Private Sub CreateList()
        Dim elementContext As SelectElementContexts
        ' elementContext starts at the enum's zero value, and each flag that is on adds its bit.
        If _showCriteriaFields Then elementContext = elementContext Or SelectElementContexts.SelectForCriteria
        If _showReturnFields Then elementContext = elementContext Or SelectElementContexts.SelectForReturnfields
        If _showOtherFields Then elementContext = elementContext Or SelectElementContexts.SelectOther
        Dim mode As SchemaPresentationModes
        ' GroupedElements is never passed on. Group mode always asks for a flat list because the
        ' groups are built here from DisplayGroupName. Table mode asks for a flat list when the
        ' schema is grouped and otherwise uses the schema's own mode.
        If Schema.SchemaPresentationMode = SchemaPresentationModes.GroupedElements AndAlso _fieldViewCategory = FieldViewCategories.TableMode Then
            mode = SchemaPresentationModes.FlatListElements
        Else
            If _fieldViewCategory = FieldViewCategories.GroupMode Then
                mode = SchemaPresentationModes.FlatListElements
            Else
                mode = _schema.SchemaPresentationMode
            End If
        End If


        ' A Nothing result leaves the tree as it is. After ClearList that means an empty tree.
        Dim elements As cSchemaElement() = _schema.ObtainSelectElements(mode, elementContext)
        If Not elements Is Nothing Then
            Dim j As Integer
            ' All elements are sorted before any node is built, so the add loop below sees them in
            ' their sorted order.
            For j = 0 To UBound(elements)
                If Not elements(j) Is Nothing Then
                    elements(j).Sort()
                End If
            Next
            ' The Finally block makes EndUpdate run even if building a node throws, so painting is
            ' never left suspended.
            Try
                tvw_Fields.BeginUpdate()
                For position As Integer = 0 To UBound(elements)
                    If _fieldViewCategory = FieldViewCategories.GroupMode Then
                        AddNodeGroupMode(elements(position), Nothing)
                    Else
                        AddNode(elements(position), Nothing)
                    End If
                Next
            Finally
                tvw_Fields.EndUpdate()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Removes the selection before removing the nodes, then drops every node in one update. The
    ''' property bag and _LastSelectedField are not touched here.
    ''' </summary>
    Private Sub ClearList()
        tvw_Fields.BeginUpdate()
        tvw_Fields.SelectedNode = Nothing
        tvw_Fields.Nodes.Clear()
        tvw_Fields.EndUpdate()
    End Sub

    ''' <summary>
    ''' Builds the table-mode node for one element and, depth first, all of its children. A table
    ''' shows its DisplayName or AliasName, and a field shows its DisplayName or FieldName,
    ''' depending on _useDisplayName. The element is stored in Tag, and the IsNode tests, Field,
    ''' GetNodeName and the selection handlers all rely on it.
    ''' </summary>
    Private Sub AddNode(ByVal element As cSchemaElement, ByVal parent As System.Windows.Forms.TreeNode)
        Dim node As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode
        If element.SchemaElementType = SchemaElementTypes.TableElement Then
            If _useDisplayName Then
                node.Text = element.TableObject.DisplayName
            Else
                node.Text = element.TableObject.AliasName
            End If
            ' Tables start with the closed folder image. AfterExpand swaps it for the open one.
            node.ImageIndex = ParentClosedNodeImageIndex
            node.SelectedImageIndex = ParentClosedNodeImageIndex
        Else
            ' A non-table element without a field object gets no node, and its children are
            ' skipped with it, because the exit comes before the child loop.
            If Not element.FieldObject Is Nothing Then
                If _useDisplayName Then
                    node.Text = element.FieldObject.DisplayName
                Else
                    node.Text = element.FieldObject.FieldName
                End If
                node.ImageIndex = ChildNodeImageIndex
                node.SelectedImageIndex = ChildNodeImageIndex
            Else
                Exit Sub
            End If
        End If
        ' Parent Nothing means a top-level call from CreateList, so the node goes to the tree
        ' root.
        node.Tag = element
        If parent Is Nothing Then
            tvw_Fields.Nodes.Add(node)
        Else
            parent.Nodes.Add(node)
        End If
        ' Children are added under the node just attached, which keeps the element hierarchy in
        ' the tree.
        For c As Integer = 0 To element.NumChildren - 1
            AddNode(element.Child(c), node)
        Next
    End Sub

    ''' <summary>
    ''' Builds group-mode nodes. Table nodes are added to the root with no Tag, so later code treats
    ''' them as groups, and they are dropped again if no field stays under them. A field with
    ''' DisplayGroupName "|" goes to the root. A field with a group path goes into the group nodes
    ''' that GetGroup finds or creates. A field with an empty path stays under the table node passed
    ''' in as its parent.
    ''' </summary>
    Private Sub AddNodeGroupMode(ByVal element As cSchemaElement, ByVal parent As System.Windows.Forms.TreeNode)
        Dim node As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode

        ' Tables only supply a label and a container here. Their element is never put in Tag.
        If element.SchemaElementType = SchemaElementTypes.TableElement Then
            If _useDisplayName Then
                node.Text = element.TableObject.DisplayName
            Else
                node.Text = element.TableObject.AliasName
            End If
            node.ImageIndex = ParentClosedNodeImageIndex
            node.SelectedImageIndex = ParentClosedNodeImageIndex
        Else
            If _useDisplayName Then
                node.Text = element.FieldObject.DisplayName
            Else
                node.Text = element.FieldObject.FieldName
            End If
            node.ImageIndex = ChildNodeImageIndex
            node.SelectedImageIndex = ChildNodeImageIndex

            ' The path lists group names from the root down, separated by '|', for example
            ' "Sales|Totals".
            Dim groupPath As String = element.FieldObject.DisplayGroupName
            ' A lone "|" is the root marker written by SetGroupPaths and DoContextualDelete.
            If groupPath = "|" Then
                parent = Nothing
            Else
                Dim group As System.Windows.Forms.TreeNode
                ' The field's DisplayOrder is also used as the insert index for any group node
                ' GetGroup has to create, so new groups land near the field's stored position.
                ' GetGroup returns Nothing for an empty path, which leaves parent as the table
                ' node.
                group = GetGroup(groupPath, True, element.FieldObject.DisplayOrder)
                If Not group Is Nothing Then parent = group
            End If
        End If

        ' Only non-table elements are tagged, so group-mode table nodes pass IsNodeGroup and fail
        ' IsNodeTable.
        If element.SchemaElementType <> SchemaElementTypes.TableElement Then
            node.Tag = element
        End If
        ' Field reads the Tag set just above. A DisplayOrder of -1 means no stored position, so
        ' the node is appended.
        If element.SchemaElementType = SchemaElementTypes.FieldElement Then
            ' A stored order is used directly as the insert index in the collection as it stands
            ' right now. For example, DisplayOrder 2 puts the node third among the siblings
            ' already added.
            If Field(node).DisplayOrder = -1 Then
                If Not parent Is Nothing Then
                    parent.Nodes.Add(node)
                Else
                    tvw_Fields.Nodes.Add(node)
                End If
            Else
                If Not parent Is Nothing Then
                    parent.Nodes.Insert(Field(node).DisplayOrder, node)
                Else
                    tvw_Fields.Nodes.Insert(Field(node).DisplayOrder, node)
                End If
            End If
        End If

        ' The table node is attached before its children are processed, so fields with an empty
        ' group path can be added under it.
        If element.SchemaElementType = SchemaElementTypes.TableElement Then
            tvw_Fields.Nodes.Add(node)
        End If

        ' The recursion passes this node as the parent, but each field may still move itself to
        ' the root or into a group.
        For c As Integer = 0 To element.NumChildren - 1
            AddNodeGroupMode(element.Child(c), node)
        Next

        ' If every field of the table went to the root or into groups, the empty table node is
        ' taken back out of the tree.
        If element.SchemaElementType = SchemaElementTypes.TableElement Then
            If node.Nodes.Count = 0 Then
                tvw_Fields.Nodes.Remove(node)
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rewrites DisplayGroupName for every field at or under the node from its current place in the
    ''' tree. A root field gets "|" and a nested field gets the path of its ancestors. It runs after
    ''' a rename, because a group's name is part of its descendants' paths, and after a drag that
    ''' changed a node's parent.
    ''' </summary>
    Private Sub SetGroupPaths(ByVal node As System.Windows.Forms.TreeNode)
        If TypeOf node.Tag Is cSchemaElement Then
            If CType(node.Tag, cSchemaElement).SchemaElementType = SchemaElementTypes.FieldElement Then
                If node.Parent Is Nothing Then
                    CType(node.Tag, cSchemaElement).FieldObject.DisplayGroupName = "|"
                Else
                    CType(node.Tag, cSchemaElement).FieldObject.DisplayGroupName = GetGroupPath(node)
                End If
            End If
        End If
        For i As Integer = 0 To node.Nodes.Count - 1
            SetGroupPaths(node.Nodes(i))
        Next
    End Sub

#End Region

#Region " Group Reordering helpers "

    ''' <summary>
    ''' Handles the context menu's Delete according to the node's kind. A field has the availability
    ''' flags that match the shown filters cleared and its node removed. A group, or a tagged table
    ''' in group mode, is dissolved: its fields go to the root with path "|" and order -1, and
    ''' nested groups are handled the same way. A table in table mode has each field's flags cleared
    ''' and its nodes removed. No schema object is deleted here.
    ''' </summary>
    Private Sub DoContextualDelete(ByVal node As System.Windows.Forms.TreeNode)
        If Not node Is Nothing Then
            ' Only the flags for the filters in view are cleared. With criteria fields shown and
            ' return fields hidden, AvailInReturnSet stays as it was.
            If IsNodeField(node) Then
                If _showCriteriaFields Then Field(node).AvailInCriteria = False
                If _showReturnFields Then Field(node).AvailInReturnSet = False
                If node.Parent Is Nothing Then
                    node.TreeView.Nodes.Remove(node)
                Else
                    node.Parent.Nodes.Remove(node)
                End If
            ElseIf IsNodeGroup(node) OrElse (FieldViewCategory = FieldViewCategories.GroupMode AndAlso IsNodeTable(node)) Then
                Dim child As System.Windows.Forms.TreeNode
                ' Walks the children backwards so that removing one does not shift the index of
                ' those still to be visited. With three children the visits run 2, 1, 0.
                For i As Integer = node.Nodes.Count - 1 To 0 Step -1
                    child = node.Nodes(i)
                    If IsNodeField(child) Then
                        ' "|" and -1 are the same values AddNodeGroupMode reads as root-level and
                        ' append, so a rebuild puts these fields in the same places.
                        Field(child).DisplayGroupName = "|"
                        Field(child).DisplayOrder = -1
                        node.Nodes.Remove(child)
                        tvw_Fields.Nodes.Add(child)
                    Else
                        DoContextualDelete(child)
                    End If
                Next
                ' The container is only removed once nothing is left under it. A nested child that
                ' was itself removed no longer counts.
                If node.Nodes.Count = 0 Then
                    If node.Parent Is Nothing Then
                        node.TreeView.Nodes.Remove(node)
                    Else
                        node.Parent.Nodes.Remove(node)
                    End If
                End If
            ElseIf FieldViewCategory = FieldViewCategories.TableMode AndAlso IsNodeTable(node) Then
                Dim child As System.Windows.Forms.TreeNode
                For i As Integer = node.Nodes.Count - 1 To 0 Step -1
                    child = node.Nodes(i)
                    If IsNodeField(child) Then
                        If _showCriteriaFields Then Field(child).AvailInCriteria = False
                        If _showReturnFields Then Field(child).AvailInReturnSet = False
                        node.Nodes.Remove(child)
                    Else
                        DoContextualDelete(child)
                    End If
                Next
                If node.Nodes.Count = 0 Then
                    If node.Parent Is Nothing Then
                        node.TreeView.Nodes.Remove(node)
                    Else
                        node.Parent.Nodes.Remove(node)
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds a field's group path from its ancestors' names, root first, joined by '|'. Walking up
    ''' gives the names in reverse order, so they are split and joined again backwards. For a field
    ''' under "Totals", which sits under "Sales", the loop gives "|Totals|Sales", the split gives
    ''' ["Totals","Sales"], and the result is "Sales|Totals". A root node returns Nothing.
    ''' </summary>
    Private Function GetGroupPath(ByVal node As System.Windows.Forms.TreeNode) As String
        Dim groupPath As String = String.Empty
        Dim currentNode As System.Windows.Forms.TreeNode = node
        ' Only the ancestors' names are collected. The node's own name never appears in its path.
        While Not currentNode.Parent Is Nothing
            groupPath &= "|" & GetNodeName(currentNode.Parent)
            currentNode = currentNode.Parent
        End While
        If Len(groupPath) > 0 Then
            Dim vals As String()
            Dim value As String = String.Empty
            ' The leading '|' is trimmed before splitting so that no empty first segment is
            ' produced.
            vals = groupPath.TrimStart(CType("|", Char)).Split(CType("|", Char))
            For i As Integer = UBound(vals) To 0 Step -1
                value &= "|" & vals(i)
            Next
            Return value.TrimStart(CType("|", Char))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Short form that creates missing groups, inserting each new one at index 0, the top of its
    ''' level.
    ''' </summary>
    Private Function GetGroup(ByVal GroupName As String) As System.Windows.Forms.TreeNode
        Return GetGroup(GroupName, True, 0)
    End Function

    ''' <summary>
    ''' Splits the '|' path and walks down one segment at a time. Each segment is matched against
    ''' the current level by FindNodeByName, and a missing one becomes a new untagged group node
    ''' inserted at index, or appended when index is -1. Returns the deepest node, or Nothing for an
    ''' empty or Nothing path. A lookup also searches below nodes that don't match, so a same-named
    ''' group deeper in the tree can satisfy a segment.
    ''' </summary>
    Private Function GetGroup(ByVal GroupName As String, ByVal creategroup As Boolean, ByVal index As Integer) As System.Windows.Forms.TreeNode
        If Len(GroupName) > 0 Then
            Dim rtNode As System.Windows.Forms.TreeNode
            Dim currentCollection As System.Windows.Forms.TreeNodeCollection
            rtNode = Nothing
            currentCollection = tvw_Fields.Nodes
            Dim nodeArray() As String

            ' A path ending with '|' yields a final empty segment, which is then looked up or
            ' created like any other name.
            nodeArray = Split(GroupName, "|")

            Dim j As Integer
            For j = 0 To UBound(nodeArray)
                ' Searching for TableElement accepts untagged group nodes as well as tagged table
                ' nodes.
                rtNode = FindNodeByName(nodeArray(j), currentCollection, SchemaElementTypes.TableElement)
                If rtNode Is Nothing Then
                    ' A new group has no Tag, which is what marks it as a group for IsNodeGroup
                    ' and IsNodeFolder.
                    rtNode = New System.Windows.Forms.TreeNode(nodeArray(j), ParentClosedNodeImageIndex, ParentClosedNodeImageIndex)
                    If index > -1 Then
                        currentCollection.Insert(index, rtNode)
                    Else
                        currentCollection.Add(rtNode)
                    End If
                    currentCollection = rtNode.Nodes
                Else
                    currentCollection = rtNode.Nodes
                End If
            Next
            Return rtNode
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Name used for path building and matching: AliasName for a table element, FieldName for a
    ''' field element, the visible text for an untagged group, and Nothing for a Tag of any other
    ''' type. Field and table names come from the object, not from the label, so renaming a display
    ''' name does not change group paths.
    ''' </summary>
    Private Function GetNodeName(ByVal node As System.Windows.Forms.TreeNode) As String
        If TypeOf node.Tag Is cSchemaElement Then
            If CType(node.Tag, cSchemaElement).SchemaElementType = SchemaElementTypes.TableElement Then
                Return CType(node.Tag, cSchemaElement).TableObject.AliasName
            Else
                Return CType(node.Tag, cSchemaElement).FieldObject.FieldName
            End If
        ElseIf node.Tag Is Nothing Then
            Return node.Text
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Depth-first search for the first node whose name matches, ignoring case. A tagged node must
    ''' have the requested element type, and an untagged node only matches a TableElement search. A
    ''' node whose name matches but whose type does not is neither returned nor searched below.
    ''' </summary>
    Private Function FindNodeByName(ByVal Name As String, ByVal Start As System.Windows.Forms.TreeNodeCollection, ByVal NodeType As SchemaElementTypes) As System.Windows.Forms.TreeNode
        ' Both sides are lower-cased, so "Sales" and "SALES" name the same group.
        Name = LCase(Name)
        For Each selectednode As System.Windows.Forms.TreeNode In Start
            If LCase(GetNodeName(selectednode)) = Name Then
                If TypeOf selectednode.Tag Is cSchemaElement Then
                    If CType(selectednode.Tag, cSchemaElement).SchemaElementType = NodeType Then
                        Return selectednode
                    End If
                Else
                    If selectednode.Tag Is Nothing AndAlso NodeType = SchemaElementTypes.TableElement Then
                        Return selectednode
                    End If
                End If
            Else
                ' Only a node whose name did not match is searched below. The first hit in
                ' depth-first order wins.
                If selectednode.Nodes.Count > 0 Then
                    Dim rtNode As System.Windows.Forms.TreeNode
                    rtNode = FindNodeByName(Name, selectednode.Nodes, NodeType)
                    If Not rtNode Is Nothing Then
                        Return rtNode
                    End If
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A folder is anything that can hold children: an untagged group node or a tagged table.
    ''' DragOver and DragDrop use it to decide whether a drop may go into a node.
    ''' </summary>
    Private Function IsNodeFolder(ByVal node As System.Windows.Forms.TreeNode) As Boolean
        If Not node Is Nothing Then
            If node.Tag Is Nothing OrElse _
                (TypeOf node.Tag Is cSchemaElement AndAlso CType(node.Tag, cSchemaElement).SchemaElementType = SchemaElementTypes.TableElement) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Any untagged node counts as a group. That includes group-mode table nodes, because
    ''' AddNodeGroupMode never tags them.
    ''' </summary>
    Private Function IsNodeGroup(ByVal node As System.Windows.Forms.TreeNode) As Boolean
        If Not node Is Nothing Then
            If node.Tag Is Nothing Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Tests the Tag's type before casting, so untagged nodes and Nothing return False without
    ''' raising an error.
    ''' </summary>
    Private Function IsNodeField(ByVal node As System.Windows.Forms.TreeNode) As Boolean
        If Not node Is Nothing Then
            If TypeOf node.Tag Is cSchemaElement AndAlso CType(node.Tag, cSchemaElement).SchemaElementType = SchemaElementTypes.FieldElement Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function IsNodeTable(ByVal node As System.Windows.Forms.TreeNode) As Boolean
        If Not node Is Nothing Then
            If TypeOf node.Tag Is cSchemaElement AndAlso CType(node.Tag, cSchemaElement).SchemaElementType = SchemaElementTypes.TableElement Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The caller must have checked IsNodeField or have just tagged the node. For an untagged node
    ''' the cast gives Nothing and reading FieldObject fails.
    ''' </summary>
    Private Function Field(ByVal node As System.Windows.Forms.TreeNode) As cField
        Return CType(node.Tag, cSchemaElement).FieldObject
    End Function

    ''' <summary>
    ''' Reads DragEventArgs.KeyState, where bit 4 is Shift and bit 8 is Ctrl. A left-button drag
    ''' with Ctrl held gives 9, and 9 And 8 = 8, so the result is True.
    ''' </summary>
    Private Function IsCtrlOrShiftDown(ByVal KeyState As Integer) As Boolean
        If (KeyState And 4) = 4 OrElse (KeyState And 8) = 8 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

    ''' <summary>
    ''' Starts as TableMode, the enum's zero value, until the FieldViewCategory setter runs.
    ''' </summary>
    Private _fieldViewCategory As FieldViewCategories


#Region " Groupmode - Reordering Field event handlers "

    ''' <summary>
    ''' Records the field behind the new selection so the toolbar handler can select it again after
    ''' a rebuild. An untagged group sets it to Nothing. The property bag or event is then updated
    ''' for the new node.
    ''' </summary>
    Private Sub tvw_Fields_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_Fields.AfterSelect
        If e.Node.Tag Is Nothing Then
            _LastSelectedField = Nothing
        Else
            _LastSelectedField = CType(e.Node.Tag, cSchemaElement).FieldObject
        End If
        OnActiveObjectChanged(e.Node)
    End Sub

    ''' <summary>
    ''' Runs after a label edit finishes. An empty or cancelled label is rejected, and a tagged
    ''' node's text is reset to its AliasName or FieldName. A label containing '|' is refused
    ''' because '|' separates the parts of a group path. An accepted label is stored as the table's
    ''' or field's DisplayName, or, for a group, simply becomes its text. The paths of all fields
    ''' under the node are then rewritten.
    ''' </summary>
    Private Sub tvw_Fields_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvw_Fields.AfterLabelEdit
        ' e.Label is Nothing when the user ends editing without a change, and Len gives 0 for both
        ' Nothing and "".
        If Len(e.Label) = 0 Then
            e.CancelEdit = True
            If TypeOf e.Node.Tag Is cSchemaElement Then
                With CType(e.Node.Tag, cSchemaElement)
                    If .SchemaElementType = SchemaElementTypes.TableElement Then
                        e.Node.Text = .TableObject.AliasName
                    Else
                        e.Node.Text = .FieldObject.FieldName
                    End If
                End With
            End If
        ElseIf e.Label.IndexOf("|"c) > -1 Then
            e.CancelEdit = True
            MessageBox.Show("A display name cannot contain a '|' character", "SQL Designer", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        If Not e.CancelEdit Then
            If TypeOf e.Node.Tag Is cSchemaElement Then
                With CType(e.Node.Tag, cSchemaElement)
                    If .SchemaElementType = SchemaElementTypes.TableElement Then
                        .TableObject.DisplayName = e.Label
                    Else
                        .FieldObject.DisplayName = e.Label
                    End If
                    OnActiveObjectChanged(e.Node)
                End With
            Else
                e.Node.Text = e.Label
            End If
            ' A group's new text only reaches the data through its fields' DisplayGroupName, so
            ' every field below the group is updated here.
            SetGroupPaths(e.Node)
        End If
    End Sub

    ''' <summary>
    ''' Edits are stored as display names, so renaming is only allowed while display names are
    ''' shown. This also applies to F2 and the Rename menu, which both go through this event.
    ''' </summary>
    Private Sub tvw_Fields_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvw_Fields.BeforeLabelEdit
        If Not _useDisplayName Then e.CancelEdit = True
    End Sub

    ''' <summary>
    ''' F2 begins an edit on the selected node. BeforeLabelEdit can still cancel it.
    ''' </summary>
    Private Sub tvw_Fields_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvw_Fields.KeyDown
        If e.KeyCode = Keys.F2 Then
            If Not tvw_Fields.SelectedNode Is Nothing Then
                tvw_Fields.SelectedNode.BeginEdit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only nodes with children expand, so only folders ever get the open image. SelectedImageIndex
    ''' follows so that the icon does not change when the node is selected.
    ''' </summary>
    Private Sub tvw_Fields_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_Fields.AfterExpand
        e.Node.ImageIndex = ParentOpenNodeImageIndex
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub

    Private Sub tvw_Fields_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvw_Fields.AfterCollapse
        e.Node.ImageIndex = ParentClosedNodeImageIndex
        e.Node.SelectedImageIndex = e.Node.ImageIndex
    End Sub

    ''' <summary>
    ''' A right click first selects the node under the pointer, so that Delete and Rename act on it,
    ''' then adjusts the menu and shows it at the click point. Clicking empty space clears the
    ''' active object and hides Delete, Rename and the separator.
    ''' </summary>
    Private Sub tvw_Fields_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvw_Fields.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim DeleteHelp As String = Nothing
            Me.Cursor = Cursors.Default
            ' GetNodeAt takes client coordinates here, as MouseEventArgs gives them.
            tvw_Fields.SelectedNode = tvw_Fields.GetNodeAt(e.X, e.Y)
            If tvw_Fields.SelectedNode Is Nothing Then OnActiveObjectChanged(Nothing)
            If tvw_Fields.SelectedNode Is Nothing Then
                mnu_TreeContext_Delete.Visible = False
                mnu_TreeContext_Rename.Visible = False
                mnu_TreeContext_Sep.Visible = False
            Else
                mnu_TreeContext_Delete.Visible = True
                mnu_TreeContext_Rename.Visible = _useDisplayName
                mnu_TreeContext_Sep.Visible = True
                ' groupContext stops the "Criteria"/"Results" suffix, because dissolving a group
                ' changes no availability flag.
                Dim groupContext As Boolean = False
                If IsNodeField(tvw_Fields.SelectedNode) Then
                    DeleteHelp = "Dont show this field in"
                ElseIf IsNodeGroup(tvw_Fields.SelectedNode) Then
                    DeleteHelp = "Delete this group"
                    groupContext = True
                ElseIf IsNodeTable(tvw_Fields.SelectedNode) Then
                    If _fieldViewCategory = FieldViewCategories.GroupMode Then
                        DeleteHelp = "Delete this group"
                        groupContext = True
                    Else
                        DeleteHelp = "Don't show this table in"
                    End If
                End If
                mnu_TreeContext_Delete.Text = DeleteHelp
                ' The suffix names the lists the item will be hidden from. With criteria and
                ' return fields both shown, the text reads "Dont show this field in Criteria or
                ' Results". With only other fields shown, nothing is added.
                If Not groupContext AndAlso Not IsNodeGroup(tvw_Fields.SelectedNode) Then
                    If _showCriteriaFields Then mnu_TreeContext_Delete.Text &= " Criteria"
                    If _showReturnFields Then
                        If _showCriteriaFields Then mnu_TreeContext_Delete.Text &= " or"
                        mnu_TreeContext_Delete.Text &= " Results"
                    End If
                End If
            End If

            ' Groups exist only in group mode, so New Group is offered only there.
            If _fieldViewCategory = FieldViewCategories.GroupMode Then
                mnu_TreeContext_NewGroup.Visible = True
            Else
                mnu_TreeContext_NewGroup.Visible = False
            End If

            cm_TreeContext.Show(tvw_Fields, New System.Drawing.Point(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' Completes a move inside this tree. It works out the target collection and index from the
    ''' drop point, the modifier keys and the flags DragOver left behind. It removes the node from
    ''' its old place, inserts or appends it at the new one, renumbers DisplayOrder and, if the
    ''' parent changed, rewrites the group paths. Moving is refused with a message unless criteria,
    ''' other and return fields are all shown, because the orders written come from the nodes
    ''' currently visible.
    ''' </summary>
    Private Sub tvw_Fields_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvw_Fields.DragDrop
        ' Data that is not a TreeNode is ignored without any message.
        If e.Data.GetDataPresent(GetType(System.Windows.Forms.TreeNode)) Then
            If ShowCriteriaFields Then
                If ShowOtherFields Then
                    If ShowReturnFields Then
                        Dim draggedNode As System.Windows.Forms.TreeNode = _
                            CType(e.Data.GetData(GetType(System.Windows.Forms.TreeNode)), System.Windows.Forms.TreeNode)

                        ' Nodes dragged from another tree are ignored.
                        If draggedNode.TreeView Is tvw_Fields Then

                            Dim oldParent As System.Windows.Forms.TreeNode
                            Dim ctrl_down As Boolean = IsCtrlOrShiftDown(e.KeyState)


                            Dim clientPoint As System.Drawing.Point = _
                                tvw_Fields.PointToClient(New System.Drawing.Point(e.X, e.Y))
                            Dim targetNode As System.Windows.Forms.TreeNode = tvw_Fields.GetNodeAt(clientPoint)
                            Dim dropNode As System.Windows.Forms.TreeNode = targetNode
                            Dim targetCollection As System.Windows.Forms.TreeNodeCollection
                            ' Dropping on empty space targets the root collection.
                            If targetNode Is Nothing Then
                                targetCollection = tvw_Fields.Nodes
                            Else
                                Dim element As cSchemaElement = CType(dropNode.Tag, cSchemaElement)
                                ' AndAlso binds tighter than OrElse, so the drop goes into the
                                ' folder either when DragOver chose "into", or when no Ctrl/Shift
                                ' is held, the last DragOver did not ask for an insert, and the
                                ' target is a group or table. Otherwise the drop goes next to the
                                ' target, in its parent's collection.
                                If IsNodeFolder(dropNode) AndAlso (_insertinto OrElse Not ctrl_down AndAlso Not _insertmode AndAlso (element Is Nothing OrElse element.SchemaElementType = SchemaElementTypes.TableElement)) Then
                                    targetCollection = dropNode.Nodes
                                Else
                                    If Not dropNode.Parent Is Nothing Then
                                        dropNode = dropNode.Parent
                                        targetCollection = dropNode.Nodes
                                    Else
                                        targetCollection = tvw_Fields.Nodes
                                    End If
                                End If
                            End If

                            ' The old parent is kept so that paths are only rewritten when the
                            ' node actually changes container.
                            oldParent = draggedNode.Parent
                            If Not draggedNode.Parent Is Nothing Then
                                draggedNode.Parent.Nodes.Remove(draggedNode)
                            Else
                                If draggedNode.TreeView.Nodes.Contains(draggedNode) Then
                                    draggedNode.TreeView.Nodes.Remove(draggedNode)
                                End If
                            End If
                            ' Insert mode places the node next to the target. The dragged node has
                            ' already been removed, so targetNode.Index is read from the shortened
                            ' collection. For example, with siblings A, B, C, removing A leaves B
                            ' at 0 and C at 1, and inserting before C uses index 1, giving B, A,
                            ' C.
                            If ctrl_down Or _insertmode Then
                                Dim insertIndex As Integer
                                If targetNode Is Nothing Then
                                    insertIndex = tvw_Fields.Nodes.Count
                                Else
                                    ' Dropping on empty space inserts at the end of the root
                                    ' collection.
                                    insertIndex = targetNode.Index
                                End If
                                If Not _insertbefore Then
                                    insertIndex += 1
                                End If
                                targetCollection.Insert(insertIndex, draggedNode)
                                SetIndexs(targetCollection)
                                tvw_Fields.SelectedNode = draggedNode
                            Else
                                ' Outside insert mode the node is appended only when the drop went
                                ' into the target folder itself, or to the root when there was no
                                ' target.
                                If dropNode Is targetNode Then
                                    targetCollection.Add(draggedNode)
                                End If
                            End If
                            ' Moving within the same parent keeps every path unchanged, so
                            ' SetGroupPaths is skipped. Root-to-root moves compare Nothing with
                            ' Nothing.
                            If Not draggedNode.Parent Is oldParent Then
                                SetGroupPaths(draggedNode)
                            End If
                        End If
                    Else
                        tvw_Fields.Refresh()
                        MessageBox.Show( _
                                            "Field reordering can only occur when all fields are visible please make sure the Return, Criteria and Other fields are all visible.", _
                                            "Unable to reorder fields.", _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Information)
                    End If
                Else
                    tvw_Fields.Refresh()
                    MessageBox.Show( _
                                        "Field reordering can only occur when all fields are visible please make sure the Return, Criteria and Other fields are all visible.", _
                                        "Unable to reorder fields.", _
                                        MessageBoxButtons.OK, _
                                        MessageBoxIcon.Information)
                End If
            Else
                tvw_Fields.Refresh()
                MessageBox.Show( _
                                    "Field reordering can only occur when all fields are visible please make sure the Return, Criteria and Other fields are all visible.", _
                                    "Unable to reorder fields.", _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renumbers from offset 0 the collection that received the dropped node.
    ''' </summary>
    Private Sub SetIndexs(ByVal nodeCol As System.Windows.Forms.TreeNodeCollection)
        SetIndexs(nodeCol, 0)
    End Sub

    ''' <summary>
    ''' Sets each field's DisplayOrder to its index plus offset. For a non-field node it recurses
    ''' into the children with offset = that node's index + offset, and the value returned becomes
    ''' the offset for the siblings after it. The return value is the offset used by a field at
    ''' index 0, or 0. For example, [F, G[F1, F2], H] gives F 0, then under G (offset 1) F1 1 and F2
    ''' 2, G returns 1, and H gets 2 + 1 = 3.
    ''' </summary>
    Private Function SetIndexs(ByVal nodeCol As System.Windows.Forms.TreeNodeCollection, ByVal offset As Integer) As Integer
        Dim rtInt As Integer

        For i As Integer = 0 To nodeCol.Count - 1
            If IsNodeField(nodeCol(i)) Then
                Field(nodeCol(i)).DisplayOrder = nodeCol(i).Index + offset
                If nodeCol(i).Index = 0 Then rtInt = offset
            Else
                ' If a group's first child is not a field, the group returns 0 and later siblings
                ' fall back to their plain index.
                offset = SetIndexs(nodeCol(i).Nodes, nodeCol(i).Index + offset)
            End If
        Next
        Return rtInt
    End Function

    ''' <summary>
    ''' Accepts only a Move of a TreeNode from this same tree. Anything else shows the no-drop
    ''' cursor and never reaches DragDrop.
    ''' </summary>
    Private Sub tvw_Fields_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvw_Fields.DragEnter
        If e.Data.GetDataPresent(GetType(System.Windows.Forms.TreeNode)) Then
            Dim draggedNode As System.Windows.Forms.TreeNode = _
                CType(e.Data.GetData(GetType(System.Windows.Forms.TreeNode)), System.Windows.Forms.TreeNode)
            If draggedNode.TreeView Is tvw_Fields Then
                e.Effect = DragDropEffects.Move
            Else
                e.Effect = DragDropEffects.None
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' A left-button drag selects the dragged node. Dragging starts only in group mode, so table
    ''' mode can never be reordered.
    ''' </summary>
    Private Sub tvw_Fields_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvw_Fields.ItemDrag
        If e.Button = MouseButtons.Left Then
            tvw_Fields.SelectedNode = CType(e.Item, System.Windows.Forms.TreeNode)
            ' The node itself is the drag data, and DragEnter, DragOver and DragDrop on tvw_Fields
            ' look it up by its TreeNode type.
            If _fieldViewCategory = FieldViewCategories.GroupMode Then
                Me.DoDragDrop(e.Item, DragDropEffects.Move)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Node last under the pointer, or Nothing over empty space. The hover event fires only when
    ''' this changes, not on every mouse move.
    ''' </summary>
    Private lastNode As TreeNode
    Private Sub tvw_Fields_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvw_Fields.MouseMove
        Dim node As TreeNode = tvw_Fields.GetNodeAt(e.X, e.Y)
        ' An untagged group still updates lastNode but raises nothing, so moving from a field onto
        ' a group gives no hover notice.
        If lastNode IsNot node Then
            lastNode = node
            If node IsNot Nothing Then
                If IsNodeTable(node) Then
                    RaiseEvent SchemaElementMouseHover(Me, New uSchemaPanel.SchemaElementMouseEventArgs(CType(node.Tag, cSchemaElement).TableObject, New System.Drawing.Point(e.X, e.Y)))
                ElseIf IsNodeField(node) Then
                    RaiseEvent SchemaElementMouseHover(Me, New uSchemaPanel.SchemaElementMouseEventArgs(Field(node), New System.Drawing.Point(e.X, e.Y)))
                End If
            Else
                ' Over empty space only the point is sent, so listeners can clear a hover display.
                RaiseEvent SchemaElementMouseHover(Me, New uSchemaPanel.SchemaElementMouseEventArgs(New Point(e.X, e.Y)))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hand-off from DragOver to DragDrop. _insertmode means "place next to the target" and
    ''' _insertinto means "place inside the target folder". DragOver sets _insertmode to True on
    ''' every call and clears it only when it chooses "into".
    ''' </summary>
    Private _insertmode, _insertinto As Boolean
    ''' <summary>
    ''' Key of the marker last drawn, so repeated DragOver calls at the same spot skip the refresh
    ''' and redraw. It holds the root-first index path of the marked spot, such as "1|2" for the
    ''' third child of the second root node, or "-1" for empty space, with "|0" added for "into". It
    ''' is set to "" when no marker should remain.
    ''' </summary>
    Private _nodemap As String
    ''' <summary>
    ''' KeyState when the "into" marker was last drawn. Pressing or releasing Ctrl/Shift over the
    ''' same folder forces a redraw between the "into" arrow and the "after" line.
    ''' </summary>
    Private _oldkeystate As Integer
    ''' <summary>
    ''' True when the marker is above the target, so DragDrop inserts at the target's index rather
    ''' than the one after it.
    ''' </summary>
    Private _insertbefore As Boolean
    ''' <summary>
    ''' Field reselected by the toolbar handler once the tree has been rebuilt.
    ''' </summary>
    Private _LastSelectedField As cField
    ''' <summary>
    ''' Draws a drop marker straight onto the tree on each DragOver and decides where the drop will
    ''' go. Over empty space the marker is a line below the last visible root item. Over a field,
    ''' the upper half means before and the lower half means after. Over a folder, the top third
    ''' means before, the bottom third of a first child of a nested folder means after, and any
    ''' other point means into, or after when Ctrl/Shift is held. Me.Refresh erases the old marker
    ''' before a new one is drawn.
    ''' </summary>
    Private Sub tvw_Fields_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvw_Fields.DragOver
        Dim mygraphic As System.Drawing.Graphics = Nothing
        Try
            ' Every call starts in insert mode. Only the "into" branch below turns it off.
            _insertmode = True
            'Find out what node we are dargging over
            Dim clientPoint As System.Drawing.Point = tvw_Fields.PointToClient(System.Windows.Forms.Cursor.Position)
            Dim targetNode As System.Windows.Forms.TreeNode = tvw_Fields.GetNodeAt(clientPoint)
            Dim draggedNode As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

            'Are you dragging over nothing, (if so then inset below the last node at the root level)
            If targetNode Is Nothing Then
                Dim iNoTarget As System.Drawing.Pen
                Dim I As Integer
                Dim graphic As System.Drawing.Graphics
                ' The empty-space marker is already showing, so this call returns without
                ' redrawing.
                If "-1" = _nodemap Then
                    Exit Sub
                Else
                    _nodemap = "-1"
                End If

                Me.Refresh()
                'Get the client area 
                graphic = tvw_Fields.CreateGraphics

                ' Within 10 pixels of the top the line is drawn at y 0. Otherwise it goes under
                ' the deepest last descendant that is expanded, so the line sits below everything
                ' visible.
                If tvw_Fields.PointToClient(System.Windows.Forms.Cursor.Position).Y < 10 Then
                    I = 0
                Else
                    'we want to insert to the end of the root
                    targetNode = tvw_Fields.Nodes(tvw_Fields.Nodes.Count - 1)
                    ' Descends only through expanded nodes, because the children of a collapsed
                    ' node are not drawn.
                    While targetNode.Nodes.Count <> 0
                        If targetNode.IsExpanded Then
                            targetNode = targetNode.Nodes(targetNode.Nodes.Count - 1)
                        Else
                            Exit While
                        End If
                    End While
                    'get the bottom of the node
                    I = targetNode.Bounds.Bottom
                End If
                ' Over empty space nothing is entered, and with no target node DragDrop falls back
                ' to the root collection.
                _insertinto = False
                Dim strtpointX As Integer = 0
                Dim endpointX As Integer = tvw_Fields.Width - 4


                ' Each end of the marker is a small polygon 4 pixels wide around the line. With I
                ' = 100, the start points are (0,96), (0,104), (4,100), (4,99) and (0,95).
                Dim polystrt As System.Drawing.Point() = {New System.Drawing.Point(strtpointX, I - 4), New System.Drawing.Point(strtpointX, I + 4), New System.Drawing.Point(strtpointX + 4, I), New System.Drawing.Point(strtpointX + 4, I - 1), New System.Drawing.Point(strtpointX, I - 5)}
                Dim polyend As System.Drawing.Point() = {New System.Drawing.Point(endpointX, I - 4), New System.Drawing.Point(endpointX, I + 4), New System.Drawing.Point(endpointX - 4, I), New System.Drawing.Point(endpointX - 4, I - 1), New System.Drawing.Point(endpointX, I - 5)}
                graphic.FillPolygon(System.Drawing.Brushes.Black, polystrt)
                graphic.FillPolygon(System.Drawing.Brushes.Black, polyend)

                ' The line is 2 pixels thick across the tree, stopping 4 pixels short of the right
                ' edge.
                iNoTarget = New Pen(Color.Black, 2)
                graphic.DrawLine(iNoTarget, New System.Drawing.Point(strtpointX, I), New System.Drawing.Point(endpointX, I))

                'Set the drag effect to Move
                graphic.Dispose()
                e.Effect = DragDropEffects.Move
                Exit Sub
            End If

            'We now have the target node and the draggged node

            Dim ptrTarget As System.Windows.Forms.TreeNode = targetNode
            ' Walks from the target up to the root. If the target is the dragged node or lies
            ' inside it, the drop is refused, because a node cannot be moved into itself or its
            ' own subtree. The marker spot is still recorded and the view refreshed once, which
            ' erases any old marker.
            While Not ptrTarget Is Nothing
                If draggedNode Is targetNode OrElse ptrTarget Is draggedNode Then 'We are draging over ourselves lets get out of here
                    e.Effect = DragDropEffects.None
                    Dim ptrString As TreeNode = targetNode
                    ' The index path is built from the target up to the root, with each parent's
                    ' index put in front.
                    Dim curMap As String = targetNode.Index.ToString
                    While Not ptrString.Parent Is Nothing
                        ptrString = ptrString.Parent
                        curMap = ptrString.Index & "|" & curMap
                    End While
                    ' Same refused spot as the last call, so there is nothing to repaint.
                    If curMap = _nodemap Then
                        Exit Sub
                    Else
                        _nodemap = curMap
                        Me.Refresh()
                    End If
                    Exit Sub
                Else
                    e.Effect = DragDropEffects.Move
                End If
                ptrTarget = ptrTarget.Parent
            End While

            'Draw the reorder ponter

            If Not targetNode Is Nothing Then
                ' Only reached when the drop is allowed. From here the target is split into
                ' before, after or into zones by the pointer's height within the node.
                If targetNode IsNot draggedNode OrElse Not targetNode.Parent Is Nothing AndAlso targetNode.Index = targetNode.Parent.Nodes.Count - 1 Then
                    ' Pointer height relative to the top of the target's row.
                    Dim vertpoint As Integer = tvw_Fields.PointToClient(System.Windows.Forms.Cursor.Position).Y - targetNode.Bounds.Top
                    ' The marker starts left of the node's icon. With a 16-pixel icon the start is
                    ' 24 pixels left of the text.
                    Dim firstnodeawaySpacing As Integer = tvw_Fields.ImageList.Images(targetNode.ImageIndex).Size.Width + 8 'icon size + padding
                    mygraphic = tvw_Fields.CreateGraphics
                    'Get the node that we are pointing at
                    'so if you are dragging over a folder and your mouse pointer 
                    'is above or below a certain point then 
                    'insert into the node if not insert above or below the node
                    If Not IsNodeFolder(targetNode) Then 'We have a field node
                        ' With a 16-pixel row, a relative height of 7 falls in the top half and
                        ' gives "before", while 8 or more gives "after".
                        If vertpoint < (targetNode.Bounds.Height / 2) Then
                            'Insert Before
                            _insertbefore = True
                            Dim ptrString As TreeNode = targetNode
                            Dim curMap As String
                            ' Repeats the ancestor check: a marker inside the dragged subtree is
                            ' cleared and nothing is drawn.
                            While Not ptrString.Parent Is Nothing
                                If ptrString.Parent Is draggedNode Then
                                    _nodemap = ""
                                    Exit Sub
                                Else
                                    ptrString = ptrString.Parent
                                End If
                            End While
                            ptrString = targetNode
                            curMap = targetNode.Index.ToString
                            While Not ptrString.Parent Is Nothing
                                ptrString = ptrString.Parent
                                curMap = ptrString.Index & "|" & curMap
                            End While
                            If curMap = _nodemap Then
                                Exit Sub
                            Else
                                _nodemap = curMap
                                Me.Refresh()
                            End If
                            _insertinto = False

                            Dim strtpointX As Integer = targetNode.Bounds.Left - firstnodeawaySpacing
                            Dim endpointX As Integer = tvw_Fields.Width - 4

                            Dim polystrt As System.Drawing.Point() = {New System.Drawing.Point(strtpointX, targetNode.Bounds.Top - 4), New System.Drawing.Point(strtpointX, targetNode.Bounds.Top + 4), New System.Drawing.Point(strtpointX + 4, targetNode.Bounds.Y), New System.Drawing.Point(strtpointX + 4, targetNode.Bounds.Top - 1), New System.Drawing.Point(strtpointX, targetNode.Bounds.Top - 5)}
                            Dim polyend As System.Drawing.Point() = {New System.Drawing.Point(endpointX, targetNode.Bounds.Top - 4), New System.Drawing.Point(endpointX, targetNode.Bounds.Top + 4), New System.Drawing.Point(endpointX - 4, targetNode.Bounds.Y), New System.Drawing.Point(endpointX - 4, targetNode.Bounds.Top - 1), New System.Drawing.Point(endpointX, targetNode.Bounds.Top - 5)}
                            mygraphic.FillPolygon(System.Drawing.Brushes.Black, polystrt)
                            mygraphic.FillPolygon(System.Drawing.Brushes.Black, polyend)

                            Dim mypen As System.Drawing.Pen = New Pen(Color.Black, 2)
                            mygraphic.DrawLine(mypen, New System.Drawing.Point(strtpointX, targetNode.Bounds.Top), New System.Drawing.Point(endpointX, targetNode.Bounds.Top))
                            mypen.Dispose()
                        Else
                            'Insert after
                            _insertbefore = False
                            Dim ptrString As TreeNode = targetNode
                            While Not ptrString.Parent Is Nothing
                                If ptrString.Parent Is draggedNode Then
                                    _nodemap = ""
                                    Exit Sub
                                Else
                                    ptrString = ptrString.Parent
                                End If
                            End While
                            ' When the target is the last child and the pointer is left of its
                            ' text, the "after" marker steps out to an ancestor's indent. It
                            ' climbs while the pointer is at or left of that ancestor's left edge
                            ' minus its icon width. For example, with the parent's left edge at 40
                            ' and a 16-pixel icon, a pointer X of 50 stops at the parent, while 20
                            ' climbs one level higher when there is one.
                            Dim altNode As TreeNode = Nothing
                            ' Only the last child of a nested folder can step out, because only
                            ' there does "after" border the parent level.
                            If Not targetNode.Parent Is Nothing AndAlso targetNode.Index = targetNode.Parent.Nodes.Count - 1 Then
                                Dim horPoint As Integer = tvw_Fields.PointToClient(System.Windows.Forms.Cursor.Position).X
                                If horPoint < targetNode.Bounds.Left Then
                                    altNode = targetNode.Parent
                                    While Not altNode Is Nothing
                                        ' The climb stops at a root node.
                                        If horPoint <= altNode.Bounds.Left - tvw_Fields.ImageList.Images(altNode.ImageIndex).Size.Width Then
                                            If Not altNode.Parent Is Nothing Then
                                                altNode = altNode.Parent
                                            Else
                                                Exit While
                                            End If
                                        Else
                                            Exit While
                                        End If
                                    End While
                                End If
                            End If
                            Dim descNode As TreeNode
                            If Not altNode Is Nothing Then
                                descNode = altNode
                            Else
                                descNode = targetNode
                            End If

                            ' "After index n" is stored as n + 1, so it gives the same key as
                            ' "before index n + 1", and moving between those two spots does not
                            ' redraw.
                            Dim curMap As String = (descNode.Index + 1).ToString()

                            While Not descNode.Parent Is Nothing
                                descNode = descNode.Parent
                                curMap = descNode.Index & "|" & curMap
                            End While

                            ' The marker already shows this spot, so the early exit avoids
                            ' flicker.
                            If curMap = _nodemap Then
                                Exit Sub
                            Else
                                _nodemap = curMap
                                Me.Refresh()
                            End If

                            _insertinto = False
                            Dim strtpointX As Integer
                            If Not altNode Is Nothing Then
                                strtpointX = altNode.Bounds.Left - (tvw_Fields.ImageList.Images(altNode.ImageIndex).Size.Width + 8)
                            Else
                                strtpointX = targetNode.Bounds.Left - firstnodeawaySpacing
                            End If
                            Dim endpointX As Integer = tvw_Fields.Width - 4

                            Dim polystrt As System.Drawing.Point() = {New System.Drawing.Point(strtpointX, targetNode.Bounds.Bottom - 4), New System.Drawing.Point(strtpointX, targetNode.Bounds.Bottom + 4), New System.Drawing.Point(strtpointX + 4, targetNode.Bounds.Bottom), New System.Drawing.Point(strtpointX + 4, targetNode.Bounds.Bottom - 1), New System.Drawing.Point(strtpointX, targetNode.Bounds.Bottom - 5)}
                            Dim polyend As System.Drawing.Point() = {New System.Drawing.Point(endpointX, targetNode.Bounds.Bottom - 4), New System.Drawing.Point(endpointX, targetNode.Bounds.Bottom + 4), New System.Drawing.Point(endpointX - 4, targetNode.Bounds.Bottom), New System.Drawing.Point(endpointX - 4, targetNode.Bounds.Bottom - 1), New System.Drawing.Point(endpointX, targetNode.Bounds.Bottom - 5)}
                            mygraphic.FillPolygon(System.Drawing.Brushes.Black, polystrt)
                            mygraphic.FillPolygon(System.Drawing.Brushes.Black, polyend)

                            Dim mypen As System.Drawing.Pen = New Pen(Color.Black, 2)
                            mygraphic.DrawLine(mypen, New System.Drawing.Point(strtpointX, targetNode.Bounds.Bottom), New System.Drawing.Point(endpointX, targetNode.Bounds.Bottom))
                            mypen.Dispose()
                        End If
                    Else 'We have a folder node
                        ' Folder rows are split in thirds so that the middle can mean "into". With
                        ' an 18-pixel row, a relative height under 6 gives "before".
                        If vertpoint < (targetNode.Bounds.Height / 3) Then
                            'Insert Before
                            _insertbefore = True
                            Dim ptrString As TreeNode = targetNode
                            Dim curMap As String
                            While Not ptrString.Parent Is Nothing
                                If ptrString.Parent Is draggedNode Then
                                    _nodemap = ""
                                    Exit Sub
                                Else
                                    ptrString = ptrString.Parent
                                End If
                            End While
                            ptrString = targetNode
                            curMap = targetNode.Index.ToString
                            While Not ptrString.Parent Is Nothing
                                ptrString = ptrString.Parent
                                curMap = ptrString.Index & "|" & curMap
                            End While
                            If curMap = _nodemap Then
                                Exit Sub
                            Else
                                _nodemap = curMap
                                Me.Refresh()
                            End If
                            _insertinto = False

                            Dim strtpointX As Integer = targetNode.Bounds.Left - firstnodeawaySpacing
                            Dim endpointX As Integer = tvw_Fields.Width - 4

                            Dim polystrt As System.Drawing.Point() = {New System.Drawing.Point(strtpointX, targetNode.Bounds.Top - 4), New System.Drawing.Point(strtpointX, targetNode.Bounds.Top + 4), New System.Drawing.Point(strtpointX + 4, targetNode.Bounds.Y), New System.Drawing.Point(strtpointX + 4, targetNode.Bounds.Top - 1), New System.Drawing.Point(strtpointX, targetNode.Bounds.Top - 5)}
                            Dim polyend As System.Drawing.Point() = {New System.Drawing.Point(endpointX, targetNode.Bounds.Top - 4), New System.Drawing.Point(endpointX, targetNode.Bounds.Top + 4), New System.Drawing.Point(endpointX - 4, targetNode.Bounds.Y), New System.Drawing.Point(endpointX - 4, targetNode.Bounds.Top - 1), New System.Drawing.Point(endpointX, targetNode.Bounds.Top - 5)}
                            mygraphic.FillPolygon(System.Drawing.Brushes.Black, polystrt)
                            mygraphic.FillPolygon(System.Drawing.Brushes.Black, polyend)

                            Dim mypen As System.Drawing.Pen = New Pen(Color.Black, 2)
                            mygraphic.DrawLine(mypen, New System.Drawing.Point(strtpointX, targetNode.Bounds.Top), New System.Drawing.Point(endpointX, targetNode.Bounds.Top))
                            mypen.Dispose()
                        Else
                            ' "After" is only offered on a first child inside a parent folder, in
                            ' the bottom third of its row. Every other folder's lower part falls
                            ' through to "into".
                            If Not targetNode.Parent Is Nothing AndAlso targetNode.Index = 0 AndAlso vertpoint > (targetNode.Bounds.Height - (targetNode.Bounds.Height / 3)) Then
                                'Insert After
                                _insertbefore = False
                                Dim ptrString As TreeNode = targetNode
                                Dim curMap As String
                                While Not ptrString.Parent Is Nothing
                                    If ptrString.Parent Is draggedNode Then
                                        _nodemap = ""
                                        Exit Sub
                                    Else
                                        ptrString = ptrString.Parent
                                    End If
                                End While
                                ptrString = targetNode
                                curMap = (targetNode.Index + 1).ToString()
                                While Not ptrString.Parent Is Nothing
                                    ptrString = ptrString.Parent
                                    curMap = ptrString.Index & "|" & curMap
                                End While
                                If curMap = _nodemap Then
                                    Exit Sub
                                Else
                                    _nodemap = curMap
                                    Me.Refresh()
                                End If
                                _insertinto = False

                                Dim strtpointX As Integer = targetNode.Bounds.Left - firstnodeawaySpacing
                                Dim endpointX As Integer = tvw_Fields.Width - 4

                                Dim polystrt As System.Drawing.Point() = {New System.Drawing.Point(strtpointX, targetNode.Bounds.Bottom - 4), New System.Drawing.Point(strtpointX, targetNode.Bounds.Bottom + 4), New System.Drawing.Point(strtpointX + 4, targetNode.Bounds.Bottom), New System.Drawing.Point(strtpointX + 4, targetNode.Bounds.Bottom - 1), New System.Drawing.Point(strtpointX, targetNode.Bounds.Bottom - 5)}
                                Dim polyend As System.Drawing.Point() = {New System.Drawing.Point(endpointX, targetNode.Bounds.Bottom - 4), New System.Drawing.Point(endpointX, targetNode.Bounds.Bottom + 4), New System.Drawing.Point(endpointX - 4, targetNode.Bounds.Bottom), New System.Drawing.Point(endpointX - 4, targetNode.Bounds.Bottom - 1), New System.Drawing.Point(endpointX, targetNode.Bounds.Bottom - 5)}
                                mygraphic.FillPolygon(System.Drawing.Brushes.Black, polystrt)
                                mygraphic.FillPolygon(System.Drawing.Brushes.Black, polyend)

                                Dim mypen As System.Drawing.Pen = New Pen(Color.Black, 2)
                                mygraphic.DrawLine(mypen, New System.Drawing.Point(strtpointX, targetNode.Bounds.Bottom), New System.Drawing.Point(endpointX, targetNode.Bounds.Bottom))
                                mypen.Dispose()
                            Else
                                'Insert Into
                                While Not ptrTarget Is Nothing
                                    If draggedNode Is tvw_Fields.SelectedNode OrElse ptrTarget Is draggedNode Then 'We are draging over ourselves lets get out of here
                                        e.Effect = DragDropEffects.None
                                        Exit Sub
                                    Else
                                        e.Effect = DragDropEffects.Move
                                    End If
                                    ptrTarget = ptrTarget.Parent
                                End While
                                Dim ptrString As TreeNode = targetNode
                                While Not ptrString.Parent Is Nothing
                                    If ptrString.Parent Is draggedNode Then
                                        _nodemap = ""
                                        Exit Sub
                                    Else
                                        ptrString = ptrString.Parent
                                    End If
                                End While
                                ptrString = targetNode
                                Dim curMap As String = targetNode.Index.ToString
                                While Not ptrString.Parent Is Nothing
                                    ptrString = ptrString.Parent
                                    curMap = ptrString.Index & "|" & curMap
                                End While
                                ' "|0" keeps the "into" key apart from the "before" key of the
                                ' same node.
                                curMap &= "|0"
                                ' The spot is unchanged, so this call redraws only if the modifier
                                ' keys changed since the last drawing.
                                If curMap = _nodemap Then
                                    If _oldkeystate = e.KeyState Then
                                        Exit Sub
                                    End If
                                Else
                                    _nodemap = curMap
                                End If
                                _oldkeystate = e.KeyState
                                Me.Refresh()
                                ' Ctrl/Shift over a folder's middle asks for placement next to it,
                                ' shown as a line under the row, instead of going inside.
                                If IsCtrlOrShiftDown(e.KeyState) Then
                                    _insertinto = False

                                    Dim strtpointX As Integer = targetNode.Bounds.Left - firstnodeawaySpacing
                                    Dim endpointX As Integer = tvw_Fields.Width - 4

                                    Dim polystrt As System.Drawing.Point() = {New System.Drawing.Point(strtpointX, targetNode.Bounds.Bottom - 4), New System.Drawing.Point(strtpointX, targetNode.Bounds.Bottom + 4), New System.Drawing.Point(strtpointX + 4, targetNode.Bounds.Bottom), New System.Drawing.Point(strtpointX + 4, targetNode.Bounds.Bottom - 1), New System.Drawing.Point(strtpointX, targetNode.Bounds.Bottom - 5)}
                                    Dim polyend As System.Drawing.Point() = {New System.Drawing.Point(endpointX, targetNode.Bounds.Bottom - 4), New System.Drawing.Point(endpointX, targetNode.Bounds.Bottom + 4), New System.Drawing.Point(endpointX - 4, targetNode.Bounds.Bottom), New System.Drawing.Point(endpointX - 4, targetNode.Bounds.Bottom - 1), New System.Drawing.Point(endpointX, targetNode.Bounds.Bottom - 5)}
                                    mygraphic.FillPolygon(System.Drawing.Brushes.Black, polystrt)
                                    mygraphic.FillPolygon(System.Drawing.Brushes.Black, polyend)

                                    Dim mypen As System.Drawing.Pen = New Pen(Color.Black, 2)
                                    mygraphic.DrawLine(mypen, New System.Drawing.Point(strtpointX, targetNode.Bounds.Bottom), New System.Drawing.Point(endpointX, targetNode.Bounds.Bottom))
                                    mypen.Dispose()
                                Else
                                    ' "Into" is the only case that turns insert mode off, which
                                    ' lets DragDrop append the node inside the target folder.
                                    _insertmode = False
                                    _insertinto = True
                                    ' The arrow sits 6 pixels right of the label, at the row's
                                    ' middle. With Right 120, Y 40 and Height 16, the points are
                                    ' (126,52), (126,52), (122,48), (122,47) and (126,43).
                                    Dim c As Integer = targetNode.Bounds.Right + 6

                                    Dim poly As System.Drawing.Point() = {New System.Drawing.Point(c, CInt(targetNode.Bounds.Y + (targetNode.Bounds.Height / 2) + 4)), New System.Drawing.Point(c, CInt(targetNode.Bounds.Y + (targetNode.Bounds.Height / 2) + 4)), New System.Drawing.Point(c - 4, CInt(targetNode.Bounds.Y + (targetNode.Bounds.Height / 2))), New System.Drawing.Point(c - 4, CInt(targetNode.Bounds.Y + (targetNode.Bounds.Height / 2) - 1)), New System.Drawing.Point(c, CInt(targetNode.Bounds.Y + (targetNode.Bounds.Height / 2) - 5))}
                                    Me.Refresh()
                                    mygraphic.FillPolygon(System.Drawing.Brushes.Black, poly)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Finally
            ' Runs on every call, including early exits, so the edge scrolling still happens when
            ' nothing needs redrawing.
            ScrollTreeView(e.X, e.Y)
            If mygraphic IsNot Nothing Then mygraphic.Dispose()
        End Try
    End Sub

#End Region

#Region " Group Field reordering Context Menu related methods "

    ''' <summary>
    ''' Adds an untagged node called "New Group" and starts editing its label. It goes to the root
    ''' when nothing is selected, next to a selected field, or inside any other selected node.
    ''' Groups are rebuilt only from the fields' DisplayGroupName, so a group with no field moved
    ''' into it does not come back on the next CreateList.
    ''' </summary>
    Private Sub mnu_TreeContext_NewGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_TreeContext_NewGroup.Click
        Dim newNode As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("New Group", ParentClosedNodeImageIndex, ParentClosedNodeImageIndex)
        If tvw_Fields.SelectedNode Is Nothing Then
            tvw_Fields.Nodes.Add(newNode)
        Else
            ' A field cannot hold children, so the new group becomes its sibling instead.
            If (TypeOf tvw_Fields.SelectedNode.Tag Is cSchemaElement) AndAlso (CType(tvw_Fields.SelectedNode.Tag, cSchemaElement).SchemaElementType = SchemaElementTypes.FieldElement) Then
                If tvw_Fields.SelectedNode.Parent Is Nothing Then
                    tvw_Fields.Nodes.Add(newNode)
                Else
                    tvw_Fields.SelectedNode.Parent.Nodes.Add(newNode)
                End If
            Else
                tvw_Fields.SelectedNode.Nodes.Add(newNode)
            End If
        End If
        tvw_Fields.SelectedNode = newNode
        newNode.BeginEdit()
    End Sub

    ''' <summary>
    ''' Uses the selected node's table only when that node is a tagged table element. In every other
    ''' case tbl stays Nothing.
    ''' </summary>
    Private Sub mnu_TreeContext_NewField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_TreeContext_NewField.Click
        Dim tbl As cTable = Nothing
        If Not tvw_Fields.SelectedNode Is Nothing Then
            If Not CType(tvw_Fields.SelectedNode.Tag, cSchemaElement) Is Nothing Then
                If CType(tvw_Fields.SelectedNode.Tag, cSchemaElement).SchemaElementType = SchemaElementTypes.TableElement Then
                    tbl = CType(tvw_Fields.SelectedNode.Tag, cSchemaElement).TableObject
                End If
            End If
        End If
        ' The schema and the table that was found, or Nothing, are handed to
        ' fNewExpField.AddField.
        fNewExpField.AddField(_schema, tbl)
    End Sub

    ''' <summary>
    ''' Goes through the same BeforeLabelEdit check as F2, so renaming only works while display
    ''' names are shown.
    ''' </summary>
    Private Sub mnu_TreeContext_Rename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_TreeContext_Rename.Click
        If Not tvw_Fields.SelectedNode Is Nothing Then
            tvw_Fields.SelectedNode.BeginEdit()
        End If
    End Sub

    ''' <summary>
    ''' The selection is cleared before the delete, so a node that is about to be removed is not
    ''' left selected. The active object is then reset, because the old one may no longer be in the
    ''' tree.
    ''' </summary>
    Private Sub mnu_TreeContext_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_TreeContext_Delete.Click
        Dim TreeNode As System.Windows.Forms.TreeNode = tvw_Fields.SelectedNode
        ' Holds the node in a local, since the selection is cleared before the delete runs.
        tvw_Fields.SelectedNode = Nothing
        DoContextualDelete(TreeNode)
        OnActiveObjectChanged(Nothing)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Assigning a different schema moves the table added and removed handlers from the old schema
    ''' to the new one, then builds the list for a non-null schema or clears the tree for Nothing.
    ''' Assigning the same instance again does nothing.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public Property Schema() As cSchema
        Get
            Return _schema
        End Get
        Set(ByVal Value As cSchema)
            ' Reference comparison, so re-assigning the current schema neither rebuilds the list
            ' nor hooks the handlers twice.
            If _schema IsNot Value Then
                If Not _schema Is Nothing Then
                    RemoveHandler _schema.SchemaTableAdded, AddressOf SchemaTableAddRemoveHandler
                    RemoveHandler _schema.SchemaTableRemoved, AddressOf SchemaTableAddRemoveHandler
                End If
                _schema = Value
                If Not Value Is Nothing Then
                    AddHandler _schema.SchemaTableAdded, AddressOf SchemaTableAddRemoveHandler
                    AddHandler _schema.SchemaTableRemoved, AddressOf SchemaTableAddRemoveHandler
                    CreateList()
                Else
                    ClearList()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any table added to or removed from the schema triggers a full rebuild. Expanded nodes are
    ''' not saved around it.
    ''' </summary>
    Private Sub SchemaTableAddRemoveHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        RefreshList()
    End Sub

    ''' <summary>
    ''' _InternalPropertyWindow is True only when this control created its own window through
    ''' ShowPropertyWindow, and only such a window is removed when that property is turned off.
    ''' </summary>
    Private _PropertyWindow As uPropertyWindow
    Private _InternalPropertyWindow As Boolean

    ''' <summary>
    ''' True creates and attaches a window with uPropertyWindow.AddInstanceTo. False detaches the
    ''' window only if this control created it, so an external window set through PropertyWindow
    ''' stays.
    ''' </summary>
    <System.ComponentModel.DefaultValueAttribute(True), System.ComponentModel.Description("Setting this to true will make the control create its own property window")> _
    Public Property ShowPropertyWindow() As Boolean
        Get
            Return _InternalPropertyWindow
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                If _PropertyWindow Is Nothing Then
                    _PropertyWindow = uPropertyWindow.AddInstanceTo(Me)
                Else
                    ' Any existing window, whether external or created here by an earlier True,
                    ' makes a second True fail.
                    Throw New System.Exception("A property window has been assigned, please remove it and then set this property")
                End If
            Else
                If _InternalPropertyWindow Then
                    If Not _PropertyWindow Is Nothing Then
                        _PropertyWindow.RemoveInstanceFrom(Me)
                        _PropertyWindow = Nothing
                    End If
                End If
            End If
            _InternalPropertyWindow = Value
        End Set
    End Property

    ''' <summary>
    ''' Adopts the window's SchemaPropertyBag, so selections made in this tree appear in that
    ''' window. Setting Nothing keeps the last bag.
    ''' </summary>
    <ComponentModel.DefaultValueAttribute(GetType(uPropertyWindow), Nothing), System.ComponentModel.Description("If you have an external Property Window control, you can hook it up via this property")> _
    Public Property PropertyWindow() As uPropertyWindow
        Get
            Return _PropertyWindow
        End Get
        Set(ByVal Value As uPropertyWindow)
            _PropertyWindow = Value
            If Not Value Is Nothing Then
                SchemaPropertyBag = _PropertyWindow.SchemaPropertyBag
            End If
        End Set
    End Property

    Private _schemaPropertyBag As cSchemaPropertyBag

    ''' <summary>
    ''' The getter falls back to the property window's bag the first time it is read, and keeps that
    ''' bag afterwards.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DefaultValue(GetType(cSchemaPropertyBag), Nothing)> _
    Public Property SchemaPropertyBag() As cSchemaPropertyBag
        Get
            If _schemaPropertyBag Is Nothing Then
                If Not PropertyWindow Is Nothing Then
                    _schemaPropertyBag = PropertyWindow.SchemaPropertyBag
                    Return _schemaPropertyBag
                Else
                    Return Nothing
                End If
            Else
                Return _schemaPropertyBag
            End If
        End Get
        Set(ByVal Value As cSchemaPropertyBag)
            _schemaPropertyBag = Value

        End Set
    End Property
    ''' <summary>
    ''' Table mode lists tables with their fields. Group mode lists fields by their display group
    ''' and is the only mode that allows dragging.
    ''' </summary>
    Public Enum FieldViewCategories

        TableMode
        GroupMode

    End Enum
    ''' <summary>
    ''' Switches the view mode, keeps the two toolbar buttons in step, and rebuilds the tree when a
    ''' schema is set.
    ''' </summary>
    <System.ComponentModel.Description("View field list in table or group structure")>
    Public Property FieldViewCategory() As FieldViewCategories
        Get
            Return _fieldViewCategory
        End Get
        Set(ByVal Value As FieldViewCategories)
            ' Also runs when neither button is pushed, so assigning the default TableMode for the
            ' first time still updates the buttons.
            If _fieldViewCategory <> Value OrElse Not (btn_GroupMode.Pushed OrElse btn_TableMode.Pushed) Then
                _fieldViewCategory = Value
                If Value = FieldViewCategories.GroupMode Then
                    btn_TableMode.Pushed = False
                    btn_GroupMode.Pushed = True
                Else
                    btn_TableMode.Pushed = True
                    btn_GroupMode.Pushed = False
                End If
                If Not _schema Is Nothing Then
                    ClearList()
                    CreateList()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds from scratch, so selection and expanded nodes are lost unless the caller saves
    ''' them, as the toolbar handler does.
    ''' </summary>
    Public Sub RefreshList()
        If Not _schema Is Nothing Then
            ClearList()
            CreateList()
        End If
    End Sub


    ''' <summary>
    ''' Each Show flag adds one selection context in CreateList. Each setter also syncs its toolbar
    ''' button and rebuilds the tree only when the value changes.
    ''' </summary>
    Private _showReturnFields As Boolean
    <System.ComponentModel.Description("Displays fields that are available in the return set")> _
    Public Property ShowReturnFields() As Boolean
        Get
            Return _showReturnFields
        End Get
        Set(ByVal Value As Boolean)
            If _showReturnFields <> Value Then
                _showReturnFields = Value
                btn_ReturnFields.Pushed = Value
                If Not _schema Is Nothing Then
                    ClearList()
                    CreateList()
                End If
            End If
        End Set
    End Property

    Private _showCriteriaFields As Boolean
    <System.ComponentModel.Description("Displays fields that are available in the criteria")> _
    Public Property ShowCriteriaFields() As Boolean
        Get
            Return _showCriteriaFields
        End Get
        Set(ByVal Value As Boolean)
            If _showCriteriaFields <> Value Then
                _showCriteriaFields = Value
                btn_CriteriaFields.Pushed = Value
                If Not _schema Is Nothing Then
                    ClearList()
                    CreateList()
                End If
            End If
        End Set
    End Property

    Private _showOtherFields As Boolean
    <System.ComponentModel.Description("Show fields that are not available in Retorn or Criteria")> _
    Public Property ShowOtherFields() As Boolean
        Get
            Return _showOtherFields
        End Get
        Set(ByVal Value As Boolean)
            If _showOtherFields <> Value Then
                _showOtherFields = Value
                btn_OtherFields.Pushed = Value
                If Not _schema Is Nothing Then
                    ClearList()
                    CreateList()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decides whether nodes show display names or real names, and whether labels can be edited.
    ''' </summary>
    Private _useDisplayName As Boolean
    <System.ComponentModel.Description("Display fields and tables as the display name or actual name")> _
    Public Property UseDisplayName() As Boolean
        Get
            Return _useDisplayName
        End Get
        Set(ByVal Value As Boolean)
            If _useDisplayName <> Value Then
                _useDisplayName = Value
                btn_UseDisplayName.Pushed = Value
                If Not _schema Is Nothing Then
                    ClearList()
                    CreateList()
                End If
            End If
        End Set
    End Property

#End Region

#Region " Property Toolbar event handler "

    ''' <summary>
    ''' The two mode buttons act as a radio pair: clicking one sets the other to the opposite of the
    ''' clicked button's new state. The mode then follows the group button. Each other button sets
    ''' its property, which rebuilds the tree, with the expanded nodes saved before and restored
    ''' after, and the last selected field selected again.
    ''' </summary>
    Private Sub tbr_DisplaySettings_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbr_DisplaySettings.ButtonClick
        ' Expanded nodes are keyed differently in each mode, by table objects in one and group
        ' paths in the other, so a mode switch does not save or restore them.
        If e.Button Is btn_GroupMode OrElse e.Button Is btn_TableMode Then
            If e.Button Is btn_GroupMode Then
                btn_TableMode.Pushed = Not btn_GroupMode.Pushed
            Else
                btn_GroupMode.Pushed = Not btn_TableMode.Pushed
            End If
            If btn_GroupMode.Pushed Then
                FieldViewCategory = FieldViewCategories.GroupMode
            Else
                FieldViewCategory = FieldViewCategories.TableMode
            End If
        Else
            ' Must run before the property setter, since the rebuild discards every node.
            BuildExpandedNodeList()
            If e.Button Is btn_CriteriaFields Then
                ShowCriteriaFields = e.Button.Pushed
            ElseIf e.Button Is btn_ReturnFields Then
                ShowReturnFields = e.Button.Pushed
            ElseIf e.Button Is btn_OtherFields Then
                ShowOtherFields = e.Button.Pushed
            ElseIf e.Button Is btn_UseDisplayName Then
                UseDisplayName = e.Button.Pushed
            End If
            RestoreExpandedNodeList()
            ' FocusField selects the node by object reference. A field hidden by the new filter is
            ' simply not found.
            If Not _LastSelectedField Is Nothing Then
                FocusField(_LastSelectedField)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Holds cTable objects in table mode and group path strings in group mode.
    ''' RestoreExpandedNodeList empties it after use.
    ''' </summary>
    Private _ExpandedNodes As New System.Collections.ArrayList

    Private Sub BuildExpandedNodeList()
        ExpandedNodeListHelper(True, tvw_Fields.Nodes)
    End Sub

    Private Sub RestoreExpandedNodeList()
        ExpandedNodeListHelper(False, tvw_Fields.Nodes)
        _ExpandedNodes.Clear()
    End Sub

    ''' <summary>
    ''' One recursive walk serves both saving and restoring, chosen by build. Only nodes with
    ''' children are looked at. Table mode keys a node by its TableObject. Group mode keys a group
    ''' by the DisplayGroupName of its first direct field child, for example "Sales|Totals", so a
    ''' group holding only subgroups gets no key and is not remembered.
    ''' </summary>
    Private Sub ExpandedNodeListHelper(ByVal build As Boolean, ByVal nodes As System.Windows.Forms.TreeNodeCollection)
        For i As Integer = 0 To nodes.Count - 1
            If nodes.Item(i).Nodes.Count > 0 Then
                If build Then
                    ' In table mode every node with children is a tagged table, so the cast is
                    ' expected to succeed.
                    If FieldViewCategory = FieldViewCategories.TableMode Then
                        If nodes.Item(i).IsExpanded Then
                            _ExpandedNodes.Add(CType(nodes.Item(i).Tag, cSchemaElement).TableObject)
                        End If
                    ElseIf FieldViewCategory = FieldViewCategories.GroupMode Then
                        ' Any field directly under the group carries the group's full path, which
                        ' identifies the group after the rebuild.
                        If nodes.Item(i).IsExpanded Then
                            'On Group Mode we use the display group as the identifier for our collapsing state
                            Dim fld As cField = FindFirstField(nodes.Item(i).Nodes)
                            If Not fld Is Nothing Then
                                _ExpandedNodes.Add(fld.DisplayGroupName)
                            End If
                        End If
                    End If
                Else
                    ' Untagged groups give Nothing here. Table mode skips them and group mode
                    ' restores only them.
                    Dim element As cSchemaElement = CType(nodes.Item(i).Tag, cSchemaElement)
                    If FieldViewCategory = FieldViewCategories.TableMode Then
                        If Not element Is Nothing Then
                            If Not element.TableObject Is Nothing Then
                                If _ExpandedNodes.Contains(element.TableObject) Then
                                    nodes.Item(i).Expand()
                                End If
                            End If
                        End If
                    ElseIf FieldViewCategory = FieldViewCategories.GroupMode Then
                        ' In group mode only untagged group nodes are restored. EnsureVisible also
                        ' scrolls each reopened group into view.
                        If element Is Nothing Then
                            Dim fld As cField = FindFirstField(nodes.Item(i).Nodes)
                            If Not fld Is Nothing Then
                                If _ExpandedNodes.Contains(fld.DisplayGroupName) Then
                                    nodes.Item(i).Expand()
                                    nodes.Item(i).EnsureVisible()
                                End If
                            End If
                        End If
                    End If
                End If
                ExpandedNodeListHelper(build, nodes.Item(i).Nodes)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks only the direct children and returns the first one that carries a field object, or
    ''' Nothing.
    ''' </summary>
    Private Function FindFirstField(ByVal nodes As System.Windows.Forms.TreeNodeCollection) As cField
        For i As Integer = 0 To nodes.Count - 1
            Dim element As cSchemaElement = CType(nodes.Item(i).Tag, cSchemaElement)
            If Not element Is Nothing Then
                If Not element.FieldObject Is Nothing Then
                    Return element.FieldObject
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Searches the whole tree, depth first, for the node holding this exact cField instance, then
    ''' scrolls to it and selects it. Selecting fires AfterSelect, which updates the active object.
    ''' Returns False when no shown node holds the field.
    ''' </summary>
    Public Function FocusField(ByVal fld As cField) As Boolean
        Return FocusField(fld, tvw_Fields.Nodes)
    End Function

    ''' <summary>
    ''' Only leaf nodes are compared. A node with children is searched below but never matched
    ''' itself.
    ''' </summary>
    Private Function FocusField(ByVal fld As cField, ByVal parentCollection As System.Windows.Forms.TreeNodeCollection) As Boolean
        If Not parentCollection Is Nothing Then
            Dim searchnode As System.Windows.Forms.TreeNode
            For i As Integer = 0 To parentCollection.Count - 1
                searchnode = parentCollection.Item(i)
                ' The search stops at the first match, so if the same field appeared twice only
                ' the first node in tree order would be selected.
                If searchnode.Nodes.Count > 0 Then
                    If FocusField(fld, searchnode.Nodes) Then
                        Return True
                    End If
                Else
                    Dim element As cSchemaElement = CType(searchnode.Tag, cSchemaElement)

                    If Not element.FieldObject Is Nothing AndAlso element.FieldObject Is fld Then
                        searchnode.EnsureVisible()
                        tvw_Fields.SelectedNode = searchnode
                        Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function

#End Region

End Class
