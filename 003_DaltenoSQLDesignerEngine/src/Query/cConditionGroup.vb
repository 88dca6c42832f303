Imports Dalteno.SQLDesigner.Engine.Common

Namespace Query

    ''' <summary>
    ''' A node in the condition tree. The root has no parent and takes its name from its mode. Child
    ''' groups inherit the mode of the group that created them, and each entry in _conditions has
    ''' this group as Parent.
    ''' </summary>
    Public Class cConditionGroup
        Implements IConditionEngine, IEngineGroup, IEngineObject

        Private _myParent As cConditionGroup
        Private _conditions As cConditions
        Private _groupBehavior As GroupConjunctionTypes
        Private _groupName As String
        Private _query As cQuery
        Private _UIObject As IConditionGroup
        Private _mode As ConditionsModes

        ''' <summary>
        ''' Builds only this group's UI object, since there are no children yet.
        ''' </summary>
        Public Sub New(ByVal Query As cQuery, ByVal MyParent As cConditionGroup, ByVal mode As ConditionsModes)
            Init(Query, MyParent, mode)
            CreateUIObjects()
        End Sub

        ''' <summary>
        ''' Rebuilds a group and its whole subtree from a ConditionGroup element written by ToXML,
        ''' in document order.
        ''' </summary>
        Public Sub New(ByVal GroupXMLNode As Xml.XmlNode, ByVal Query As cQuery, ByVal MyParent As cConditionGroup, ByVal mode As ConditionsModes)
            Init(Query, MyParent, mode)

            ' ToXML always writes GroupName and Behavior together. Behavior holds the enum as an
            ' integer string, so "1" becomes the member with value 1. The UI does not exist yet,
            ' so nothing is pushed to a panel. A value different from the initial one marks the
            ' query as needing saving.
            If GroupXMLNode.Attributes.GetNamedItem("GroupName") IsNot Nothing Then
                GroupBehavior = CType(GroupXMLNode.Attributes.GetNamedItem("Behavior").Value, GroupConjunctionTypes)
            End If
            ' The group's own UI object must exist before children are added, because Add resizes
            ' and recolours the owner's panel.
            CreateUIObjects()
            For Each NextChild As Xml.XmlNode In GroupXMLNode.ChildNodes
                ' Element names match in any case. Text, whitespace, comments and unknown elements
                ' are skipped.
                Select Case NextChild.LocalName.ToLower
                    Case "conditiongroup"
                        ' Each nested group loads its own subtree and gets this group's mode.
                        Dim cg As New cConditionGroup(NextChild, _query, Me, mode)
                        _conditions.Add(cg)
                    Case "condition"
                        Dim cf As New cCondition(NextChild, _query, Me)
                        _conditions.Add(cf)
                    Case Else
                        Continue For
                End Select
            Next

        End Sub

        ' Used by the constructors
        Protected Sub Init(Query As cQuery, MyParent As cConditionGroup, mode As ConditionsModes)
            _query = Query
            _myParent = MyParent
            _mode = mode
            ' Only the root receives a name here. Child groups keep Nothing until the DisplayName
            ' setter assigns one.
            If MyParent Is Nothing Then
                If mode = ConditionsModes.Parameters Then
                    _groupName = "parameters"
                Else
                    _groupName = "baseGroup"
                End If
            End If
            _conditions = New cConditions(Me, mode)
        End Sub

        Private Sub CreateUIObjects()
            CreateUIObjects(False)
        End Sub

        Friend Sub CreateUIObjects(ByVal CreateChildren As Boolean)
            ' Only WHERE-clause and parameter groups get UI objects. In other modes _UIObject
            ' stays Nothing and HasGUI is False. With CreateChildren the subtree is built
            ' top-down, so each parent panel exists before its children's.
            If _query.HasCriteriaGUI AndAlso (Me.Mode = ConditionsModes.WhereClause OrElse Me.Mode = ConditionsModes.Parameters) Then
                ' Go create the control with the parent form/CriteriaFrame 
                ' (The CriteriaFrame will create the control with itself as the parent)
                _UIObject = _query.CriteriaGUI.CreateGroup(Me)
                If _myParent Is Nothing Then
                    ' A bit of a kludgy way to tell the root group not to be indented
                    CType(_UIObject, IUIGroup).Indent = False
                End If

                ' Create any children
                If CreateChildren Then
                    If _conditions.Count > 0 Then
                        For i As Int32 = 0 To _conditions.Count - 1
                            If TypeOf _conditions.Item(i) Is cCondition Then
                                CType(_conditions.Item(i), cCondition).CreateUIObjects()
                            Else
                                ' Passes CreateChildren on so the rebuild reaches every depth.
                                CType(_conditions.Item(i), cConditionGroup).CreateUIObjects(CreateChildren)
                            End If
                        Next
                    Else
                        ' Fix to allow empty groups to render a little tidier in the UI
                        CType(_UIObject, IUIGroup).DoResize()
                    End If

                End If

                ' Only the root recolours. RecolorGroups touches only its direct children and
                ' needs each direct child group to have a UI object already.
                If Parent Is Nothing Then
                    _conditions.RecolorGroups()
                End If
            End If
        End Sub

        Public Function ChildCondition(ByVal index As Integer) As IConditionEngine
            Return _conditions.Item(index)
        End Function

        Public Function ChildConditions() As cConditions
            Return _conditions
        End Function

        Public Function ChildCount() As Int32
            Return _conditions.Count
        End Function

        ''' <summary>
        ''' Returns a count of all child conditions that will contribute to the query
        ''' WHERE or HAVING clause (they have a field selected, they have an operator selected, they have an aggregation type selected and each of those things
        ''' are valid, with a value entered (or not-required)
        ''' This count is then used to affect the validity of a child group of conditions, so that you can't save a query if the WHERE clause evaluates to empty
        ''' </summary>
        ''' <remarks>This is one of the main rules that apply to all queries that checks a child condition group contains at least one valid condition 
        ''' (if it contains any conditions at all)</remarks>
        Public Function ValidChildCount() As Int32
            ' A nested group counts once if any descendant is valid, however many it holds. For
            ' example, a valid condition, an empty group and a group holding two valid conditions
            ' give 2.
            Dim ValidCount As Int32 = 0
            For Each ch As IConditionEngine In Me.ChildConditions
                If TypeOf ch Is cCondition Then
                    If CType(ch, cCondition).IsConditionValid Then ValidCount += 1
                ElseIf TypeOf ch Is cConditionGroup Then
                    If CType(ch, cConditionGroup).ValidChildCount > 0 Then ValidCount += 1
                End If
            Next
            Return ValidCount
        End Function

        ' Provides us more wholistic check to allow UserPrompt Choice throughout the conditions tree
        Public Function HasChildenWithUserPrompt() As Boolean
            ' Depth-first search that returns at the first user-prompt condition found anywhere
            ' below this group.
            For Each ch As IConditionEngine In Me.ChildConditions
                If TypeOf ch Is cCondition Then
                    If CType(ch, cCondition).ValueSourceType = ValueSourceTypes.UserPrompt Then Return True
                ElseIf TypeOf ch Is cConditionGroup Then
                    If CType(ch, cConditionGroup).HasChildenWithUserPrompt Then Return True
                End If
            Next
            Return False
        End Function

        Public Function ChildHeight() As Int32 Implements IEngineGroup.ChildHeight
            Dim _height As Int32
            ' Sums direct children only. Children without a UI object add 0.
            For i As Int32 = 0 To _conditions.Count - 1
                If CType(_conditions.Item(i), IEngineObject).UIObject IsNot Nothing Then _height += CType(_conditions.Item(i), IEngineObject).UIObject.Height
            Next
            Return _height
        End Function

        ''' <summary>
        ''' InsertBeforeCondition must be a direct child of this group, or Add throws
        ''' ArgumentException. Nothing appends at the end.
        ''' </summary>
        Public Function NewCondition(ByVal InsertBeforeCondition As Common.IConditionEngine) As cCondition
            Dim NewCond As New cCondition(_query, Me) ' We pass ourselves so that the condition knows its container group
            _conditions.Add(NewCond, InsertBeforeCondition)
            Return NewCond
        End Function

        Public Function NewCondition() As cCondition
            Dim NewCond As New cCondition(_query, Me)
            _conditions.Add(NewCond)
            Return NewCond
        End Function

        Public Sub AddCondition(ByVal ConditionToAdd As cCondition)
            ' Add ignores an object already in the group, but NeedsSaving is set either way.
            _conditions.Add(ConditionToAdd)
            _query.NeedsSaving = True
        End Sub

        ' This is used in cQuery when loading criteria from XML data file (to add the newly made groups to their parent group)
        Public Sub AddCondition(ByVal ConditionGroupToAdd As cConditionGroup)
            _conditions.Add(ConditionGroupToAdd)
        End Sub

        Public Sub InsertCondition(ByVal ConditionToInsert As cCondition, ByVal InsertBeforeCondition As IConditionEngine)
            _conditions.Add(ConditionToInsert, InsertBeforeCondition)
        End Sub

        Public Sub DeleteCondition(ByVal ConditionToDelete As IConditionEngine)
            ' Closes only the child's own UI object. A child group's descendants are not visited;
            ' ClearChildren does that when needed.
            If _query.HasCriteriaGUI Then
                If TypeOf ConditionToDelete Is cCondition Then
                    If CType(ConditionToDelete, cCondition).UIObject IsNot Nothing Then
                        CType(ConditionToDelete, cCondition).UIObject.Close()
                    End If
                Else
                    If CType(ConditionToDelete, cConditionGroup).UIObject IsNot Nothing Then
                        CType(ConditionToDelete, cConditionGroup).UIObject.Close()
                    End If
                End If

            End If
            _conditions.Remove(ConditionToDelete)
            _query.NeedsSaving = True
        End Sub

        ''' <summary>
        ''' A condition is wrapped in a new group at its current position. For a group, a new empty
        ''' condition is appended to it instead.
        ''' </summary>
        Public Sub GroupifyAndAdd(ByVal ConditionToGroupify As IConditionEngine)
            ' If we pass in a condition (not a group) we need to GroupIfy it (puts it in a group)
            If TypeOf ConditionToGroupify Is cCondition Then
                Dim NewGroup As IConditionEngine = New cConditionGroup(_query, Me, _mode) ' Create a new group, in this group
                ' The group must be inserted while the condition is still in the list, because
                ' InsertBefore is found by index. Removing the condition first would make Add
                ' throw.
                _conditions.Add(NewGroup, ConditionToGroupify) ' Add the group before the condition we are adopting
                DeleteCondition(ConditionToGroupify) ' remove from here, then re-add it inside the group to be adopted
                ' Bypasses AddCondition. Add still sets the condition's Parent to the new group
                ' and, with a WHERE-clause GUI, attaches it there.
                CType(NewGroup, cConditionGroup)._conditions.Add(ConditionToGroupify) ' add the condition to the new group
            Else
                ' add a new condition onto the group
                CType(ConditionToGroupify, cConditionGroup).AddCondition(New cCondition(_query, Me))
            End If
        End Sub

        ''' <summary>
        ''' This allows us to wipe out the selection of conditions here (used in the query designer when a new query is loaded to clear existing
        ''' </summary>
        Public Sub ClearChildren()
            ' Runs backwards because DeleteCondition shifts later indexes down. Nested groups are
            ' emptied first so their descendants' UI objects are closed too.
            For i As Int32 = ChildCount() - 1 To 0 Step -1
                If TypeOf ChildCondition(i) Is cConditionGroup Then
                    CType(ChildCondition(i), cConditionGroup).ClearChildren()
                End If
                DeleteCondition(ChildCondition(i))
            Next
        End Sub

        Public Sub Remove()
            Remove(False)
        End Sub

        ''' <param name="MoveChilrenToParent"></param>
        ''' <remarks>Moving the children to parent is used by DegroupRemove in the UI</remarks>
        Public Sub Remove(ByVal MoveChilrenToParent As Boolean)
            ' If we removing the top parent (the base parameters group or the WHERE clause group, then we need to clear all children
            '       and just dispose of the top group's UI object provided we can find one 
            If Me.Parent Is Nothing Then
                ' The root is never detached. It is only emptied and its panel closed.
                ClearChildren()
                If Me.UIObject IsNot Nothing Then Me.UIObject.Close()
            Else
                ' Otherwise, we operate normally on the non-base groups
                If MoveChilrenToParent Then
                    ' Move the children of the condition group to the parent of the condition group before deleting group
                    Dim ch(ChildConditions.Count - 1) As Common.IConditionEngine
                    Dim i As Int32
                    ' Children are copied out first because DeleteCondition changes the
                    ' collection, which would break this enumeration. An empty group gives a
                    ' zero-length array, so the loop below does nothing.
                    For Each child As Common.IConditionEngine In ChildConditions()
                        ch(i) = child : i += 1
                    Next
                    For i = 0 To UBound(ch)
                        DeleteCondition(ch(i))
                        If TypeOf ch(i) Is cCondition Then
                            ' Moved children go to the end of the parent, not to where this group
                            ' sat, and keep their relative order.
                            Parent.AddCondition(CType(ch(i), cCondition))
                        ElseIf TypeOf ch(i) Is cConditionGroup Then
                            Parent.AddCondition(CType(ch(i), cConditionGroup))
                        End If
                    Next
                    Parent.DeleteCondition(Me)
                Else
                    ' Undergroup - kill the lot
                    Parent.DeleteCondition(Me)
                End If
            End If
        End Sub

        Public Sub ClearUI()
            If _query Is Nothing OrElse _query.CriteriaGUI Is Nothing Then
                Exit Sub
            End If
            ' Redraw is switched off only if it was on, and restored only if it was on at entry
            ' and is off now. Nested calls therefore leave restoring to the outermost one.
            Dim cr As Boolean = _query.CriteriaGUI.Redraw
            Try
                If cr Then _query.CriteriaGUI.Redraw = False
                For i As Int32 = ChildCount() - 1 To 0 Step -1
                    If TypeOf ChildCondition(i) Is cConditionGroup Then
                        ' Only child groups are recursed into. Condition panels are not closed by
                        ' this method.
                        CType(ChildCondition(i), cConditionGroup).ClearUI()
                    End If
                Next
                If Me.UIObject IsNot Nothing Then Me.UIObject.Close()
            Finally
                If cr AndAlso cr <> _query.CriteriaGUI.Redraw Then
                    _query.CriteriaGUI.Redraw = True
                End If
            End Try
        End Sub

        Public ReadOnly Property UIObject() As IUIObject Implements IEngineObject.UIObject
            Get
                Return _UIObject
            End Get
        End Property

        Public ReadOnly Property HasGUI As Boolean
            Get
                Return _UIObject IsNot Nothing
            End Get
        End Property

        Public Property Parent() As cConditionGroup Implements IConditionEngine.Parent
            Get
                Return _myParent
            End Get
            Set(ByVal Value As cConditionGroup)
                _myParent = Value
            End Set
        End Property

        Public Property GroupBehavior() As GroupConjunctionTypes
            Get
                Return _groupBehavior
            End Get
            Set(ByVal value As GroupConjunctionTypes)
                ' Setting the same value does nothing and does not mark the query as needing
                ' saving.
                If _groupBehavior = value Then Return
                _groupBehavior = value
                _query.NeedsSaving = True
                If HasGUI Then CType(UIObject, IConditionGroup).GroupBehavior = value
            End Set
        End Property

        Public Property DisplayName() As String Implements IEngineObject.DisplayName
            Get
                ' The getter derives a conjunction word from GroupBehavior and never reads
                ' _groupName. The setter stores _groupName, which ToXML writes as GroupName.
                ' Parameter groups show no word and ignore the setter. A behaviour outside the
                ' four members returns Nothing.
                If Mode = ConditionsModes.Parameters Then Return ""
                Select Case GroupBehavior
                    Case GroupConjunctionTypes.AllConjunction
                        Return "and"
                    Case GroupConjunctionTypes.AnyConjunction
                        Return "or"
                    Case GroupConjunctionTypes.NotAllConjunction
                        Return "and not"
                    Case GroupConjunctionTypes.NotAnyConjunction
                        Return "or not"
                End Select
                Return Nothing
            End Get
            Set(value As String)
                If Mode = ConditionsModes.Parameters Then Exit Property
                If _groupName <> value Then
                    _groupName = value
                    _query.NeedsSaving = True
                End If
            End Set
        End Property

        Public ReadOnly Property Query As cQuery
            Get
                Return _query
            End Get
        End Property

        Public ReadOnly Property Mode As ConditionsModes
            Get
                Return _mode
            End Get
        End Property

        Public Sub ToXML(ByVal xmlwriter As Xml.XmlWriter) Implements IConditionEngine.ToXML
            With xmlwriter 'Position the cursor to write

                ' The loader matches elements named conditiongroup or condition in any case and
                ' skips anything else.
                .WriteStartElement("ConditionGroup")

                .WriteAttributeString("GroupName", _groupName)
                ' Written as the integer value so the loader can convert it back with CType.
                .WriteAttributeString("Behavior", CInt(Me.GroupBehavior).ToString)

                ' Save conditions
                For Each cg As Common.IConditionEngine In _conditions
                    ' Children are written in list order, which becomes their order on load.
                    cg.ToXML(xmlwriter)
                Next

                .WriteEndElement() 'End of an object

            End With
        End Sub

        Public ReadOnly Property ParentUI As IUIGroup Implements IEngineGroup.ParentUI
            Get
                ' Nothing for the root and for a parent without a UI object.
                If Parent IsNot Nothing AndAlso Parent.UIObject IsNot Nothing Then
                    Return Parent.UIObject
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' There are two rules affecing whether the aggregate can be considered
        ''' 1) If the group or anyone of its parents is of type OR or NOT ANY, then it means that the group does not evaluate until all of those conditions are met
        '''     example:  (A AND B) OR C - if C is an aggregated condition, then it CANNOT be considered a HAVING condition, and must be seen to be a WHERE, becauase as A and B are WHERE OK (non-aggregates), then you cant latter join this with a condition of type HAVING. They can never be evaluated together
        ''' 2) if the condition group has any children of a different type to the condition that is being groupified, then it cant be added there
        '''     example A AND (B OR (C AND E)) - if either A or E are made to be aggregates, then they cannot be groupified and move into the WHERE or HAVING brackets of the current execution. They have to remain where they are
        ''' </summary>
        Public Function IsGroupOKForConditionType(ByVal ExcludeCondition As cCondition, ByVal AggregateCondition As Boolean) As ConditionAggregationValidationResults
            ' First check the parents of the group and see if any are ORS that would make this condition not OK
            If Not NoParentIsORTypeWithOtherConditionType(AggregateCondition) Then Return ConditionAggregationValidationResults.FailedParentCheck
            ' Once the ancestor check passes, AND and NOT ALL groups accept mixed types. Only OR
            ' and NOT ANY groups also need every sibling to match.
            If GroupBehavior = GroupConjunctionTypes.AllConjunction Or GroupBehavior = GroupConjunctionTypes.NotAllConjunction Then Return ConditionAggregationValidationResults.PassedAllChecks
            If Not GroupOnlyContainsSameType(ExcludeCondition, AggregateCondition, True) Then Return ConditionAggregationValidationResults.FailedSiblingTypeCheck
            Return ConditionAggregationValidationResults.PassedAllChecks
        End Function

        ''' <summary>
        ''' AggregationType None marks a plain condition; any other value marks an aggregate.
        ''' ExcludeCondition is skipped so the condition being changed is not tested against its own
        ''' old type. With CheckChildGroups False nested groups are ignored; with True the whole
        ''' subtree is checked.
        ''' </summary>
        Public Function GroupOnlyContainsSameType(ByVal ExcludeCondition As cCondition, ByVal AggregateCondition As Boolean, ByVal CheckChildGroups As Boolean) As Boolean
            ' Now check the children of the group - if any are not of the right type, then return false
            For i As Int32 = 0 To ChildCount() - 1
                If TypeOf ChildCondition(i) Is cCondition Then
                    If AggregateCondition Then
                        If CType(ChildCondition(i), cCondition).AggregationType = AggregateFunctions.None Then
                            ' We want to aggregate this condition, so as the current condition we want to associate with this criteria group
                            '   is not an aggregate, if we find an aggregate in the existing group we cannot then add the condition to the group
                            If ChildCondition(i) IsNot ExcludeCondition Then Return False
                        End If
                    Else
                        If CType(ChildCondition(i), cCondition).AggregationType <> AggregateFunctions.None Then
                            ' We want to not aggregate this condition, so as the current condition we want to associate with this criteria group
                            '   is an aggregate, if we find an non-aggregate in the existing group we cannot then add the condition to the group
                            If ChildCondition(i) IsNot ExcludeCondition Then Return False
                        End If
                    End If
                Else
                    ' The recursive call always passes True.
                    If CheckChildGroups AndAlso Not CType(ChildCondition(i), cConditionGroup).GroupOnlyContainsSameType(ExcludeCondition, AggregateCondition, True) Then
                        Return False
                    End If
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Walks up to the root. At each ancestor that is OR or NOT ANY, it checks only the direct
        ''' conditions of the group just below that ancestor on this path, with none excluded.
        ''' </summary>
        Private Function NoParentIsORTypeWithOtherConditionType(ByVal AggregateCondition As Boolean) As Boolean
            If Parent Is Nothing Then Return True
            If Parent.GroupBehavior = GroupConjunctionTypes.AnyConjunction Or Parent.GroupBehavior = GroupConjunctionTypes.NotAnyConjunction Then
                ' The parent is of type OR or NOT ANY, so all conditions in the parent group must be the same type
                If Not GroupOnlyContainsSameType(Nothing, AggregateCondition, False) Then Return False
            End If
            Return Parent.NoParentIsORTypeWithOtherConditionType(AggregateCondition)
        End Function

        Public Enum ConditionAggregationValidationResults
            PassedAllChecks = 0
            FailedParentCheck = 1
            FailedSiblingTypeCheck = 2
        End Enum

    End Class

End Namespace
