Imports Dalteno.SQLDesigner.Engine.Common

Namespace Query

    ''' <summary>
    ''' Ordered children of one group. Each add and remove also updates NeedsSaving, the child's
    ''' Parent and the owner's panel.
    ''' </summary>
    Public Class cConditions
        Inherits System.Collections.CollectionBase

        Private _owner As cConditionGroup
        Private _mode As ConditionsModes

        Public Sub New(ByVal owner As cConditionGroup, ByVal mode As ConditionsModes)
            _owner = owner
            _mode = mode
        End Sub

        Public Sub Add(ByVal ConditionEngine As IConditionEngine)
            ' An object already in the list is ignored silently. The two-argument overload has no
            ' such check.
            If Not Contains(ConditionEngine) Then Add(ConditionEngine, Nothing)
        End Sub

        Public Sub Add(ByVal ConditionEngine As IConditionEngine, ByVal InsertBefore As IConditionEngine)
            ' InsertBefore must already be in this list. Otherwise ArgumentException is thrown and
            ' nothing changes.
            If InsertBefore IsNot Nothing Then
                Dim i As Int32 = List.IndexOf(InsertBefore)
                If i >= 0 Then
                    _owner.Query.NeedsSaving = True
                    List.Insert(i, ConditionEngine)
                    ' Panels are attached only in WHERE-clause mode. Parameter children are not
                    ' passed to AddToGroup here.
                    If _owner.Query.HasCriteriaGUI And _mode = ConditionsModes.WhereClause Then
                        ' The object knows how to add its UI object and the UI object to its parent
                        _owner.Query.CriteriaGUI.AddToGroup(ConditionEngine, _owner, InsertBefore)
                    End If
                    ConditionEngine.Parent = _owner
                Else
                    Throw New System.ArgumentException("The object specified to 'InsertBefore' was not found in the collection. The supplied IConditionEngine object was not added.")
                End If
            Else
                List.Add(ConditionEngine)
                _owner.Query.NeedsSaving = True
                If _owner.Query.HasCriteriaGUI AndAlso _mode = ConditionsModes.WhereClause Then
                    ' The Condition object has the engine that can create the UI object for the condition
                    _owner.Query.CriteriaGUI.AddToGroup(ConditionEngine, _owner)
                End If
                ConditionEngine.Parent = _owner
            End If
            If _owner.HasGUI AndAlso _mode = ConditionsModes.WhereClause Then
                ' Only for WHERE clause conditions, so the resize is not run on the parameters (triggered when new condition added)
                CType(_owner.UIObject, IUIGroup).DoResize()
                RecolorGroups()
            End If
        End Sub

        ' This handles in-place group redrawing to amend the colouring without having to redraw the whole control. Good on screen refresh and XSD character
        Public Sub RecolorGroups()
            ' Needs the owner's UI object. Child groups alternate between the two indexes the
            ' owner does not use, so an owner of 2 gives groups 1, 3, 1, 3. An unset owner (0)
            ' becomes ColorIndex.One first. An index above 3 leaves both entries 0.
            Dim cols(1) As Int32

            Select Case CInt(_owner.UIObject.BackColorIndex)
                Case 0
                    _owner.UIObject.BackColorIndex = ColorIndex.One
                    cols(0) = 2 : cols(1) = 3
                Case 1
                    cols(0) = 2 : cols(1) = 3
                Case 2
                    cols(0) = 1 : cols(1) = 3
                Case 3
                    cols(0) = 1 : cols(1) = 2
            End Select

            ' Do a sheer recolour (don't mind if the groups are black parents or black children - no big deal for now this will do - even though it could be
            '   enhanced to make all parent groups black for better effect
            ' Modified 14/03/2016 - to handle null references caused by XOR calcs returning true on null calcs
            Dim cX As Boolean
            For i As Int32 = 0 To Count - 1
                If TypeOf Item(i) Is cConditionGroup Then
                    ' CInt(True) is -1, so the index flips 0, 1, 0, 1. Each direct child group
                    ' must have a UI object here. Deeper groups keep their colours.
                    CType(Item(i), IEngineObject).UIObject.BackColorIndex = CType(cols(CInt(cX) * -1), ColorIndex)
                    cX = Not cX
                Else
                    If CType(Item(i), IEngineObject).UIObject IsNot Nothing Then
                        CType(Item(i), IEngineObject).UIObject.BackColorIndex = _owner.UIObject.BackColorIndex
                    End If
                End If
            Next
        End Sub

        Public Sub Remove(ByVal ConditionEngine As Common.IConditionEngine)
            ' CollectionBase throws ArgumentException for an item not in the list, before
            ' NeedsSaving is set.
            List.Remove(ConditionEngine)
            _owner.Query.NeedsSaving = True
            ' Unlike Add, this also resizes and recolours in parameters mode.
            If _owner.UIObject IsNot Nothing AndAlso _owner.Query.HasCriteriaGUI AndAlso (_mode = ConditionsModes.WhereClause OrElse _mode = ConditionsModes.Parameters) Then
                ' Want to limit the resizing to WHERE clause conditions only
                CType(_owner.UIObject, IUIGroup).DoResize()
                RecolorGroups()
            End If
        End Sub

        Public Function Item(Index As Int32) As IConditionEngine
            If List.Item(Index) IsNot Nothing Then
                Return CType(List.Item(Index), Common.IConditionEngine)
            Else
                Throw New System.ArgumentOutOfRangeException("Index", String.Format("Item {0} was requested and the collection contains only {1} items.", Index, Me.Count))
            End If
        End Function

        Public Function Contains(ByVal Condition As IConditionEngine) As Boolean
            Return List.Contains(Condition)
        End Function


    End Class

End Namespace
