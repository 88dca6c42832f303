' Models the columns of a query's result set. Each cReturnField binds a schema field to an
' optional alias, an aggregate function, a sort direction and a sort position, and renders itself
' to SQL, XML and a UI row. cReturnFields owns the ordered list of these columns plus a separate
' sort-order collection, and it keeps both in step when columns are added, moved or removed.
' Nearly every setter marks the owning query as needing saving. Changes to aggregation push the
' query's result grouping toward GroupBy or back to AllRows.
Imports System.Xml
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.Engine.Common

Namespace Query

    ''' <summary>
    ''' One result column. Its position is its index in the parent list, and its sort position is
    ''' its index in the parent's SortOrderCollection, so neither is stored on the object itself.
    ''' </summary>
    Public Class cReturnField
        Implements IEngineObject

#Region " Member Declarations & Constructors"

        ''' <summary>
        ''' Owning query, used for schema lookups, GUI access, grouping rules and the NeedsSaving
        ''' flag.
        ''' </summary>
        Private _query As cQuery
        Private _field As cField
        ''' <summary>
        ''' Explicit alias only. An empty value means the AliasName getter derives a name from the
        ''' field.
        ''' </summary>
        Private _aliasName As String
        Private _returnSortDirection As sortDirections
        Private _aggregationType As AggregateFunctions
        Private _UIObject As ISelectObject
        ''' <summary>
        ''' Parent collection, whose list and sort collection hold this column's order and sort
        ''' positions.
        ''' </summary>
        Private _parent As cReturnFields

        ''' <summary>
        ''' Does not add the new column to Parent. The caller does that, for example through
        ''' cReturnFields.Add.
        ''' </summary>
        Public Sub New(ByVal Query As cQuery, ByVal Parent As cReturnFields)
            Me._query = Query
            Me._parent = Parent
            CreateUIObjects()

        End Sub

        ''' <summary>
        ''' Child elements are applied in document order, so FieldName must come before AliasName,
        ''' because the AliasName setter ignores values while no field is set. ToXML writes the
        ''' elements in that order.
        ''' </summary>
        Public Sub New(ByVal XMLN As XmlNode, ByVal Query As cQuery, ByRef Parent As cReturnFields)
            'The order of processing is important as it ensures certain default values when the alias is changed.
            Me._query = Query
            Me._parent = Parent
            ' Unknown elements are ignored, and missing ones leave the defaults.
            For Each xchild As XmlNode In XMLN.ChildNodes
                Select Case LCase(xchild.LocalName)
                    Case "fieldname"
                        Me._field = _query.Schema.FindFieldByName(xchild.InnerText)
                    Case "returnsetorder"
                        ' The column starts outside the parent list (IndexOf is -1), so any stored
                        ' order differs and SetFieldOrder inserts the column into the list here.
                        ReturnSetOrder = CInt(xchild.InnerText)
                    Case "returnsetsortorder"
                        ' A stored value of -1 matches the current IndexOf of -1, so unsorted
                        ' columns are not added to the sort collection.
                        ReturnSetSortOrder = CInt(xchild.InnerText)
                    Case "returnsortdirection"
                        ' The direction and aggregation are written to the fields directly, which
                        ' bypasses the setters' grouping changes, alias reset and UI refresh
                        ' during loading. They are expected as the numeric text that ToXML writes.
                        _returnSortDirection = CType(xchild.InnerText, sortDirections)
                    Case "aggregationtype"
                        _aggregationType = CType(xchild.InnerText, AggregateFunctions)
                    Case "aliasname"
                        Me.AliasName = xchild.InnerText
                End Select
            Next

            CreateUIObjects()

        End Sub

        ''' <summary>
        ''' Creates the UI row only when the query has a result-set GUI. Otherwise HasGUI stays
        ''' False and the UI refreshes elsewhere are skipped.
        ''' </summary>
        Public Sub CreateUIObjects()
            If _query.HasReturnSetGUI Then
                Me._UIObject = CType(_query.ReturnSetGUI.CreateRow(Me), ISelectObject)
            End If

        End Sub

#End Region

#Region " Class Properties"

        Public Property Field() As cField
            Get
                Return _field
            End Get
            Set(ByVal Value As cField)
                ' Assigning the same field does nothing. A new field resets the aggregate function
                ' and any explicit alias, because both were chosen for the old field.
                If Not _field Is Value Then
                    Dim oldfield As cField = _field
                    _field = Value
                    _query.NeedsSaving = True
                    ' _field is already replaced, so the AggregationType setter's alias reset and
                    ' grouping checks run against the new field.
                    AggregationType = AggregateFunctions.None
                    AliasName = Nothing
                    If Not Value Is Nothing AndAlso Not Me.Parent Is Nothing Then
                        ' Selecting a field that is itself an aggregate forces GroupBy. Replacing
                        ' an aggregate field with a non-aggregate one asks the query to work out
                        ' the grouping again.
                        If Me.Parent.Query.ResultGrouping <> ResultGroupingTypes.GroupBy AndAlso Value.ReturnsAggregate Then
                            'If we are adding an aggregate column to a previously non-aggregation query, then change result grouping to GroupBy.
                            Me.Parent.Query.ResultGrouping = ResultGroupingTypes.GroupBy
                        ElseIf Not oldfield Is Nothing AndAlso oldfield.ReturnsAggregate Then
                            'If we are replacing the field with a non-aggregate once was an aggregate change, reevaluate the grouping.
                            'Note: We have avoided the reevaluation if the resultgrouping was changed to GroupBy. Therefore, only reevaluate
                            'in situations that don't match changing resultgrouping.
                            Me.Parent.Query.ReevaluateGrouping()
                        End If
                    End If
                    If HasGUI Then _UIObject.FieldName = Me.DisplayName
                End If
            End Set
        End Property

        Public Property FieldName() As String
            Get
                ' Returns the schema field's full name.
                Return _field.FullFieldName
            End Get
            Set(ByVal Value As String)
                ' The schema is searched only when the name actually differs, which avoids
                ' resetting the alias and aggregation on a no-op assignment.
                If _field Is Nothing OrElse Value <> _field.FullFieldName Then
                    Field = _query.Schema.FindFieldByName(Value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' The alias comes from the explicit alias, then the field's undelimited alias, then a
        ''' placeholder. Unless the query prevents auto-renaming, an aggregate prefix is added and
        ''' the result is passed through DBDelim. For example, a field aliased Price with fnSum
        ''' gives DBDelim("Sum_Of_Price").
        ''' </summary>
        Public Property AliasName() As String
            Get
                Dim base As String
                If Len(_aliasName) > 0 Then
                    base = _aliasName
                ElseIf Not _field Is Nothing Then
                    base = _field.AliasNameWithoutDelimiters
                Else
                    'Not selected.
                    Return "Field_Not_Selected"
                End If
                ' With auto-rename prevented, the name is returned bare, without the prefix and
                ' without DBDelim.
                If _query.PreventAutoRenameOnAggregate Then
                    Return base
                Else
                    Dim prefix As String
                    Select Case Me.AggregationType
                        Case AggregateFunctions.fnCount
                            prefix = "Count_Of_"
                        Case AggregateFunctions.fnCountDistinct
                            prefix = "Count_Of_Unique_"
                        Case AggregateFunctions.fnMax
                            prefix = "Max_Of_"
                        Case AggregateFunctions.fnMin
                            prefix = "Min_Of_"
                        Case AggregateFunctions.fnSum
                            prefix = "Sum_Of_"
                        Case AggregateFunctions.fnAvg
                            prefix = "Avg_Of_"
                        Case Else
                            prefix = ""
                    End Select

                    Return DBDelim(prefix & base, False, False)
                End If

            End Get
            Set(ByVal Value As String)
                ' With no field selected, the assignment is silently ignored and NeedsSaving is
                ' not set.
                If Not _field Is Nothing Then
                    ' An empty alias, or one equal to the field's own alias, clears the stored
                    ' alias so the getter falls back to the derived name.
                    If Len(Value) = 0 OrElse _field.AliasName = Value Then
                        _aliasName = String.Empty
                    Else
                        'Test to make sure that there are no duplicates.
                        Dim rf As cReturnField
                        For Each rf In _parent
                            If Not rf Is Me Then
                                ' The check compares trimmed, case-insensitive text against the
                                ' other columns' computed aliases, so aggregate prefixes count. On
                                ' a clash it throws, and the stored alias is left unchanged.
                                If LCase(Trim(rf.AliasName)) = LCase(Trim(Value)) Then
                                    Throw New ArgumentException(String.Format("The Return Field's Alias name cannot be changed to {0} as that name is already used for a return field in this table.", Value))
                                End If
                            End If
                        Next
                        _aliasName = Value
                    End If
                    _query.NeedsSaving = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' Changing the aggregate function resets the alias, adjusts query grouping and refreshes
        ''' the row label.
        ''' </summary>
        Public Property AggregationType() As AggregateFunctions
            Get
                Return _aggregationType
            End Get
            Set(ByVal Value As AggregateFunctions)
                If _aggregationType <> Value Then
                    _aggregationType = Value
                    AliasName = Nothing 'Reevaluate alias based on new aggregate function.
                    If Value <> AggregateFunctions.None Then
                        ' Any aggregate function forces GroupBy. Setting None reverts GroupBy to
                        ' AllRows only when no other column in the return set still aggregates.
                        _query.ResultGrouping = ResultGroupingTypes.GroupBy
                    ElseIf Not _query.ReturnSetHasAggregation Then
                        'We have removed the aggregate condition from the last aggregate function in the return criteria.
                        If _query.ResultGrouping = ResultGroupingTypes.GroupBy Then
                            _query.ResultGrouping = ResultGroupingTypes.AllRows
                        End If
                    End If
                    If Not _UIObject Is Nothing Then _UIObject.FieldName = Me.DisplayName
                    _query.NeedsSaving = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' The position is the column's index in the parent list, or -1 when the column is not in
        ''' the list.
        ''' </summary>
        Public Property ReturnSetOrder() As Integer
            Get
                Return _parent.IndexOf(Me)
            End Get
            Set(ByVal Value As Integer)
                If _parent.IndexOf(Me) <> Value Then
                    _parent.SetFieldOrder(Value, Me)
                    _query.NeedsSaving = True
                End If
            End Set

        End Property

        ''' <summary>
        ''' The position is the index in the parent's sort collection, where -1 means the column is
        ''' not sorted. That collection can hold DBNull placeholders for empty slots.
        ''' </summary>
        Public Property ReturnSetSortOrder() As Integer
            Get
                Return _parent.SortOrderCollection.IndexOf(Me)
            End Get
            Set(ByVal Value As Integer)
                If _parent.SortOrderCollection.IndexOf(Me) <> Value Then
                    ' The column is removed first, so the range test below uses the count without
                    ' it. A negative value therefore just leaves the column unsorted.
                    If _parent.SortOrderCollection.Contains(Me) Then _parent.SortOrderCollection.Remove(Me)
                    ' A value past the end appends the column. For example, Value 5 with two other
                    ' entries puts it at index 2, not 5.
                    If Value > _parent.SortOrderCollection.Count - 1 Then
                        _parent.SortOrderCollection.Add(Me)
                    ElseIf Value >= 0 Then
                        'Slot is empty.
                        If _parent.SortOrderCollection.Item(Value) Is DBNull.Value Then
                            _parent.SortOrderCollection.Item(Value) = Me
                            'Slot is full (or partially filled.
                        Else
                            ' An occupied slot gets an insert, which shifts the later entries down
                            ' one position.
                            _parent.SortOrderCollection.Insert(Value, Me)
                        End If
                    End If
                    Dim x As Integer
                    ' Removal and insertion can move other columns' sort positions, so the sort
                    ' display of every sorted column is refreshed, not just this one.
                    For x = 0 To Parent.SortOrderCollection.Count - 1
                        If TypeOf Parent.SortOrderCollection.Item(x) Is cReturnField Then
                            Dim rf As cReturnField = CType(Parent.SortOrderCollection.Item(x), cReturnField)
                            If rf.HasGUI Then rf._UIObject.RefreshSort()
                        End If
                    Next
                    _query.NeedsSaving = True
                End If

            End Set
        End Property

        Public Property ReturnSortDirection() As sortDirections
            Get
                Return _returnSortDirection
            End Get
            Set(ByVal Value As sortDirections)
                If _returnSortDirection <> Value Then
                    ' Setting the direction to None also drops the column from the sort
                    ' collection, so it no longer holds a sort position.
                    If Value = sortDirections.None Then
                        ReturnSetSortOrder = -1
                    End If
                    _returnSortDirection = Value
                    If HasGUI Then _UIObject.RefreshSort()
                    _query.NeedsSaving = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' Writes one ReturnField element. Enums are written as integers and positions as current
        ''' list indexes, which the XML constructor reads back.
        ''' </summary>
        Public Sub ToXML(ByVal xmlwriter As XmlWriter)

            With xmlwriter
                .WriteStartElement("ReturnField")
                ' Fields of non-persistent tables that have a category are written as
                ' category|full name.
                If Not Me.Field Is Nothing AndAlso Me.Field.Table.NonPersistentTable AndAlso Me.Field.Table.NonPersistentTableCategory.Length > 0 Then
                    .WriteElementString("FieldName", Me.Field.Table.NonPersistentTableCategory & "|" & Me.FieldName)
                Else
                    .WriteElementString("FieldName", Me.FieldName)
                End If
                .WriteElementString("AggregationType", CInt(Me.AggregationType).ToString)
                .WriteElementString("ReturnSetOrder", ReturnSetOrder.ToString)
                .WriteElementString("ReturnSetSortOrder", ReturnSetSortOrder.ToString)
                .WriteElementString("ReturnSortDirection", CInt(Me.ReturnSortDirection).ToString)
                ' Only an explicit alias is saved, so derived aliases are rebuilt on load.
                If Len(_aliasName) > 0 Then .WriteElementString("AliasName", _aliasName)
                .WriteEndElement()
            End With

        End Sub

        ''' <summary>
        ''' Returns an empty string when no field or table is set. Otherwise it returns the column
        ''' expression, with an alias appended when needed.
        ''' </summary>
        Public Function ToSQL() As String
            If Not Field Is Nothing AndAlso Not Field.Table Is Nothing Then
                ToSQL = AggregatedFieldName()
                ' For example, fnSum on Amount gives Sum(<full name>) followed by an optional AS
                ' and the Sum_Of_Amount alias. A plain column whose field name equals its alias
                ' gets no alias at all.
                If Field.FieldName <> AliasName OrElse ReturnsAggregate() OrElse Field.FieldType = fieldTypes.ExpressionField Then
                    'If the aggregate function is being applied (so the returnsaggregate is true), we always add the alias
                    'even if it is the same as the field name to ensure a column name.
                    If cSchema.DatabaseUsesASInColumnAlias Then ToSQL &= " AS"
                    ToSQL &= " " & AliasName
                End If
            Else
                'Only return nothing if the return field hasn't been properly selected.
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Wraps the field's full name (FullFieldName(True)) in the SQL aggregate for the current
        ''' function. It expects Field to be set.
        ''' </summary>
        Public Function AggregatedFieldName() As String
            Select Case AggregationType
                Case AggregateFunctions.None
                    AggregatedFieldName = Field.FullFieldName(True)
                Case AggregateFunctions.fnCount
                    AggregatedFieldName = "Count(" & Field.FullFieldName(True) & ")"
                Case AggregateFunctions.fnCountDistinct
                    AggregatedFieldName = "Count(DISTINCT " & Field.FullFieldName(True) & ")"
                Case AggregateFunctions.fnMax
                    AggregatedFieldName = "Max(" & Field.FullFieldName(True) & ")"
                Case AggregateFunctions.fnMin
                    AggregatedFieldName = "Min(" & Field.FullFieldName(True) & ")"
                Case AggregateFunctions.fnSum
                    AggregatedFieldName = "Sum(" & Field.FullFieldName(True) & ")"
                Case AggregateFunctions.fnAvg
                    AggregatedFieldName = "Avg(" & Field.FullFieldName(True) & ")"
                Case Else
                    Return Field.FullFieldName(True)
            End Select
        End Function


#End Region

        ''' <summary>
        ''' Scans only the columns before this one in the parent list and returns True at the first
        ''' clash. The first column, and any column without a field, always returns False.
        ''' </summary>
        Public Function DuplicateFieldName() As Boolean
            'Checks whether a higher sequence number has the same field name and alias 
            'determing if there is a duplicate coulumn name on insert.
            If _parent.IndexOf(Me) > 0 AndAlso Not Me.Field Is Nothing Then
                Dim x As Integer
                For x = _parent.IndexOf(Me) - 1 To 0 Step -1
                    ' Earlier columns with no field or no table produce no output column, so they
                    ' are skipped.
                    If Not _parent.Item(x).Field Is Nothing AndAlso Not _parent.Item(x).Field.Table Is Nothing Then
                        'We only compare columns that return a value.
                        If (Me.Field.FieldName = Me.AliasName AndAlso Not Me.ReturnsAggregate) AndAlso Me.Field.FieldType <> fieldTypes.ExpressionField Then
                            'Field has no name - so compare fullfieldnames
                            If _parent.Item(x).Field.FullFieldName.ToLower = Me.Field.FullFieldName.ToLower Then Return True
                        ElseIf _parent.Item(x).AliasName.ToLower = Me.AliasName.ToLower Then
                            Return True
                        End If
                    End If
                Next
            End If
            Return False
        End Function

        Public ReadOnly Property Parent() As cReturnFields
            Get
                Return _parent
            End Get
        End Property

        ''' <summary>
        ''' The label adds a readable description of the aggregate function around the field's
        ''' display name, for example "Total sum of (Amount)". It is empty when no field is
        ''' selected.
        ''' </summary>
        Public Property DisplayName() As String Implements IEngineObject.DisplayName
            Get
                If Field Is Nothing Then
                    Return String.Empty
                Else
                    If _query.PreventAutoRenameOnAggregate Then
                        Return _field.DisplayName
                    Else
                        Dim prefix As String
                        Dim postfix As String
                        Select Case _aggregationType
                            Case AggregateFunctions.fnAvg
                                prefix = "Average of ("
                                postfix = ")"
                            Case AggregateFunctions.fnCount
                                prefix = "Count number of ("
                                postfix = ")"
                            Case AggregateFunctions.fnCountDistinct
                                prefix = "Count Unique # of ("
                                postfix = ")"
                            Case AggregateFunctions.fnMax
                                prefix = "Maximum value of ("
                                postfix = ")"
                            Case AggregateFunctions.fnMin
                                prefix = "Minimum value of ("
                                postfix = ")"
                            Case AggregateFunctions.fnSum
                                prefix = "Total sum of ("
                                postfix = ")"
                            Case Else
                                prefix = ""
                                postfix = ""
                        End Select
                        Return prefix & _field.DisplayName & postfix
                    End If
                End If
            End Get
            Set(ByVal Value As String)
                ' The setter writes straight through to the schema field, so it renames the
                ' field's label everywhere that field is shown, not just here.
                _field.DisplayName = Value
            End Set
        End Property

        Public Function ReturnsAggregate() As Boolean
            ' Returns True when the schema field is itself an aggregate or when an aggregate
            ' function is applied to it.
            Return If(Field Is Nothing, AggregationType <> AggregateFunctions.None, Field.ReturnsAggregate Or AggregationType <> AggregateFunctions.None)
        End Function

        ''' <summary>
        ''' Aggregate columns return False. A ValueField returns True. For any other field, the
        ''' result is True only when its calculated expression contains, as a whole word, the name
        ''' of another field of the same table.
        ''' </summary>
        Public Function ValidInGroupBy() As Boolean
            'Used to confirm whether or not a return set field is valid in a Group By expression.
            If Not ReturnsAggregate() Then
                If Field.FieldType = fieldTypes.ValueField Then
                    'Database function - can not use group by
                    Return True
                Else
                    'Check that the expression doesn't contain other return set fields or database functions that are not appropriate in a group by.
                    Dim expression As String = Field.CalcExpression.ToLower
                    Dim start As Integer
                    Dim OK1, OK2 As Boolean
                    Dim x As Integer
                    For x = 0 To Field.Table.FieldCount - 1
                        If Not Field.Table.Fields.Item(x) Is Field Then
                            'Look for where the field does not start the expression or end it. Then look for the characters before and after.
                            start = expression.IndexOf(Field.Table.Fields.Item(x).FieldName.ToLower)
                            ' The match must be bounded by non-alphanumeric characters on both
                            ' sides. For example, in "price * qty" the name qty starts at 8, which
                            ' equals 11 - 3, so the end-of-expression case runs and the space
                            ' before it sets OK1 to True.
                            Select Case start
                                Case -1
                                    start = -1 '"Field is not in the expression."
                                Case 0
                                    'Beginning of expression
                                    OK1 = True
                                    OK2 = True
                                    ' A name that fills the whole expression has no following
                                    ' character to check, so OK2 stays True.
                                    If expression.Length > Field.Table.Fields.Item(x).FieldName.Length Then
                                        OK2 = Not Char.IsLetterOrDigit(expression.Chars(Field.Table.Fields.Item(x).FieldName.Length))
                                    End If
                                Case expression.Length - Field.Table.Fields.Item(x).FieldName.Length
                                    'End of expression
                                    OK2 = True
                                    OK1 = Char.IsLetterOrDigit(expression.Chars(start - 1)) = False OrElse expression.Chars(start - 1) = "."c
                                Case Else
                                    'Middle of expression
                                    OK2 = Not Char.IsLetterOrDigit(expression.Chars(start + Field.Table.Fields.Item(x).FieldName.Length))
                                    OK1 = Not Char.IsLetterOrDigit(expression.Chars(start - 1))
                            End Select
                            If OK1 And OK2 Then
                                'Field is used in the expression.
                                Return True
                            End If
                            ' The flags are reset before the next field, because the -1 case
                            ' leaves them untouched.
                            OK1 = False
                            OK2 = False
                        End If
                    Next
                    Return False
                End If
            Else
                Return False 'This property is not evaluated if multiple rows are not returned or if the field is an aggregate.
            End If

        End Function

        Public ReadOnly Property UIObject() As IUIObject Implements IEngineObject.UIObject
            Get
                Return _UIObject
            End Get
        End Property

        Public ReadOnly Property HasGUI() As Boolean
            Get
                Return Not _UIObject Is Nothing
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Ordered collection of a query's result columns. List order is the SELECT order, and the
    ''' separate sort collection records ORDER BY precedence.
    ''' </summary>
    Public Class cReturnFields
        Inherits CollectionBase
        Implements IEngineGroup, IEngineObject

#Region "Member Declarations & Constructors"

        Private _query As cQuery
        Private _UIObject As IUIGroup
        ''' <summary>
        ''' Sort precedence holds cReturnField entries and can hold DBNull placeholders. It is kept
        ''' separate from the column order in List.
        ''' </summary>
        Private _SortOrder As New GenericCollection

#Region " Constructors"

        ''' <summary>
        ''' Leaves _query unset. Methods that use the query or the GUI need the other constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Query As cQuery)
            MyBase.New()
            If Not Query Is Nothing Then
                _query = Query
                CreateUIObjects()
            End If
        End Sub

        ''' <summary>
        ''' Builds the group UI, then adds rows for existing columns, creating any missing row UI
        ''' first. The rows are added from last to first.
        ''' </summary>
        Public Sub CreateUIObjects()
            If _query.HasReturnSetGUI Then
                _UIObject = _query.ReturnSetGUI.CreateGroup(Me)
                _UIObject.Indent = False
            End If
            ' An empty group is only resized.
            If _query.HasReturnSetGUI Then
                If Me.List.Count > 0 Then
                    'Works better reversed for interactive display.
                    For i As Integer = List.Count - 1 To 0 Step -1
                        If Item(i).UIObject Is Nothing Then Item(i).CreateUIObjects()
                        _query.ReturnSetGUI.AddToGroup(Item(i), Me)
                    Next
                Else
                    _UIObject.DoResize()
                End If

                RecolorGroup()
            End If

        End Sub

        ''' <summary>
        ''' Resets the group and every row to the first colour. This expects the group and every
        ''' item to have a UI object.
        ''' </summary>
        Public Sub RecolorGroup()
            UIObject.BackColorIndex = ColorIndex.One
            Dim x As Integer
            For x = 0 To Me.Count - 1
                Item(x).UIObject.BackColorIndex = ColorIndex.One
            Next
        End Sub
#End Region

#End Region

        ''' <summary>
        ''' Inserts the column at index 0. Because it is then already at index 0, the ReturnSetOrder
        ''' assignment finds no change and does not move it.
        ''' </summary>
        Public Sub Add(ByVal ReturnFieldObj As cReturnField)
            'Force New column to be last in selection by default.
            Dim New_order As Integer = 0
            List.Insert(0, ReturnFieldObj)
            _query.NeedsSaving = True
            ReturnFieldObj.ReturnSetOrder = New_order
            If _query.HasReturnSetGUI Then
                _query.ReturnSetGUI.AddToGroup(ReturnFieldObj, Me)
                _UIObject.DoResize()
            End If
        End Sub

        ''' <summary>
        ''' The new column knows its query and parent but is not in the list until Add or
        ''' SetFieldOrder places it.
        ''' </summary>
        Public Function NewReturnField() As cReturnField
            Return New cReturnField(_query, Me)
        End Function

        ''' <summary>
        ''' Moves or inserts a column. Index must not be negative. Removal happens before the
        ''' insert, so for example moving item 0 of three to index 3 inserts at Min(3, 2), which is
        ''' the end.
        ''' </summary>
        Public Sub SetFieldOrder(ByVal Index As Integer, ByVal ReturnField As cReturnField)
            If Index <= List.Count Then
                If List.Contains(ReturnField) Then List.Remove(ReturnField)
                List.Insert(Math.Min(Index, List.Count), ReturnField)
                _query.NeedsSaving = True
            Else
                ' An index beyond the count appends a column that is absent, but leaves a column
                ' already in the list where it is.
                If Not List.Contains(ReturnField) Then
                    List.Add(ReturnField)
                    _query.NeedsSaving = True
                End If
            End If
        End Sub

        Public ReadOnly Property SortOrderCollection() As GenericCollection
            Get
                Return _SortOrder
            End Get
        End Property

        ''' <summary>
        ''' Returns -1 when the column is not in the list.
        ''' </summary>
        Public Function IndexOf(ByVal Returnfield As cReturnField) As Integer
            IndexOf = List.IndexOf(Returnfield)
        End Function

        ''' <summary>
        ''' Removes columns one at a time through Remove, last first, so each one gets its sort,
        ''' grouping and UI cleanup, which the base Clear would skip.
        ''' </summary>
        Public Shadows Sub Clear()
            Dim i As Integer
            For i = Me.Count - 1 To 0 Step -1
                Remove(Item(i))
            Next
        End Sub

        ''' <summary>
        ''' Closes every row UI and then the group UI with redraw suspended. The Finally block
        ''' restores redraw even if a Close call throws. The collection's contents are not changed.
        ''' </summary>
        Public Sub ClearGUI()
            Dim i As Integer
            Try
                _query.ReturnSetGUI.Redraw = False
                'First we remove all of the rows from the query group objects 
                For i = Me.Count - 1 To 0 Step -1
                    If Item(i).HasGUI Then
                        Item(i).UIObject.Close()
                    End If
                Next
                If HasGUI Then
                    Me.UIObject.Close()
                End If
            Finally
                _query.ReturnSetGUI.Redraw = True
            End Try
        End Sub

        ''' <summary>
        ''' A Nothing argument is ignored.
        ''' </summary>
        Public Shadows Sub Remove(ByVal ReturnField As cReturnField)
            If Not ReturnField Is Nothing Then
                List.Remove(ReturnField)
                ' The column is taken out of both the list and the sort collection before the
                ' grouping is worked out again, so that evaluation no longer counts the removed
                ' aggregate.
                If _SortOrder.Contains(ReturnField) Then _SortOrder.Remove(ReturnField)
                If ReturnField.ReturnsAggregate Then
                    'This function sets the grouping re-evaluation on aggregation asuming that everything else is alphabitised,
                    'so this ensures that the reevaluation occurs before the other cleanup activities (which could have indirectly invalided the 
                    'grouping evaluation).
                    ReturnField.Parent.Query.ReevaluateGrouping()
                End If
                If ReturnField.HasGUI Then
                    ReturnField.UIObject.Close()
                    If Me.HasGUI Then _UIObject.DoResize()
                End If
                _query.NeedsSaving = True
            End If
        End Sub

        ''' <summary>
        ''' An out-of-range index already throws from List. The explicit exception covers an index
        ''' that holds Nothing.
        ''' </summary>
        Public Function Item(ByVal Index As Integer) As cReturnField
            If Not List.Item(Index) Is Nothing Then
                Return CType(List.Item(Index), cReturnField)
            Else
                Throw New ArgumentOutOfRangeException("Index", _
                    String.Format("Item {0} was requested and the collection contains only {1} items.", Index, Count))
            End If
        End Function

        Public Function Contains(ByVal ReturnField As cReturnField) As Boolean
            Contains = List.Contains(ReturnField)
        End Function

#Region " Class Specific Functions"

        ''' <summary>
        ''' Returns the first column whose schema FieldName matches exactly. Aliases, full names and
        ''' case are not considered, and the result is Nothing if there is no match.
        ''' </summary>
        Public Function FindByName(ByVal FieldName As String) As cReturnField
            Dim rf As cReturnField
            For Each rf In Me
                If Not rf.Field Is Nothing AndAlso rf.Field.FieldName = FieldName Then Return rf
            Next
            Return Nothing
        End Function

#End Region

        ''' <summary>
        ''' Columns without a field are not written. Saved ReturnSetOrder values still count them,
        ''' because they are list indexes.
        ''' </summary>
        Public Sub ToXML(ByVal xmlwriter As XmlWriter)

            Dim rf As cReturnField
            For Each rf In Me
                If Not rf.Field Is Nothing Then
                    rf.ToXML(xmlwriter)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Sums the heights of the child rows that have a UI. It returns 0 when there are none.
        ''' </summary>
        Public Function ChildHeight() As Integer Implements IEngineGroup.ChildHeight
            Dim i As Integer
            For i = 0 To List.Count - 1
                If CType(List(i), IEngineObject).UIObject IsNot Nothing Then
                    ChildHeight = ChildHeight + CType(List(i), IEngineObject).UIObject.Height
                End If
            Next
        End Function


        ''' <summary>
        ''' The result set is a top-level group, so it has no parent UI.
        ''' </summary>
        Public ReadOnly Property ParentUI() As IUIGroup Implements IEngineGroup.ParentUI
            Get
                Return Nothing
            End Get
        End Property


        ''' <summary>
        ''' The collection has no label of its own, and renaming it is not supported.
        ''' </summary>
        Public Property DisplayName() As String Implements IEngineObject.DisplayName
            Get
                Return Nothing
            End Get
            Set(ByVal Value As String)
                Throw New NotImplementedException("Not implemented for this object type")
            End Set
        End Property

        Public ReadOnly Property UIObject() As IUIObject Implements IEngineObject.UIObject
            Get
                Return _UIObject
            End Get
        End Property

        Public ReadOnly Property Query() As cQuery
            Get
                Return Me._query
            End Get
        End Property

        Public ReadOnly Property HasGUI() As Boolean
            Get
                Return Not _UIObject Is Nothing
            End Get
        End Property

    End Class

End Namespace
