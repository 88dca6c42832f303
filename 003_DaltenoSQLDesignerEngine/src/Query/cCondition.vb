Imports System.Xml
Imports Dalteno.SQLDesigner.Engine.Schema

Namespace Query
    ''' <summary>
    ''' A condition class which holds a single row of criteria.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class cCondition
        Implements Common.IConditionEngine, Common.IEngineObject
        ''' <summary>
        ''' Design-time values live in _conditionValues. While the query executes, reads and writes
        ''' go to _conditionRunTimeValues, so saved values are untouched.
        ''' </summary>
        Private _myParent As cConditionGroup
        Private _conditionName As String
        Private _valuesourceType As Common.ValueSourceTypes
        Private _valueSourceTitle As String
        Private _field As cField
        Private _comparisonType As cComparisonType
        Private _aggregationType As Common.AggregateFunctions 'use of an aggregate function on the left side of condition only.
        ''' <summary>
        ''' This array holds the criteria value for display only. It can be EITHER the criteria value
        ''' used to construct the criteria, which means the user is NOT making use of some form of text
        ''' substitution, such as the DisplayValueList of a combobox, or, the text to display for the criteria
        ''' value only - this is the case when the user is making use of some form of text substitution (combobox
        ''' value list for example).
        ''' </summary>
        ''' <remarks></remarks>
        Private _conditionValues() As String ' At nodes from LOAD events, or for Combos/Daterange Descriptions at design time only
        Private _conditionRunTimeValues() As String 'used to hold the view of ConditionValues while runtime validating/postback etc
        Private _displayConditionValues() As String ' Only used in the case of a DateRange Conditionvalue to hold the description
        Private _query As cQuery
        Private _UIObject As Common.IConditionObject
        Private _FieldNameRequested As String
        Private _userPromptSQLValue As String
        Private _editorDisplayText() As String
        Private _valueProvider As Common.ISQLValueProvider
        Sub New(Query As cQuery, MyParent As cConditionGroup)
            _query = Query : _myParent = MyParent
            ' _query must be assigned first, because the setter looks the type up in
            ' _query.Schema.
            If MyParent.Mode = Common.ConditionsModes.Parameters Then Me.ComparisonTypeName = "equals"
            CheckConstructorParams(_query, _myParent)
            ' The parent is added before the UI is created, because CreateUIObjects places the row
            ' in the parent's GUI group.
            MyParent.AddCondition(Me)
            'create UI objects
            CreateUIObjects()
        End Sub
        Sub New(ByRef XMLNodeObj As XmlNode, Query As cQuery, MyParent As cConditionGroup)
            Dim objGUID As Guid
            'store a reference to the query
            _query = Query : _myParent = MyParent
            If MyParent.Mode = Common.ConditionsModes.Parameters Then Me.ComparisonTypeName = "equals"
            CheckConstructorParams(_query, _myParent)
            'create the new condition from the Xml section
            For Each subnode As XmlNode In XMLNodeObj.ChildNodes
                Select Case LCase(subnode.LocalName)
                    Case "comparisonfieldname"

                        _FieldNameRequested = subnode.InnerText
                        ' The requested name is kept for the error raised when the comparison type
                        ' cannot be resolved.
                        _field = _query.Schema.FindFieldByName(_FieldNameRequested)

                        If _field Is Nothing Then
                            '''' If we are counting records OR an aggregate was specified, then the field may
                            '''' no longer be available in the Schema. This case is handled at the point of
                            '''' construction of the actual SQL so don't throw away the XML or anything.
                            Exit Select
                        End If

                    Case "comparisontypename"
                        Me.ComparisonTypeName = subnode.InnerText
                    Case "conditionname"
                        _conditionName = subnode.InnerText
                    Case "valuesourcetitle"
                        ' This assigns the field directly because the ValueSourceTitle setter
                        ' would overwrite the display values, or for FunctionResult replace the
                        ' condition values with one empty string.
                        _valueSourceTitle = subnode.InnerText
                    Case "valuesourcetype"
                        ' This assigns the field directly rather than the ValueSourceType
                        ' property. That setter clears the values and title and sets NeedsSaving,
                        ' and ValueSourceType is written after ConditionValues, so going through
                        ' the property would wipe the values just read.
                        _valuesourceType = CInt(subnode.InnerText)
                    Case "aggregationtype"
                        _aggregationType = CInt(subnode.InnerText)

                    Case "conditionvalues" 'contains multiple conditionvalue
                        For Each xCond As XmlNode In subnode.ChildNodes
                            ' Each node is appended at index NumConditionValues. A ConditionValues
                            ' element with no children leaves the array Nothing.
                            Me.ConditionValue(Me.NumConditionValues) = xCond.InnerText
                        Next
                    Case "displayconditionvalues"
                        '''' Nodes that are identical to the conditionvalue are saved empty
                        ''''   to reduce the length of the xml string.
                        Dim i As Integer
                        For Each xCond As XmlNode In subnode.ChildNodes
                            ' ConditionValues must already be loaded; ToXML writes them first. An
                            ' empty node never matches a non-empty value, so it lands in the Else
                            ' branch as "" too, and the getter then falls back to the condition
                            ' value. Example: values {"1","2"} with nodes {"", "Two"} give display
                            ' {"", "Two"}, shown as "1" and "Two".
                            If String.Compare(xCond.InnerText, Me.ConditionValue(i)) = 0 Then
                                '''' this value is identical to the condition value - set the 
                                '''' display condition value to empty string (the default if no value
                                '''' has been set).
                                Me(i) = ""
                            Else
                                Me(i) = xCond.InnerText
                            End If
                            i += 1
                        Next

                    Case "valueproviderguid"
                        Try
                            ' Unparsable text leaves objGUID as Guid.Empty, so no provider lookup
                            ' happens.
                            objGUID = New Guid(subnode.InnerText)
                        Catch exx As Exception
                        End Try

                End Select


            Next

            'add self to parent
            MyParent.AddCondition(Me)

            ' yuk :(
            ' must obtain valueprovider after adding to parent
            If objGUID <> Guid.Empty Then
                ' Only providers offered for this condition in the Load context are matched by
                ' ProviderID. If several match, the last one wins. If none match, ValueProvider
                ' stays Nothing.
                For Each objFunc As cValueFunction In _query.ObtainFunctionList(Me, Common.CriteriaContext.Load).FunctionList
                    If Not objFunc.ValueProvider Is Nothing Then
                        If objFunc.ValueProvider.ProviderID = objGUID Then
                            Me.ValueProvider = objFunc.ValueProvider
                        End If
                    End If
                Next
            End If


            CreateUIObjects()

        End Sub
        Friend Sub CreateUIObjects()
            'create GUI objects - if applicable
            If _query.HasCriteriaGUI AndAlso (_myParent.Mode = Common.ConditionsModes.WhereClause OrElse _
                _myParent.Mode = Common.ConditionsModes.Parameters) Then
                'create the actual physical objects which will be upgraded by the criteria control
                _UIObject = _query.CriteriaGUI.CreateRow(Me)
                'add the criteria item to it's group in the criteriagui
                _query.CriteriaGUI.AddToGroup(Me, _myParent)
            End If
        End Sub
        Private Sub CheckConstructorParams(Query As cQuery, MyParent As cConditionGroup)
            ' When both are missing, the Query error is the one thrown.
            If _query Is Nothing OrElse _myParent Is Nothing Then
                Dim strErrorMessage As String = ("The Query and the Parent cConditionGroup must both " _
                      + "be specified when creating a new cCondition.")
                If _query Is Nothing Then _
                    Throw New ArgumentNullException("Query", strErrorMessage)
                If _myParent Is Nothing Then _
                    Throw New ArgumentNullException("MyParent", strErrorMessage)
            End If

        End Sub
        Public Property ComparisonFieldName As String
            Get
                If (_field IsNot Nothing) Then Return _field.FullFieldName()
                Return Nothing
            End Get
            Set(value As String)

                ' it changed
                If _field Is Nothing OrElse value <> _field.FullFieldName() Then
                    Dim objFld As cField

                    'always attempt to refresh the field from the parent schema object in case this
                    'field has been updated
                    objFld = _query.Schema.FindFieldByName(value)
                    If Not objFld Is Nothing Then
                        _field = objFld
                    End If

                    _query.NeedsSaving = True
                End If
            End Set
        End Property
        Public Property ConditionName As String
            Get
                Return _conditionName
            End Get
            Set(value As String)
                ' Nothing and "" compare equal here, so switching between them does not flag
                ' saving.
                If Me._conditionName <> value Then
                    _conditionName = value
                    _query.NeedsSaving = True
                End If
            End Set
        End Property
        Public ReadOnly Property ComparisonTypeDisplayName As String
            Get
                If Not Me.ComparisonType Is Nothing Then

                    If Me.ValueSourceType = Common.ValueSourceTypes.FunctionResult AndAlso Me.ValueProvider Is Nothing Then
                        ' value source type is a function, 
                        ' instead of overloading the property bag with yet another variable it seems expedient
                        ' to retrieve the function name directly from the valueSourceTitle

                        Dim objFunc As cValueFunction = Me.Parent.Query.Schema.ValueFunctions.GetByToken(Me.ValueSourceTitle)
                        If objFunc Is Nothing Then
                            objFunc = Me.Parent.Query.ValueFunctions.GetByToken(Me.ValueSourceTitle)
                            If objFunc Is Nothing Then
                                If Me.Parent.Query.ObtainFunctionList(Me, Common.CriteriaContext.Load).FunctionList.Count > 0 Then
                                    objFunc = Me.Parent.Query.ValueFunctions.GetByToken(Me.ValueSourceTitle)
                                End If
                            End If
                        End If

                        If Not objFunc Is Nothing Then
                            ' ImplementsComparisonTypes and ComparisonTypesDisplayName are read as
                            ' parallel arrays. Example: "greater" at index 1 returns
                            ' ComparisonTypesDisplayName(1) & " " & DisplayName.
                            Dim index As Integer = Array.IndexOf(objFunc.ImplementsComparisonTypes, Me.ComparisonType.ComparisonTypeName)
                            If index = -1 Then
                                ' This getter has side effects. Clearing ComparisonType also
                                ' clears the values, title and provider and resets the source to
                                ' QueryEditor. With a GUI it re-enters this getter, which ends at
                                ' "Select Operator" because the type is now Nothing.
                                Me.ComparisonType = Nothing
                                Return "Select Operator"
                            Else
                                Return objFunc.ComparisonTypesDisplayName(index) & " " & objFunc.DisplayName
                            End If
                        End If


                        ' if we get this far, something went wrong
                        ' function has subsequently been renamed or removed from the property bag
                        ' change condition to prompt for value
                        Dim pastTitle As String = ValueSourceTitle
                        ' The type must be set before the title, because the ValueSourceType
                        ' setter clears the title. The UserPrompt title then sets the display
                        ' values to "Prompt: " plus the title.
                        ValueSourceType = Common.ValueSourceTypes.UserPrompt
                        ValueSourceTitle = String.Format("Value Function '{0}' Not Found. Please provide value.", pastTitle)
                        Return Nothing
                    Else
                        Return Me._comparisonType.DisplayName()
                    End If
                End If

                Return "Select Operator"
            End Get
        End Property

        '' Warning - this property GET's used for saving - it must return the internal version and not ".ComparisonTypeName"
        Public Property ComparisonTypeName As String
            Get
                If Not Me._comparisonType Is Nothing Then
                    Return Me._comparisonType.ComparisonTypeName()
                End If
                Return String.Empty
            End Get
            Set(value As String)
                ' Extra check for null/empty comparisontype name
                ' This could cause issues on legacy queries.
                Dim proceed As Boolean
                ' An empty name is ignored only while no comparison type is set. Otherwise it is
                ' looked up like any other name.
                If Me.ValueSourceType <> Common.ValueSourceTypes.FunctionResult Then
                    If Me._comparisonType Is Nothing OrElse Me.ComparisonTypeName = String.Empty Then
                        If (value Is Nothing OrElse value = String.Empty) Then
                            proceed = ((Not Me._comparisonType Is Nothing) AndAlso Me._comparisonType.ComparisonTypeName = value)
                        Else
                            proceed = True
                        End If
                    Else
                        proceed = True
                    End If
                Else
                    proceed = True
                End If

                If proceed Then
                    ' retrieve the Comparison by name
                    Dim objComp As cComparisonType = _query.Schema.ComparisonTypes.FindByName(value)

                    If (Not objComp Is Nothing) Then
                        ' reset any values in the condition
                        If Not Me._comparisonType Is Nothing Then
                            ' Values are cleared only when an existing type is replaced, so the
                            ' first assignment keeps them. In Parameters mode the constructor has
                            ' already set "equals", so the type loaded from XML takes this path.
                            ' Values are read after it and survive.
                            Me._conditionValues = Nothing
                            Me._displayConditionValues = Nothing
                        End If
                        Me._comparisonType = objComp
                        ' Any comparison type change drops the provider. This is why the XML
                        ' constructor restores the provider only after the node loop.
                        Me._valueProvider = Nothing

                        'cause a refresh of the display
                        If Me.HasGUI Then
                            Me._UIObject.ComparisonTypeName = Me.ComparisonTypeDisplayName
                        End If
                    Else
                        ' We no longer take ComparisonTypeName from the Field definition.
                        If _field Is Nothing Then
                            Throw New ArgumentException(String.Format("A criteria statement in this query refers to a field ({0}) which " _
                             & "is no longer available in the Schema, hence, the query will not construct correctly.", _FieldNameRequested))
                        Else
                            Throw New ArgumentException(String.Format("Field {0} has specified a condition using comparison type {1}. " _
                            & "This comparison type definition is not available, hence, the query will not construct correctly.", _field.DisplayName(), value))
                        End If
                    End If
                End If
            End Set
        End Property
        Public Property AggregationType As Common.AggregateFunctions
            Get
                Return _aggregationType
            End Get
            Set(value As Common.AggregateFunctions)
                If Me._aggregationType <> value Then
                    Me._aggregationType = value
                    ' The label is refreshed because DisplayName wraps the field in the aggregate
                    ' text.
                    If Me._UIObject IsNot Nothing Then Me._UIObject.FieldName = Me.DisplayName()
                    _query.NeedsSaving = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' This property returns all the values which are 
        ''' needed by the specific condition to achieve a match
        ''' in the query execution.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ConditionValues As String()
            Get
                ' Runtime values override only while executing and once they have been assigned.
                If _query.QueryIsExecuting And Me._conditionRunTimeValues IsNot Nothing Then
                    Return Me._conditionRunTimeValues
                Else
                    Return Me._conditionValues
                End If
            End Get
            Set(ByVal Value As String())
                If _query.QueryIsExecuting Then
                    Me._conditionRunTimeValues = Value
                Else

                    ' This is a reference comparison. Editing the same array in place and
                    ' assigning it again does not set NeedsSaving.
                    If Me._conditionValues IsNot Value Then
                        Me._conditionValues = Value
                        _query.NeedsSaving = True

                        If Me._UIObject IsNot Nothing Then Me._UIObject.RefreshValueLinkLabels()
                    End If
                End If
            End Set
        End Property
        Public ReadOnly Property ConditionRuntimeValues As String()
            Get
                Return Me._conditionRunTimeValues
            End Get
        End Property

        Public Property ValueSourceType As Common.ValueSourceTypes
            Get
                Return Me._valuesourceType
            End Get
            Set(value As Common.ValueSourceTypes)
                ' Any change clears the design, runtime and display values and the title. Set the
                ' source type before the title and values. The provider is kept only for
                ' FunctionResult.
                If (Me._valuesourceType <> value) Then
                    Me._valuesourceType = value
                    If value <> Common.ValueSourceTypes.FunctionResult Then Me._valueProvider = Nothing
                    _query.NeedsSaving = True

                    ' clear criteria values
                    Me._conditionRunTimeValues = Nothing
                    Me._displayConditionValues = Nothing
                    Me._conditionValues = Nothing
                    Me._valueSourceTitle = Nothing
                End If

            End Set

        End Property
        Public Property ValueSourceTitle As String
            Get
                If Me._valueSourceTitle Is Nothing Then Return String.Empty
                Return Me._valueSourceTitle
            End Get
            Set(value As String)

                If Me._valueSourceTitle <> value Then
                    Me._valueSourceTitle = value
                    _query.NeedsSaving = True

                    ' FieldValue shows "Field: " plus the field's display name, or just "Field: "
                    ' when the field is not found. FunctionResult holds one empty value.
                    ' QueryEditor changes nothing else.
                    Select Case Me.ValueSourceType
                        Case Common.ValueSourceTypes.FieldValue
                            Dim objField As cField = Me._query.Schema.FindFieldByName(value)
                            Dim strFieldValue As String

                            If (objField Is Nothing) Then
                                strFieldValue = ""
                            Else
                                strFieldValue = objField.DisplayName()
                            End If
                            Me.DisplayConditionValues = New String() {"Field: " & strFieldValue}
                        Case Common.ValueSourceTypes.FunctionResult
                            Me.ConditionValues = New String() {String.Empty}
                        Case Common.ValueSourceTypes.UserPrompt
                            Me.DisplayConditionValues = New String() {"Prompt: " & value}
                    End Select
                End If
            End Set
        End Property

        Public Property DisplayConditionValues As String()
            Get
                ' The whole ConditionValues array stands in while no display array has been set.
                If Me._displayConditionValues Is Nothing Then Return ConditionValues
                Return Me._displayConditionValues
            End Get
            Set(value As String())
                If Me._displayConditionValues IsNot value Then
                    Me._displayConditionValues = value
                    _query.NeedsSaving = True

                    If Me._UIObject IsNot Nothing Then Me._UIObject.RefreshValueLinkLabels()

                End If
            End Set
        End Property

        Public ReadOnly Property ConditionValueCount As Integer
            Get

                Dim i As Integer = 1
                ' This counts consecutive placeholders from @1 upward in the SQL template, and a
                ' list placeholder adds one. Example: "@f BETWEEN @1 AND @2" gives 2, and "@f IN
                ' (@l)" gives 1. ComparisonType must be set.
                While (ComparisonType.SQLTemplate.IndexOf("@" & i) >= 0)
                    i += 1
                End While

                If ComparisonType.SQLTemplate.IndexOf("@l") < 0 AndAlso ComparisonType.SQLTemplate.IndexOf("@L") < 0 Then i = i - 1
                Return i
            End Get
        End Property

        Public Property DisplayName As String Implements Common.IEngineObject.DisplayName
            Get
                If ComparisonField Is Nothing Then Return String.Empty

                Dim str1 As String
                Dim str2 As String
                Select Case Me._aggregationType
                    Case Common.AggregateFunctions.fnAvg
                        str1 = "Average of ("
                        str2 = ")"
                    Case Common.AggregateFunctions.fnCount
                        str1 = "Count number of ("
                        str2 = ")"
                    Case Common.AggregateFunctions.fnCountDistinct
                        str1 = "Count unique # of ("
                        str2 = ")"
                    Case Common.AggregateFunctions.fnMax
                        str1 = "Maximum value of ("
                        str2 = ")"
                    Case Common.AggregateFunctions.fnMin
                        str1 = "Minimum value of ("
                        str2 = ")"
                    Case Common.AggregateFunctions.fnSum
                        str1 = "Total sum of ("
                        str2 = ")"
                    Case Else
                        str1 = ""
                        str2 = ""
                End Select

                Return str1 & Me._field.DisplayName() & str2

            End Get
            Set(Value As String)
                ' no longer settable
            End Set
        End Property
        Public ReadOnly Property ConditionUsingDisplayTemplate As String
            Get
                Dim str As New System.Text.StringBuilder()
                ' @f is replaced first, then @1..@n with raw condition values, then @L/@l with the
                ' display values joined by ", ". Example: "@f between @1 and @2" with values
                ' {"1","5"} gives "Name between 1 and 5".
                str.Append(ComparisonType.DisplayTemplate()).Replace("@f", ComparisonField.DisplayName())

                For i As Integer = 1 To ConditionValueCount()
                    str.Replace("@" & i, Me.ConditionValue(i - 1))
                Next

                str.Replace("@L", "@l")

                'replace list parameter
                If str.ToString.IndexOf("@l") >= 0 Then
                    str.Replace("@l", Join(Me.DisplayConditionValues, ", "))
                End If

                Return str.ToString
            End Get
        End Property
        Public Property ComparisonField As cField
            Get
                Return CType(Me._field, cField)
            End Get
            Set(value As cField)
                If Not Me._field Is value Then
                    Me._field = value
                    _query.NeedsSaving = True

                    ' Field no longer necessarily specifies comparison type.
                    Me.ComparisonType = Nothing
                    Me.AggregationType = Common.AggregateFunctions.None

                    'cause a refresh of the display
                    If Me.HasGUI Then
                        ' value must not be Nothing while a GUI row exists.
                        Me._UIObject.FieldName = value.DisplayName()
                    End If
                End If
            End Set
        End Property

        Property ValueProvider As Common.ISQLValueProvider
            Get
                Return _valueProvider
            End Get
            Set(value As Common.ISQLValueProvider)
                ' No reset and no NeedsSaving here. ComparisonType, ComparisonTypeName and a
                ' non-function ValueSourceType all clear the provider, so set it after them.
                Me._valueProvider = value
            End Set
        End Property

        Property ComparisonType As cComparisonType
            Get
                Return _comparisonType
            End Get
            Set(value As cComparisonType)
                ' With a FunctionResult source, even reassigning the same type resets the row and
                ' switches the source back to QueryEditor. Fields are written directly, so the
                ' ValueSourceType setter does not run.
                If Me._valuesourceType = Common.ValueSourceTypes.FunctionResult OrElse Not Me._comparisonType Is value Then
                    Me._comparisonType = value
                    Me._valueProvider = Nothing
                    Me._conditionValues = Nothing
                    Me._displayConditionValues = Nothing
                    Me._conditionRunTimeValues = Nothing
                    Me._editorDisplayText = Nothing
                    Me._valueSourceTitle = Nothing
                    Me._valuesourceType = Common.ValueSourceTypes.QueryEditor
                    _query.NeedsSaving = True

                    'cause a refresh of the display
                    If Me.HasGUI Then Me._UIObject.ComparisonTypeName = Me.ComparisonTypeDisplayName()
                End If
            End Set
        End Property

        Public ReadOnly Property UIObject As Common.IUIObject Implements Common.IEngineObject.UIObject
            Get
                Return Me._UIObject
            End Get
        End Property
        Public Function ReturnsAggregate() As Boolean
            ' Or evaluates both sides. ComparisonField must be set.
            Return Me.ComparisonField.ReturnsAggregate() Or Me.AggregationType <> Common.AggregateFunctions.None
        End Function

        Public ReadOnly Property HasGUI As Boolean
            Get
                Return Me._UIObject IsNot Nothing
            End Get
        End Property

        Public Property Parent As cConditionGroup Implements Common.IConditionEngine.Parent
            Get
                Parent = Me._myParent
            End Get
            Set(value As cConditionGroup)
                Me._myParent = value
            End Set
        End Property

        Public Sub GroupifyAndAdd()
            Try
                ' Redraw is always restored to True, even on failure. CriteriaGUI must exist.
                Me._query.CriteriaGUI.Redraw = False
                Me._myParent.GroupifyAndAdd(Me)
            Finally
                Me._query.CriteriaGUI.Redraw = True
            End Try
        End Sub

#Region "ConditionValues Interface"
        ''' <summary>
        ''' Gets or sets the display text of a condition value. If no display text
        ''' has been set, the condition value itself is returned.
        ''' </summary>
        ''' <param name="index"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Default Public Property DisplayConditionValue(ByVal index As Integer) As String
            Get
                ' Any failure returns the raw condition value. This covers an index past the
                ' display array, unparsable date text and CBool on "".
                Try

                    If ValueProvider Is Nothing Then
                        Dim strDisplay As String

                        'if the display value has not been set, then return the actual condition value
                        If Not Me._displayConditionValues Is Nothing AndAlso Not Me._displayConditionValues(index) Is Nothing _
                            AndAlso Me._displayConditionValues(index).Length > 0 Then
                            strDisplay = Me._displayConditionValues(index)
                        Else
                            strDisplay = Me.ConditionValue(index)
                        End If

                        ' For prompt, field and function sources the stored display text, such as
                        ' "Prompt: x", is returned unformatted.
                        If Me.ValueSourceType <> Common.ValueSourceTypes.QueryEditor Then
                            Return strDisplay
                        End If

                        Select Case Me._field.FieldDataType
                            Case Common.fieldDataTypes.DateType
                                If Len(Me.ConditionValue(index)) > 0 Then
                                    Select Case Me._field.ValueEditorData.ValueEditorType
                                        Case Common.ValueEditorTypes.AutoSelect, Common.ValueEditorTypes.DateEdit
                                            ' DateTime.Parse and the short formats use the current
                                            ' culture. A midnight time shows the date only.
                                            Dim objDate As DateTime = DateTime.Parse(Me.ConditionValue(index))
                                            If objDate.TimeOfDay = TimeSpan.Zero Then
                                                ' no time specified - return short date string
                                                Return objDate.ToShortDateString
                                            Else
                                                ' time is specified - return short date and time
                                                Return objDate.ToShortDateString & " " & objDate.ToShortTimeString
                                            End If
                                        Case Common.ValueEditorTypes.TimeEdit
                                            Return DateTime.Parse(Me.ConditionValue(index)).ToShortTimeString
                                        Case Common.ValueEditorTypes.DateTimeEdit
                                            Return DateTime.Parse(Me.ConditionValue(index)).ToString()
                                        Case Else
                                            Return strDisplay
                                    End Select
                                Else
                                    Return String.Empty
                                End If
                            Case Common.fieldDataTypes.BooleanType
                                If CBool(Me.ConditionValue(index)) Then
                                    Dim strBool As String
                                    ' An empty TrueDisp or FalseDisp falls back to
                                    ' Boolean.TrueString or FalseString.
                                    strBool = _field.ValueEditorData.PropElement(cValueEditorData.PropElementType.FieldProp, "TrueDisp").PropValue()
                                    If strBool.Length > 0 Then
                                        Return strBool
                                    Else
                                        Return Boolean.TrueString
                                    End If
                                Else
                                    Dim strBool As String
                                    strBool = _field.ValueEditorData.PropElement(cValueEditorData.PropElementType.FieldProp, "FalseDisp").PropValue()
                                    If strBool.Length > 0 Then
                                        Return strBool
                                    Else
                                        Return Boolean.FalseString
                                    End If
                                End If
                            Case Else
                                Return strDisplay
                        End Select


                    Else
                        ' A value provider always supplies the display text, taking precedence
                        ' over any stored display value.
                        Return ValueProvider.GetDisplayText(Me.ConditionValue(index))
                    End If
                Catch ex As Exception
                    Return Me.ConditionValue(index)
                End Try

            End Get
            Set(ByVal Value As String)

                ' Date and Boolean fields always store "", so the getter formats from the
                ' condition value instead.
                If Not _field Is Nothing AndAlso (_field.FieldDataType = Common.fieldDataTypes.DateType _
                  OrElse _field.FieldDataType = Common.fieldDataTypes.BooleanType) Then
                    'if its a date, then ensure the never ever set the display text
                    ' otherwise it may overwrite other date formats
                    ' yup it would appear that not setting the display text like this has the desired results.
                    Value = ""
                End If

                If Me._displayConditionValues Is Nothing Then
                    ' ReDim creates index + 1 slots. Example: index 2 on Nothing gives three
                    ' slots, with slots 0 and 1 left Nothing, which the getter treats as unset.
                    ' This setter never sets NeedsSaving.
                    ReDim Me._displayConditionValues(index)
                    Me._displayConditionValues(index) = Value
                Else
                    If index <= UBound(Me._displayConditionValues) Then
                        Me._displayConditionValues(index) = Value
                    Else
                        ReDim Preserve Me._displayConditionValues(index)
                        Me._displayConditionValues(index) = Value
                    End If
                End If

                'cause a refresh of the display
                If Not Me._UIObject Is Nothing Then Me._UIObject.RefreshValueLinkLabel(index)
            End Set
        End Property
        ''' <summary>
        ''' Retrieves the runtime condition values if the query is executing, otherwise
        ''' whatever is already set into the conditionvalues array.
        ''' </summary>
        ''' <param name="Index"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ConditionValue(Index As Integer) As String
            Get
                ' Design values are used only when the runtime array is Nothing. An empty runtime
                ' array yields "" rather than falling back.
                If _query.QueryIsExecuting And Me._conditionRunTimeValues IsNot Nothing Then

                    If Me._conditionRunTimeValues.Length = 0 Then Return String.Empty
                    If Index < 0 OrElse Index >= _conditionRunTimeValues.Length Then Return String.Empty
                    Return If(_conditionRunTimeValues(Index), String.Empty)

                Else
                    If Me._conditionValues Is Nothing OrElse Me._conditionValues.Length = 0 Then Return String.Empty
                    If Index < 0 OrElse Index >= Me._conditionValues.Length Then Return String.Empty
                    Return If(Me._conditionValues(Index), String.Empty)
                End If

            End Get
            Set(ByVal Value As String)

                ' Runtime writes neither set NeedsSaving nor refresh the UI.
                If _query.QueryIsExecuting Then

                    If Me._conditionRunTimeValues Is Nothing Then
                        ReDim Me._conditionRunTimeValues(Index)
                    Else
                        If Index > UBound(Me._conditionRunTimeValues) Then
                            ReDim Preserve Me._conditionRunTimeValues(Index)
                        End If
                    End If
                    Me._conditionRunTimeValues(Index) = Value

                Else

                    If Me._conditionValues Is Nothing Then
                        ReDim Me._conditionValues(Index)
                    Else
                        If Index > UBound(Me._conditionValues) Then
                            ReDim Preserve Me._conditionValues(Index)
                        End If
                    End If

                    ' VB string <> treats Nothing and "" as equal, so writing "" into a newly
                    ' grown slot does not flag NeedsSaving.
                    If Me._conditionValues(Index) <> Value Then
                        Me._conditionValues(Index) = Value
                        _query.NeedsSaving = True
                    End If

                    'cause a refresh of the display
                    If Not Me._UIObject Is Nothing Then Me._UIObject.RefreshValueLinkLabel(Index)

                End If
            End Set
        End Property

        ''' <summary>
        ''' Returns the number of condition values currently held.
        ''' </summary>
        ''' <remarks></remarks>
        Protected Friend ReadOnly Property NumConditionValues() As Integer
            Get
                ' NOTE: Runtime condition values array index begins at 0 and ends at n-1 (where n is its length)
                If _query.QueryIsExecuting AndAlso (Me.ValueSourceType = Common.ValueSourceTypes.UserPrompt Or Me.ValueSourceType = Common.ValueSourceTypes.FunctionResult) Then
                    ' Runtime values are counted only for UserPrompt and FunctionResult sources.
                    ' The ConditionValues getter prefers runtime values for any source.
                    If Not Me._conditionRunTimeValues Is Nothing Then Return UBound(Me._conditionRunTimeValues) + 1 Else Return 0
                Else
                    If Not Me._conditionValues Is Nothing Then Return UBound(Me._conditionValues) + 1 Else Return 0
                End If
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Arguments that a custom editor keeps with the condition.
        ''' </summary>
        Public Property CustomArguments As Object

        Public Property EditorDisplayText() As String()
            Get
                Return Me._editorDisplayText
            End Get
            Set(ByVal Value() As String)
                Me._editorDisplayText = Value
            End Set
        End Property

        '' <summary>
        '' This property checks that the condition is fully defined with a fieldname, type, and
        '' enough criteria values (or a value source title) to enable the sql to be constructed.
        '' </summary>
        '' <value></value>
        '' <returns></returns>
        '' <remarks></remarks>
        Protected Friend ReadOnly Property IsConditionValid() As Boolean
            Get
                ' Field and type must be set. Source type 0 needs the template's placeholder count
                ' to reach NumValuesNeeded; any other source type needs a non-empty
                ' ValueSourceTitle.
                If ComparisonField IsNot Nothing AndAlso ComparisonType IsNot Nothing AndAlso (ValueSourceType <> 0 OrElse ConditionValueCount >= ComparisonType.NumValuesNeeded) AndAlso (ValueSourceType <> 0 AndAlso ValueSourceTitle.Length() = 0) = False Then
                    Return True
                End If
                Return False
            End Get
        End Property

        Public Sub ToXML(xmlwriter As XmlWriter) Implements Common.IConditionEngine.ToXML
            With xmlwriter
                .WriteStartElement("Condition")

                'If the field is NonPersistent we need to add the category to the field element
                If Me.ComparisonField IsNot Nothing AndAlso Me.ComparisonField.Table.NonPersistentTable AndAlso Me.ComparisonField.Table.NonPersistentTableCategory.Length() > 0 Then
                    ' When the loader cannot find this field it still reads every element
                    ' written after this one for that row.
                    .WriteElementString("ComparisonFieldName", Me.ComparisonField.Table.NonPersistentTableCategory & "|" & Me.ComparisonFieldName)
                Else
                    .WriteElementString("ComparisonFieldName", Me.ComparisonFieldName)
                End If

                ' ComparisonTypeName must stay ahead of ConditionValues. On load, assigning a
                ' comparison type over an existing one clears the values, so values read before it
                ' would be lost.
                .WriteElementString("ComparisonTypeName", Me.ComparisonTypeName)
                ' Enums are saved as integers and read back with CInt, so renumbering them changes
                ' saved queries.
                .WriteElementString("AggregationType", CInt(Me.AggregationType()).ToString)

                ' always write the names - comparisontypename has to
                ' be written on saving so that it will be available when binding the condition
                ' this is different to how the SQLDesigner behaves regarding the display
                ' and the part it plays in constructing the query.

                .WriteStartElement("ConditionValues")
                If Not Me.ConditionValues() Is Nothing Then
                    For i As Integer = 0 To Me.ConditionValues.Length - 1
                        .WriteElementString("ConditionValue", Me.ConditionValue(i))
                    Next
                End If
                .WriteEndElement()
                .WriteElementString("ValueSourceType", CInt(Me.ValueSourceType()).ToString)
                .WriteElementString("ValueSourceTitle", Me.ValueSourceTitle())

                If Not Me.ValueProvider Is Nothing Then
                    .WriteElementString("ValueProviderGUID", Me.ValueProvider.ProviderID.ToString)
                End If

                .WriteStartElement("DisplayConditionValues")

                '' Display values identical to the condition value are written as empty nodes
                ''   (or not at all when all of them are identical).
                ''   this reduces the length of the xml string by about 43%
                Dim needToSave As Boolean

                ' List comparison types always write an empty DisplayConditionValues element.
                ' After a reload their display text falls back to the condition values.
                If Not Me.ComparisonType Is Nothing AndAlso Me.ComparisonType.IsList = False Then
                    '''' This code compares the condition values with the display values
                    '''' to see if there is a need to save more than one instance of the 
                    '''' condition value or just a blank string (in the case that they are identical).
                    If Not Me.ConditionValues Is Nothing AndAlso Not Me.DisplayConditionValues Is Nothing Then

                        For i As Integer = 0 To Me.ConditionValues.Length - 1
                            ' This compares against the formatted getter, not the stored text. On
                            ' a Boolean field, value "1" displays as "True", so "True" is saved.
                            ' On load the setter forces "" for Date and Boolean fields, so that
                            ' saved text is dropped again.
                            If String.Compare(Me.ConditionValue(i), Me.DisplayConditionValue(i)) <> 0 Then
                                needToSave = True
                                Exit For
                            End If
                        Next

                        ' When every display value equals its condition value, the element is
                        ' written empty and loading sets no display values.
                        If needToSave Then
                            For i As Integer = 0 To Me.ConditionValues.Length - 1
                                If String.Compare(Me.ConditionValue(i), Me.DisplayConditionValue(i)) = 0 Then
                                    .WriteElementString("DisplayConditionValue", String.Empty)
                                Else
                                    .WriteElementString("DisplayConditionValue", Me.DisplayConditionValue(i))
                                End If
                            Next
                        End If
                    End If
                End If

                .WriteEndElement()
                .WriteEndElement()
            End With

        End Sub

    End Class
End Namespace
