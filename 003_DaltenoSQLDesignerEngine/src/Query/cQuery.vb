Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Schema
Imports System.IO
Imports System.Xml
Imports System.Text

Namespace Query

    Public Class cQuery

#Region " Constructors "

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The schema's GUID and version are recorded so saved definitions name the schema they
        ''' were built on.
        ''' </summary>
        Public Sub New(ByVal Schema As cSchema)
            MyBase.New()

            _schema = Schema
            _schemaIDUsed = _schema.SchemaGUID
            _schemaVersionUsed = _schema.SchemaVersion

            InitCollections()
            _queryLoaded = True
        End Sub

        ''' <summary>
        ''' Panels are attached after the collections exist, so the GUI setter can build their UI
        ''' objects.
        ''' </summary>
        Public Sub New(ByVal Schema As cSchema, ByVal CriteriaGUI As ISQLGUI, ByVal SelectGUI As ISQLGUI)
            Me.New(Schema)
            GUI(PanelModes.Criteria) = CriteriaGUI
            GUI(PanelModes.ReturnSet) = SelectGUI
        End Sub

#End Region

#Region " Class Declarations "
        '
        ' Class Variables
        '
        Private _queryName As String
        Private _queryGUID As String
        Private _schema As cSchema = Nothing
        Private _selectList As cReturnFields
        Private _whereList As cConditionGroup
        Private _paramsList As cConditionGroup
        Private _distinct As Boolean
        Private _top As String
        Private _CriteriaGUI As ISQLGUI
        Private _SelectGUI As ISQLGUI

        ''' <summary>
        ''' Tables still to be placed in FROM. GenSQLFrom fills it and BuildRelationSQL removes each
        ''' table once it is joined.
        ''' </summary>
        Private _tableDic As GenericCollection
        Private _resultGrouping As ResultGroupingTypes
        Private _schemaIDUsed As String = String.Empty
        Private _schemaVersionUsed As Integer = 0
        Private _needsSaving As Boolean
        Private _queryLoaded As Boolean = False
        Private _EscapeCharacter As Char
        Private _queryIsExecuting As Boolean
        Private _queryUsesLike As Boolean
        Private _limitSQLToSchemaOnly As Boolean
        Private _ValueFunctions As cValueFunctionList
        ''' <summary>
        ''' Shared by all cQuery instances. It starts False, so by default any logged error, fatal
        ''' or not, keeps SQL from returning a statement.
        ''' </summary>
        Private Shared _ignoreInvalidQueryElements As Boolean
        Private _ExtProps As QueryExtendedProperties
        Private _tag As Object
        ''' <summary>
        ''' Set only during SQLCount; it switches SQL to count mode and drops ORDER BY.
        ''' </summary>
        Private _CountOverrride As Boolean
        ''' <summary>
        ''' Nesting depth of SuspendQueryDefinitionChangedEvent calls.
        ''' </summary>
        Private _SuspendQueryDefinitionChangedEventCount As Integer
        Private _QueryDefinitionChangedRaisedWhileSuspended As Boolean
        ''' <summary>
        ''' Shared by all instances; it turns on the Debug trace of join building.
        ''' </summary>
        Private Shared _TraceRelations As Boolean

#End Region


        ' -------------------------------------------------------------------------------------------
        '
        ' Shared Functions (Public scope)
        '
        ' -------------------------------------------------------------------------------------------

#Region " Public Functions "

        ''' <summary>
        ''' The lists are created only once the schema's global settings are loaded. On failure,
        ''' attached panels are disabled with the message and the query stays unloaded; with no
        ''' panels the exception is rethrown.
        ''' </summary>
        Private Function InitCollections() As Boolean
            'Check to see if our schema has been successfully loded
            Try
                If _schema.GlobalSettingsLoaded Then
                    _selectList = New cReturnFields(Me)
                    _whereList = New cConditionGroup(Me, Nothing, ConditionsModes.WhereClause) 'Starts at top level for root
                    _paramsList = New cConditionGroup(Me, Nothing, ConditionsModes.Parameters)
                    Return True
                End If
            Catch ex As Exception
                If HasReturnSetGUI OrElse HasCriteriaGUI Then
                    If HasReturnSetGUI = True Then
                        _SelectGUI.DisableUI(ex.Message)
                    End If
                    If HasCriteriaGUI = True Then
                        _CriteriaGUI.DisableUI(ex.Message)
                    End If
                Else
                    Throw ex
                End If
                _queryLoaded = False
            End Try
        End Function

        ''' <summary>
        ''' Detaches both panels, drops the handlers of the listed events and empties the lists. The
        ''' query is left unloaded, so saving and SQL both return empty strings afterwards.
        ''' </summary>
        Public Sub Close()

            CloseGUI()

            'Event Handler cleanup 
            If QueryDisplayMessageEvent IsNot Nothing Then
                QueryDisplayMessageEvent = Nothing
            End If
            If QueryInvalidDefinitionEvent IsNot Nothing Then
                QueryInvalidDefinitionEvent = Nothing
            End If
            If QueryNameChangedEvent IsNot Nothing Then
                QueryNameChangedEvent = Nothing
            End If
            If QueryNeedsCustomEditorEvent IsNot Nothing Then
                QueryNeedsCustomEditorEvent = Nothing
            End If
            If QueryNeedsFunctionListEvent IsNot Nothing Then
                QueryNeedsFunctionListEvent = Nothing
            End If
            If QueryNeedsFunctionResultEvent IsNot Nothing Then
                QueryNeedsFunctionResultEvent = Nothing
            End If
            If QueryNeedsOptionsListEvent IsNot Nothing Then
                QueryNeedsOptionsListEvent = Nothing
            End If
            If QueryNeedsSavingChangedEvent IsNot Nothing Then
                QueryNeedsSavingChangedEvent = Nothing
            End If
            If QueryNeedsUserInputEvent IsNot Nothing Then
                QueryNeedsUserInputEvent = Nothing
            End If
            If QuerySchemaNeededEvent IsNot Nothing Then
                QuerySchemaNeededEvent = Nothing
            End If
            If ValueEditorActivatingEvent IsNot Nothing Then
                ValueEditorActivatingEvent = Nothing
            End If
            If QueryConditionValueClickedEvent IsNot Nothing Then
                QueryConditionValueClickedEvent = Nothing
            End If
            If QueryDisplayMessageEvent IsNot Nothing Then
                QueryDisplayMessageEvent = Nothing
            End If

            _queryLoaded = False

            If _selectList IsNot Nothing Then
                _selectList.Clear()
            End If

            If _whereList IsNot Nothing Then
                _whereList.Remove()
            End If

            If _whereList IsNot Nothing Then

                If _paramsList IsNot Nothing Then
                    _paramsList.ClearChildren()
                End If
            End If

        End Sub

        ''' <summary>
        ''' Assigning Nothing through GUI clears each panel and unhooks it from this query.
        ''' </summary>
        Public Sub CloseGUI()

            If _SelectGUI IsNot Nothing Then
                GUI(PanelModes.ReturnSet) = Nothing
            End If

            If _CriteriaGUI IsNot Nothing Then
                GUI(PanelModes.Criteria) = Nothing
            End If

        End Sub

        Public Sub LoadQueryDefinition(ByVal QueryFileName As String, ByVal QueryFilePath As String)
            'In this overload we load the whole file into an XML document,
            'and pass on a byref definition which then gets parsed

            _queryLoaded = False

            If File.Exists(Path.Combine(QueryFilePath, QueryFileName)) Then

                ' InvalidExpressionException, InvalidOperationException and FileNotFoundException
                ' pass through unchanged. Any other failure is wrapped in
                ' InvalidOperationException.
                Try
                    Dim QueryDefDoc As New System.Xml.XmlDocument
                    ' With no XmlResolver, external entities and DTDs referenced by the file are
                    ' not fetched.
                    QueryDefDoc.XmlResolver = Nothing
                    QueryDefDoc.Load(Path.Combine(QueryFilePath, QueryFileName))
                    LoadQueryDefinition(QueryDefDoc)

                Catch ex As InvalidExpressionException
                    Throw
                Catch ex As InvalidOperationException
                    Throw
                Catch ex As IO.FileNotFoundException
                    Throw

                Catch ex As Exception
                    Throw New InvalidOperationException("Unable to load query.", ex)
                End Try
            Else
                Throw New FileNotFoundException("The specified query definition file was not found.", Path.Combine(QueryFilePath, QueryFileName))
            End If
        End Sub

        Public Sub LoadQueryDefinition(ByRef QueryDef As String)
            _queryLoaded = False
            ' Nothing and empty strings are rejected. Parse and load failures, except
            ' InvalidExpressionException, come back as ArgumentException with the cause as inner
            ' exception.
            If Len(QueryDef) > 0 Then
                Try
                    Dim QueryDefDoc As New XmlDocument
                    QueryDefDoc.XmlResolver = Nothing
                    QueryDefDoc.LoadXml(QueryDef)
                    LoadQueryDefinition(QueryDefDoc)
                Catch ex As InvalidExpressionException
                    Throw ex
                Catch ex As Exception
                    Throw New ArgumentException("Unable to successfully parse valid XML for building the query. See InnerException Info for more details.", ex)
                End Try
            Else
                Throw New ArgumentException("Query construction failed. Parameter must contain a valid XML Query generated from SQLDesigner.", "QueryDef")
            End If
        End Sub

        Public Sub LoadQueryDefinition(ByRef QueryDefDoc As XmlDocument)

            'Var to store error collection
            Dim QueryError As QueryInvalidDefinitionEventArgs = Nothing

            Dim OldSelectGUI As ISQLGUI = _SelectGUI
            Dim OldCriteriaGUI As ISQLGUI = _CriteriaGUI

            _queryLoaded = False

            ' Detaching both panels first makes the reassignment at the end rebuild their UI
            ' objects for the newly loaded lists, because the setter acts only on a change of
            ' instance.
            GUI(PanelModes.Criteria) = Nothing
            GUI(PanelModes.ReturnSet) = Nothing

            ' Parse the query and re-acquire the conditions
            ' First, reset everything
            If _selectList IsNot Nothing Then _selectList.Clear()
            If _whereList IsNot Nothing Then _whereList.Remove()
            If _paramsList IsNot Nothing Then
                _paramsList.ClearChildren()
                _paramsList.ClearUI()
                _paramsList = Nothing
            End If

            'Start at the root of the XML response doc
            Dim i As Integer = 0
            ' The root is the second node only when the document holds exactly a declaration and
            ' one element. Any other layout takes the first node.
            If QueryDefDoc.ChildNodes.Count = 2 AndAlso QueryDefDoc.ChildNodes(0).NodeType = XmlNodeType.XmlDeclaration Then i = 1
            Dim oRoot As XmlNode = QueryDefDoc.ChildNodes(i)
            If oRoot.Attributes.GetNamedItem("QueryName") IsNot Nothing Then
                _queryName = oRoot.Attributes.GetNamedItem("QueryName").Value
            End If
            If oRoot.Attributes.GetNamedItem("SchemaGUID") IsNot Nothing Then
                _schemaIDUsed = oRoot.Attributes.GetNamedItem("SchemaGUID").Value
            End If
            If oRoot.Attributes.GetNamedItem("QueryGUID") IsNot Nothing Then
                _queryGUID = oRoot.Attributes.GetNamedItem("QueryGUID").Value
            End If

            If oRoot.Attributes.GetNamedItem("SchemaVer") IsNot Nothing Then
                _schemaVersionUsed = CInt(oRoot.Attributes.GetNamedItem("SchemaVer").Value)
            End If
            ' The loop asks the host until the supplied schema's SchemaGUID matches the file. Each
            ' round, the handler must either cancel or supply a schema, tried as a schema object,
            ' a file path, then XML. Supplying none of them throws.
            Dim SchemaMatched As Boolean
            'Attach our schema and get the configuration from there.
            While (Me._schema Is Nothing OrElse _schemaIDUsed <> _schema.SchemaGUID) And Not SchemaMatched
                Dim SchemaInfo As New QuerySchemaEventInfo
                SchemaInfo.SchemaGUIDRequested = oRoot.Attributes.GetNamedItem("SchemaGUID").Value
                RaiseEvent QuerySchemaNeeded(Me, SchemaInfo)
                If SchemaInfo.Cancel = True Then
                    SchemaMatched = True
                    Throw New InvalidOperationException("Query Load Aborted. The host application cancelled the load request when asked to supply the query's schema.")
                End If

                If SchemaInfo.Schema IsNot Nothing Then
                    Me._schema = SchemaInfo.Schema
                ElseIf Len(SchemaInfo.SchemaFilePath) > 0 Then
                    Me._schema = New cSchema(SchemaInfo.SchemaFileName, SchemaInfo.SchemaFilePath)
                ElseIf Len(SchemaInfo.SchemaXML) > 0 Then
                    Me._schema = New cSchema(SchemaInfo.SchemaXML)
                Else
                    Throw New InvalidOperationException("Query Load Aborted. No schema was supplied in response to the cQuery.SchemaNeeded event.")
                End If

                'Make sure that the schema gets loaded.
                Me._schema.GlobalSettingsLoaded()
            End While

            'ExtProps can't be lazy loaded, as the query stream (serialized in Mongo) may contains none custom props, 
            'that the current client may not be aware off.  We need to load them all as soon as the Query and its schema is loaded.
            'They may not be used right away, but an implementor that serializes the query def to e.g. Mongo, will break data 
            'if we don't load and resave, or provide a way to MneElement through the properties and drop them in.
            _ExtProps = New QueryExtendedProperties(Me, oRoot)


            'Get the execution modifiers
            Dim oTopN As XmlNodeList = QueryDefDoc.SelectNodes("/Query/Top")
            Dim oResultGroup As XmlNodeList = QueryDefDoc.SelectNodes("/Query/ResultGrouping")
            If oTopN.Count = 1 Then
                'top is a string (we allow %)
                Me.Top = oTopN(0).InnerText
            End If

            ' ResultGrouping is stored as the enum's integer value and converted back here.
            If oResultGroup.Count = 1 Then
                'ResultGrouping Group Behavior (distinct, all row, aggregated)
                Me.ResultGrouping = CType(oResultGroup(0).InnerText, ResultGroupingTypes)
            End If

            'Instantiate our select list if we get here
            If _selectList Is Nothing Then _selectList = New cReturnFields(Me)

            'Get the Select
            Dim oNodesSel As XmlNodeList = QueryDefDoc.SelectNodes("/Query/Select/*")
            Dim oNode As XmlNode
            If oNodesSel.Count > 0 Then

                Dim FunctionsInSelect As Boolean
                ' Adds one DBNull placeholder per select node. Slots still holding DBNull after
                ' all return fields are built are removed below.
                For si As Integer = 0 To oNodesSel.Count - 1
                    _selectList.SortOrderCollection.Add(DBNull.Value)
                Next
                For Each oNode In oNodesSel

                    Try
                        Dim rf As New cReturnField(oNode, Me, _selectList) 'We know the order here already, so we dont even need to pass it.
                        If rf.ReturnsAggregate Then
                            FunctionsInSelect = True
                        End If
                    Catch ex As Exception
                        ' A bad return field is logged and skipped so the remaining fields still
                        ' load. The collected errors abort the load further down.
                        Call BuildErrorLog(Nothing, ex, True, QueryError)
                        Continue For
                    End Try
                Next
                ' A definition with aggregated return fields is loaded in GroupBy mode, whatever
                ' ResultGrouping was stored.
                If FunctionsInSelect AndAlso ResultGrouping <> ResultGroupingTypes.GroupBy Then

                    ResultGrouping = ResultGroupingTypes.GroupBy
                End If
                ' Runs backwards so RemoveAt does not shift slots not yet checked.
                For si As Integer = oNodesSel.Count - 1 To 0 Step -1
                    If _selectList.SortOrderCollection.Item(si) Is DBNull.Value Then
                        _selectList.SortOrderCollection.RemoveAt(si)
                    End If
                Next
            End If

            'Get the WHERE
            Dim oNodesWhere As XmlNodeList = QueryDefDoc.SelectNodes("/Query/Where/*")
            If oNodesWhere.Count > 0 Then
                ' A Where section whose first element is a conditiongroup is built as the whole
                ' tree. Otherwise each child element is added under a new root group.
                If oNodesWhere(0).LocalName.ToLower = "conditiongroup" Then
                    'starts at top level for root
                    _whereList = New cConditionGroup(oNodesWhere(0), Me, Nothing, ConditionsModes.WhereClause)
                Else
                    _whereList = New cConditionGroup(Me, Nothing, ConditionsModes.WhereClause)
                    For Each oNode In oNodesWhere
                        Try
                            Call BuildConditionGroup(oNode, _whereList)
                        Catch ex As Exception
                            Call BuildErrorLog(Nothing, ex.Message, True, QueryError)
                        End Try
                    Next
                End If
            Else
                _whereList = New cConditionGroup(Me, Nothing, ConditionsModes.WhereClause)
            End If

            ' Get the Schema Parameters
            Dim oNodesParams As XmlNodeList = QueryDefDoc.SelectNodes("/Query/SchemaParameters/*")
            If oNodesParams.Count > 0 Then
                _paramsList = New cConditionGroup(oNodesParams(0), Me, Nothing, ConditionsModes.Parameters)
            Else
                _paramsList = New cConditionGroup(Me, Nothing, ConditionsModes.Parameters)
            End If

            'Build Custom Compare Types
            Dim oNodesCompTypes As XmlNodeList = QueryDefDoc.SelectNodes("/Query/CustomComparisonTypes/*")
            If oNodesCompTypes IsNot Nothing AndAlso oNodesCompTypes.Count = 1 Then
                'The custom comparison types contained in the query definition
                'are appended to the schema's comparison types.

                'Loop through the Custom Comparison Types and add them
                For Each oNode In oNodesCompTypes
                    Try
                        Me._schema.ComparisonTypes.Add(oNode)
                    Catch ex As Exception
                        Call BuildErrorLog(Nothing, ex.Message, True, QueryError)
                    End Try
                Next
            End If


            ' Element errors are collected and thrown together after parsing. The throw comes
            ' before _queryLoaded is set and before the panels are reattached, so a failed load
            ' leaves the query unloaded and detached from its panels.
            If QueryError IsNot Nothing Then
                'Tell this to the caller with an exception
                Throw New Exception(String.Format("The query encountered {0} errors whilst loading. The Errors were: {1}", _
                                                    QueryError.Count.ToString, vbCrLf & QueryError.ToString))
            End If

            ' The query counts as loaded only after every section parsed without errors.
            _queryLoaded = True

            'Always reset Criteria and Return Set to the Pre-Load Values.
            GUI(PanelModes.Criteria) = OldCriteriaGUI
            GUI(PanelModes.ReturnSet) = OldSelectGUI

            RaiseEvent QueryLoaded(Me, EventArgs.Empty)

            Return

        End Sub

        ''' <summary>
        ''' Unknown element names are ignored, and a condition without a resolved field is dropped.
        ''' </summary>
        Private Sub BuildConditionGroup(ByVal ParentNode As XmlNode, ByVal ParentGroup As cConditionGroup)
            '
            ' Builds a condition Group, and recurses with calls back into this routine.
            '
            Dim objCondition As IConditionEngine

            Select Case LCase(ParentNode.LocalName)
                Case "conditiongroup"
                    objCondition = New cConditionGroup(ParentNode, Me, ParentGroup, ConditionsModes.WhereClause)
                    ParentGroup.AddCondition(CType(objCondition, cConditionGroup))

                Case "condition"
                    objCondition = New cCondition(ParentNode, Me, ParentGroup)
                    If CType(objCondition, cCondition).ComparisonField IsNot Nothing Then ParentGroup.AddCondition(CType(objCondition, cCondition))
                Case Else
                    Exit Sub
            End Select
        End Sub

        <Obsolete("This function may no longer be needed.", False)>
        Private Sub ResetCollections()
            '
            ' Empties the collections on the query object.
            '
            If (_schema IsNot Nothing) AndAlso _schema.GlobalSettingsLoaded Then
                ' Select (Return field) group.
                Dim i As Integer
                For i = _selectList.Count - 1 To 0 Step -1
                    _selectList.Remove(_selectList.Item(i))
                Next i

                ' Where (condition) Group.
                ResetWhereCollection(_whereList)

                ' Schema Parameter Values Group
                ResetWhereCollection(_paramsList)
            End If
        End Sub

        Private Sub ResetWhereCollection(ByVal Group As cConditionGroup)
            '
            ' Called from the ResetCollections sub.  Handles recursive clearing of conditions.
            '
            Dim i As Integer
            ' Runs backwards so deleting a child does not shift the ones still to visit. Nested
            ' groups are emptied before they are deleted.
            For i = Group.ChildCount - 1 To 0 Step -1
                If TypeOf Group.ChildCondition(i) Is cConditionGroup Then ResetWhereCollection(Group.ChildCondition(i))
                Group.DeleteCondition(Group.ChildCondition(i))
            Next i
        End Sub

        Public Function SaveQueryDefinition() As String
            'Save our XML defined query to a string, so that it may be re-loaded

            Dim sbSerializedQueryDef As StringBuilder
            Dim objQueryWriter As XmlTextWriter = Nothing

            Try
                sbSerializedQueryDef = New StringBuilder

                '
                ' Create an XMLTextWriter and connect it to a StringWriter stream
                ' so that it writes to a string.
                '
                objQueryWriter = New XmlTextWriter(New StringWriter(sbSerializedQueryDef))

                ' Tab-indented, one tab per nesting level.
                objQueryWriter.Formatting = Formatting.Indented
                objQueryWriter.Indentation = 1
                objQueryWriter.IndentChar = Chr(9)

                ' Write out the XML...
                ' Start the XML query.

                If _queryLoaded Then

                    With objQueryWriter
                        'Query Properties

                        .WriteStartElement("Query")
                        .WriteAttributeString("QueryName", _queryName)
                        ' Written through QueryGUID rather than the field, so a query without a
                        ' GUID gets a new one written.
                        .WriteAttributeString("QueryGUID", Me.QueryGUID)
                        .WriteAttributeString("SchemaGUID", SchemaID)
                        .WriteAttributeString("SchemaVer", SchemaVersion.ToString)

                        ExtendedProperties.ToXML(objQueryWriter)

                        ' Top is always written, as "All" when unlimited; the Top setter
                        ' normalises it again on load.
                        .WriteElementString("Top", Top)

                        .WriteElementString("ResultGrouping", CInt(Me.ResultGrouping).ToString)

                        'Save the select
                        If _selectList.Count > 0 Then
                            ' Empty sections are not written. Loading creates empty root groups
                            ' when Where or SchemaParameters is missing.
                            .WriteStartElement("Select")
                            _selectList.ToXML(objQueryWriter)
                            .WriteEndElement()
                        End If

                        ' Save the where
                        If _whereList.ChildCount > 0 Then

                            .WriteStartElement("Where")
                            _whereList.ToXML(objQueryWriter)
                            .WriteEndElement()
                        End If

                        If _paramsList.ChildCount > 0 Then
                            .WriteStartElement("SchemaParameters")
                            _paramsList.ToXML(objQueryWriter)
                            .WriteEndElement()
                        End If

                        ' End the XML.
                        .WriteEndElement()
                    End With

                    'Query has now been saved
                    NeedsSaving = False

                    ' Return the output
                    Return sbSerializedQueryDef.ToString()
                Else
                    ' A query that is not loaded serialises to an empty string.
                    Return String.Empty
                End If
            Finally
                If objQueryWriter IsNot Nothing Then
                    objQueryWriter.Close()
                    objQueryWriter = Nothing
                End If
                sbSerializedQueryDef = Nothing
            End Try
        End Function

        Public Sub RefreshSchemaParameters()
            'This addresses the problem described in bug #10:FR Live programmability of schema parameters
            'Basically it rebuild the ConditionGroup object that contains schemaparameter values on the live query 
            'object to purge and then rebuild it if needed.

            'Let's get a list of tables that already have parameters assigned to fields
            'That can be used to determine which fields we need an entry for
            Dim RequiredParams As New List(Of cField)
            Dim ParamNames As New List(Of String)
            For Each tbl As cTable In Me.GetReferencedTables(True, True)
                Dim fl As List(Of cField) = tbl.GetParameterFields
                For Each fld As cField In fl
                    If Not String.IsNullOrEmpty(fld.FieldName) Then
                        ' Parameter fields are deduplicated by lower-cased field name, so
                        ' same-named parameters on several tables share one condition.
                        If Not ParamNames.Contains(fld.FieldName.ToLowerInvariant) Then
                            RequiredParams.Add(fld)
                            ParamNames.Add(fld.FieldName.ToLowerInvariant)
                        End If
                    End If
                Next
            Next
            'Let's find out what parameter fields we have, that need to be purged.
            If _paramsList IsNot Nothing Then
                ' Deletions are gathered first because deleting inside the For Each would change
                ' ChildConditions while it is being enumerated.
                Dim DeleteList As New List(Of cCondition)
                For Each c As cCondition In _paramsList.ChildConditions
                    If Not RequiredParams.Contains(c.ComparisonField) Then
                        DeleteList.Add(c)
                    End If
                Next
                For Each c As cCondition In DeleteList
                    _paramsList.DeleteCondition(c)
                Next
                'Next, we remove all that already have parameter values, but should stay, from our RequiredParams list
                For Each c As cCondition In _paramsList.ChildConditions
                    RequiredParams.Remove(c.ComparisonField)
                Next

                'Then add new ones for those that are still required:
                'This will destroy any custom value assignment that was done onto parameter conditions.
                If _paramsList.UIObject Is Nothing AndAlso RequiredParams.Count > 0 Then
                    ' The parameter UI group is created before conditions are added when it did
                    ' not exist. It is cleared when no parameter is left.
                    _paramsList.CreateUIObjects(True)
                ElseIf _paramsList.UIObject IsNot Nothing AndAlso RequiredParams.Count = 0 AndAlso _paramsList.ChildCount = 0 Then
                    _paramsList.ClearUI()
                End If
                ' New parameter conditions start as "equals" with no value.
                For Each fld As cField In RequiredParams
                    Dim cnd As New cCondition(Me, Me._paramsList)
                    cnd.ComparisonField = fld
                    cnd.ComparisonTypeName = "equals"
                    Me._paramsList.AddCondition(cnd)
                Next

            End If

        End Sub

#Region " Clear Aggregation Functions "

        Public Sub ClearAllAggregation()

            ClearReturnSetAggregation()
            ClearCriteriaAggregation()
        End Sub

        ''' <summary>
        ''' Recurses into nested groups so aggregation is cleared at every depth.
        ''' </summary>
        Private Sub _ClearCriteriaAggregation(ByVal ConditionGroup As cConditionGroup)

            If ConditionGroup IsNot Nothing Then

                For Each oCnd As IConditionEngine In ConditionGroup.ChildConditions
                    If TypeOf (oCnd) Is cCondition Then
                        If CType(oCnd, cCondition).AggregationType <> AggregateFunctions.None Then
                            CType(oCnd, cCondition).AggregationType = AggregateFunctions.None
                        End If
                    Else
                        _ClearCriteriaAggregation(CType(oCnd, cConditionGroup))
                    End If
                Next
            End If
        End Sub

        Public Sub ClearCriteriaAggregation()
            _ClearCriteriaAggregation(_whereList)
        End Sub

        Public Sub ClearReturnSetAggregation()

            If _selectList IsNot Nothing Then
                For Each oRF As cReturnField In _selectList
                    If oRF.AggregationType <> AggregateFunctions.None Then
                        oRF.AggregationType = AggregateFunctions.None
                    End If
                Next
            End If
        End Sub

#End Region

        Public Sub SaveQueryDefinition(ByVal FileName As String, ByVal Path As String)
            'Save our XML defined query to a file, so that it may be re-loaded

            Dim objWriter As StreamWriter = Nothing

            ' A query that is not loaded writes no file at all.
            If _queryLoaded Then

                Try
                    objWriter = New StreamWriter(System.IO.Path.Combine(Path, FileName))
                    ' Write the XML to the output stream.
                    objWriter.Write(SaveQueryDefinition())

                    'Query has now been saved
                    NeedsSaving = False
                Catch ex As Exception
                    Throw New Exception("Unable to save the Query to the specified file.", ex)
                Finally
                    If objWriter IsNot Nothing Then
                        objWriter.Close()
                        objWriter = Nothing
                    End If
                End Try
            End If
            Return
        End Sub

#End Region


        ' -------------------------------------------------------------------------------------------
        '
        ' Shared and Friend Functions
        '
        ' -------------------------------------------------------------------------------------------

#Region " Shared and Friend Declarations "

        Private Shared Sub BuildErrorLog(ByVal ObjectInError As IEngineObject, _
                                         ByVal ErrorDescription As String, _
                                         ByVal ErrorIsFatal As Boolean, _
                                         ByRef ErrorLog As QueryInvalidDefinitionEventArgs)
            BuildErrorLog(ObjectInError, New Exception(ErrorDescription), ErrorIsFatal, ErrorLog)
        End Sub
        Private Shared Sub BuildErrorLog(ByVal ObjectInError As IEngineObject, _
                                         ByVal ErrorToLog As Exception, _
                                         ByVal ErrorIsFatal As Boolean, _
                                         ByRef ErrorLog As QueryInvalidDefinitionEventArgs)

            ' The log is created on the first error, so callers read Nothing as "no errors".
            If ErrorLog Is Nothing Then ErrorLog = New QueryInvalidDefinitionEventArgs

            ErrorLog.Add(New QueryInvalidDefinitionEventArgs.ErrorItems(ObjectInError, ErrorToLog, ErrorIsFatal))
        End Sub

#End Region

        ' -------------------------------------------------------------------------------------------
        '
        ' Shared and Friend Functions
        '
        ' -------------------------------------------------------------------------------------------

#Region " Shared Friend Function "

        ''' <summary>
        ''' Goes through all the collections attached to a schema table and instantiates the matching UI element attached to the query.
        ''' </summary>
        ''' <param name="panel"></param>
        ''' <remarks></remarks>
        Private Sub CreateUIObjects(ByVal panel As ISQLGUI)

            ' Create the GUI objects so that the GUI can display them as required.
            ' This will go through whereList and paramsList (NOT selectList)

            If panel.PanelMode = PanelModes.Criteria Then
                ' The criteria panel shows both conditions and schema parameters, and the
                ' parameter group gets UI objects only when it has children. Any other panel mode
                ' builds the return set.
                If _whereList IsNot Nothing Then
                    _whereList.CreateUIObjects(True)
                End If
                If _paramsList IsNot Nothing AndAlso _paramsList.ChildCount > 0 Then
                    _paramsList.CreateUIObjects(True)
                End If
            Else
                If _selectList IsNot Nothing Then
                    _selectList.CreateUIObjects()
                End If
            End If
        End Sub

        ''' <summary>
        ''' True when every bit of IsThisPart is set in the mask; SelectPart, for example, is part
        ''' of AllParts.
        ''' </summary>
        Private Function ISSQLPart(ByVal IsThisPart As SQLParts, ByVal InThisPart As SQLParts) As Boolean
            '
            ' Routine determines if a specified SQLPart is represented in the SQLParts mask passed to the Sub.
            '
            Return (InThisPart And IsThisPart) = IsThisPart
        End Function

        ''' <summary>
        ''' Returns False only when the handler cancels. A missing handler, an exception in the
        ''' handler, or an unhandled prompt is logged as fatal and generation continues, so SQL
        ''' reports the errors afterwards.
        ''' </summary>
        Private Function CheckFieldsForUserPrompt(ByRef ErrLog As QueryInvalidDefinitionEventArgs) As Boolean
            Try
                'First check if the query has conditions with user prompted values
                If WhereConditions?.HasChildenWithUserPrompt OrElse SchemaParameterValues?.HasChildenWithUserPrompt Then
                    'SelectList should be allowed to use those functions with or without Select Having

                    Dim Args As New QueryUserInputEventArgs(Me._whereList, Me._paramsList)
                    If Not QueryNeedsUserInputEvent Is Nothing Then
                        Try
                            RaiseEvent QueryNeedsUserInput(Me, Args)
                        Catch Ex2 As Exception
                            BuildErrorLog(Nothing, "There was an exception in the handling of QueryNeedsUserInput.", True, ErrLog)
                        End Try
                        If Args.Handled = False Then
                            BuildErrorLog(Nothing, "This query needs user supplied values which were not supplied. Query aborted.", True, ErrLog)
                        End If
                        If Args.Cancel Then Throw New SQLGenerationAbortedException("Prompt was canceled.")

                    Else
                        BuildErrorLog(Nothing, "This query needs user supplied values, However, the cQuery.QueryNeedsUserInput " & _
                          "Event was not subscribed to. Query aborted.", True, ErrLog)
                    End If
                End If

                Return True
            Catch ex As SQLGenerationAbortedException
                Return False
            End Try

        End Function

        Private Sub GenSQLSelect(ByRef sqls As StringBuilder, _
                                 ByRef ErrLog As QueryInvalidDefinitionEventArgs)
            '
            ' Builds the field selection / record set part of the SQL,
            ' with support for query grouping and aggregation.
            '
            Try

                Dim bAddedItem As Boolean
                Dim iTotalSelectItems As Int32
                Dim i As Int32

                ' Return fields are visited from last to first and appended in that order. Each
                ' problem field is logged as non-fatal, left out, and shown as invalid.
                For i = _selectList.Count - 1 To 0 Step -1
                    Try
                        If _selectList.Item(i).Field IsNot Nothing Then
                            If _selectList.Item(i).Field.Table IsNot Nothing Then
                                If _selectList.Item(i).Field.AvailInReturnSet Then
                                    If Not _selectList.Item(i).DuplicateFieldName Then
                                        sqls.Append(_selectList.Item(i).ToSQL).Append(", ")
                                        iTotalSelectItems += 1
                                        If _selectList.Item(i).uiobject IsNot Nothing Then _selectList.Item(i).uiobject.ShowAsInvalid = False
                                        bAddedItem = True
                                    Else
                                        'Check Duplicate
                                        Call BuildErrorLog(_selectList.Item(i), "Two or more return fields have the same name.", False, ErrLog)
                                        If _selectList.Item(i).uiobject IsNot Nothing Then _selectList.Item(i).uiobject.ShowAsInvalid = True
                                        bAddedItem = False
                                    End If
                                Else
                                    Call BuildErrorLog(_selectList.Item(i), "The specified return field is no longer available for output in the schema definition.", False, ErrLog)
                                    'that bit has been removed from SQL select but we want to flag it for the user.
                                    If _selectList.Item(i).uiobject IsNot Nothing Then _selectList.Item(i).uiobject.ShowAsInvalid = True
                                    bAddedItem = False
                                End If
                            Else
                                Call BuildErrorLog(_selectList.Item(i), "The return field no longer exists in the schema.", False, ErrLog)
                                'that bit has been removed from SQL select but we want to flag it for the user.
                                If _selectList.Item(i).uiobject IsNot Nothing Then _selectList.Item(i).uiobject.ShowAsInvalid = True
                                bAddedItem = False
                            End If
                        Else
                            Call BuildErrorLog(_selectList.Item(i), "A return field entry does not specify a field.", False, ErrLog)
                            'that bit has been removed from SQL select but we want to flag it for the user.
                            If _selectList.Item(i).uiobject IsNot Nothing Then _selectList.Item(i).uiobject.ShowAsInvalid = True
                            bAddedItem = False
                        End If
                    Catch ex As Exception
                        Call BuildErrorLog(_selectList.Item(i), New Exception("The return field specification is invalid.", ex), True, ErrLog)
                        bAddedItem = False
                    End Try

                    If bAddedItem = False Then
                        If _selectList.Item(i).uiobject IsNot Nothing Then _selectList.Item(i).uiobject.ShowAsInvalid = True
                        Dim str As String = _selectList.Item(i).ToSQL
                    End If
                Next i

                ' The trailing ", " becomes a space; with no usable field the list becomes "*".
                If iTotalSelectItems > 0 Then
                    sqls.Remove(sqls.Length - 2, 2).Append(" ") ' Get rid of the last delimiter
                Else
                    sqls.Append("*").Append(" ")
                End If
            Catch ex As Exception
                Call BuildErrorLog(Nothing, New Exception("Unknown error building SQL Select statement.", ex), True, ErrLog)
            End Try
        End Sub

        Private Sub GenSQLFrom(ByRef sqls As StringBuilder, ByVal paramsList As cConditionGroup, _
                                           ByRef ErrLog As QueryInvalidDefinitionEventArgs)
            '
            ' Emits the table specifications and join requirements to the SQL.
            '
            Dim iRootTable As cTable = Nothing

            Try
                ' Enumerate all of the tables required in the output as they appear in the select list.

                For Each oRF As cReturnField In _selectList
                    ' Only tables of fields available in the return set count, so fields left out
                    ' of the SELECT do not pull in their table.
                    If oRF.Field IsNot Nothing AndAlso oRF.Field.Table IsNot Nothing AndAlso oRF.Field.AvailInReturnSet Then
                        If _tableDic.Contains(oRF.Field.Table) = False Then _tableDic.Add(oRF.Field.Table)
                    End If
                Next

                ' Do the same thing for the items that appear in the Where List.
                Dim bRecFunctionReturn As Boolean
                ' Tables of valid conditions are added too, so a table used only in the WHERE
                ' clause is still joined.
                If _whereList.ChildCount > 0 Then
                    bRecFunctionReturn = RecurseConditionsForTableList(_whereList, _tableDic, ErrLog)
                Else
                    'If there are no conditions, then there is no requirement to enumerate the tables.
                    bRecFunctionReturn = True
                End If

                ' Only do if the recursive table build returned correctly.
                If bRecFunctionReturn = False Then Exit Sub

                ' Now, select out the table objects. We need to pick out the first table in the schema tree
                ' of the select items, or if there aren't any, the first table of the sub schema.

                If _tableDic.Count > 0 Then
                    ' BuildRelationsSQL relies on this object being a Root table, this is flawed due to a possible disconnected tree
                    iRootTable = DirectCast(_tableDic(0), cTable)
                Else
                    ' With no referenced tables, the first schema table becomes the FROM table,
                    ' matching the "*" select list.
                    If _schema.Tables.Count > 0 Then
                        iRootTable = _schema.Tables.Item(0)
                    End If
                End If

                ' Build the recursive relationship tables. At this point, we are
                ' starting to apply filtering - if the table isn't required, then
                ' it won't make it into the SQL.
                sqls.Append(iRootTable.ActualTableNameWithDelimiters(paramsList, ErrLog)).Append(" ")
                ' The root is removed from the pending list before joins are built, so it is not
                ' joined to itself.
                If _tableDic.Contains(iRootTable) Then _tableDic.Remove(iRootTable)
                ' The alias is written when it differs from the table name, ignoring case and
                ' surrounding spaces, or when the table is not a plain table.
                If iRootTable.ActualTableName.ToLower.Trim <> iRootTable.AliasName.ToLower.Trim OrElse iRootTable.TableType <> TableTypes.Table Then sqls.Append(DBDelim(iRootTable.AliasName, True, False)).Append(" ")
                Debug.WriteLineIf(_TraceRelations, ">>>>>>>>>>> SQLDesigner: Starting Relationship Tree Recursion")
                BuildRelationSQL(iRootTable, paramsList, sqls, ErrLog)

                ' Now there may be some tables in the Table Dictionary that are 
                ' isolated from the select items or the root table that still
                ' need to be emitted. First check for that.
                If _tableDic.Count > 0 Then
                    ' Tables not reached through any relation are appended separated by commas,
                    ' which the database treats as a cross join.
                    Do Until _tableDic.Count = 0
                        sqls.Append(", ")

                        Dim iTable As cTable = CType(_tableDic(0), cTable)
                        sqls.Append(iTable.ActualTableNameWithDelimiters(paramsList, ErrLog)).Append(" ")
                        If iTable.ActualTableName.ToLower.Trim <> iTable.AliasName.ToLower.Trim OrElse iTable.TableType <> TableTypes.Table Then sqls.Append(DBDelim(iTable.AliasName, True, False)).Append(" ")

                        _tableDic.Remove(iTable)
                    Loop
                End If

            Catch ex As Exception
                Call BuildErrorLog(Nothing, New Exception("Unidentified error building FROM expression.", ex), True, ErrLog)
            End Try

        End Sub

        Public Function GetReferencedTables(ByVal fromSelect As Boolean, ByVal fromConditions As Boolean) As List(Of cTable)
            Dim result As New List(Of cTable)

            If fromSelect AndAlso _selectList IsNot Nothing Then
                ' Enumerate all of the tables required in the output as they appear in the select list.
                For Each oRF As cReturnField In _selectList
                    If oRF.Field IsNot Nothing AndAlso oRF.Field.Table IsNot Nothing AndAlso oRF.Field.AvailInReturnSet Then
                        If result.Contains(oRF.Field.Table) = False Then result.Add(oRF.Field.Table)
                    End If
                Next
            End If

            ' Do the same thing for the items that appear in the Where List
            If fromConditions AndAlso _whereList IsNot Nothing Then
                Dim wlTables As New GenericCollection
                ' Errors found while collecting condition tables are discarded here. Condition
                ' tables are appended without checking against the select tables, so a table can
                ' appear twice in the result.
                RecurseConditionsForTableList(_whereList, wlTables, New QueryInvalidDefinitionEventArgs)

                For Each t As cTable In wlTables
                    result.Add(t)
                Next
            End If

            Return result

        End Function
        ''' <summary>
        ''' Recursive function that builds a list of tables that are in the condition set.
        ''' </summary>
        ''' <param name="ConditionObject"></param>
        ''' <param name="TableList"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function RecurseConditionsForTableList(ByVal ConditionObject As IConditionEngine, ByVal TableList As GenericCollection, _
                                                       ByRef ErrLog As QueryInvalidDefinitionEventArgs) As Boolean
            Dim objCondition As cCondition
            If TypeOf ConditionObject Is cCondition Then
                ' If the condition object is "Valid", add its table to the table list.

                objCondition = DirectCast(ConditionObject, cCondition)
                ' A condition whose field has lost its table is a fatal error and fails the whole
                ' list. Invalid conditions are skipped without failing it.
                If objCondition.ComparisonField IsNot Nothing Then
                    If objCondition.ComparisonField.Table Is Nothing Then
                        objCondition.uiobject.ShowAsInvalid = True
                        Call BuildErrorLog(objCondition, "The criteria field no longer exists in the schema.", True, ErrLog)
                        Return False
                    Else
                        If objCondition.IsConditionValid Then
                            If TableList.Contains(objCondition.ComparisonField.Table) = False Then
                                TableList.Add(objCondition.ComparisonField.Table)
                            End If
                        End If
                        Return True
                    End If
                End If
                Return True
            ElseIf TypeOf ConditionObject Is cConditionGroup Then
                Dim bCheck As Boolean

                bCheck = True
                For Each iCond As IConditionEngine In CType(ConditionObject, cConditionGroup).ChildConditions
                    ' Uses And rather than AndAlso, so every child is visited even after a failure
                    ' and all tables and errors are collected.
                    bCheck = (bCheck And RecurseConditionsForTableList(iCond, TableList, ErrLog))
                Next
                Return bCheck
            End If
        End Function

        Private Function BuildRelationSQL(ByVal tbl As cTable, ByVal schemaParams As cConditionGroup, ByVal sqls As StringBuilder, _
                                          ByRef ErrLog As QueryInvalidDefinitionEventArgs) As Boolean
            Return BuildRelationSQL(tbl, schemaParams, sqls, ErrLog, Nothing)
        End Function
        ''' <summary>
        ''' Walks the relation graph depth-first from tbl, children first and then parents.
        ''' RecursedFrom keeps it from walking back along the relation it came through.
        ''' </summary>
        Private Function BuildRelationSQL(ByVal tbl As cTable, ByVal schemaParams As cConditionGroup, ByVal sqls As StringBuilder, _
                                          ByRef ErrLog As QueryInvalidDefinitionEventArgs, ByVal RecursedFrom As cTable) As Boolean
            '
            ' Repeatedly calls the JOINTOSQL routine of the cRelation class. Also emits the appropriate condition relationship
            ' where a many to many JOIN is required.
            '
            ' This function recurses twice - if it gets its args by reference, it could probably be done in a single recursion,
            ' but it would require a code rewrite as handling one tree has an effect on the other.
            '
            Dim TrackString As String
            If _TraceRelations Then
                If RecursedFrom IsNot Nothing Then
                    TrackString = RecursedFrom.ActualTableName & " (Alias:" & RecursedFrom.AliasName & ")"
                Else
                    TrackString = "(No Parent)"
                End If
                Debug.WriteLine(String.Format(">BuildRelations on '{0}', from parent {1}.", tbl.ActualTableName & " (Alias:" & tbl.AliasName & ")", TrackString))
                Debug.Indent()
            End If

            Dim bAppended As Boolean

            Try
                ' Emit the child relations with the table to the GenericCollection
                For Each childRel As cRelation In tbl.ChildRelations
                    If childRel.ChildTable IsNot RecursedFrom Then
                        ' A relation is joined when it is mandatory, when its table is still
                        ' pending, or when the table is needed as a bridge to a pending or
                        ' mandatory table further on.
                        If childRel.MandatoryJoin OrElse _tableDic.Contains(childRel.ChildTable) OrElse TableNeededForJoin(childRel.ChildTable, tbl) Then
                            ' Emit the JOIN information to the sql
                            Debug.WriteLineIf(_TraceRelations, String.Format("*** Appending CHILD JOIN info for TBL {0}.", childRel.ChildTable.ActualTableName & " (Alias:" & childRel.ChildTable.AliasName & ")"))
                            ' The pending entry is removed right after the join is written, so no
                            ' later branch joins the same table again.
                            childRel.JoinToSQL(sqls, schemaParams, ErrLog)

                            ' Remove the table reference from the Dictionary.
                            If _tableDic.Contains(childRel.ChildTable) Then _tableDic.Remove(childRel.ChildTable)

                            'Deal with children that end up as part of a cycle.
                            bAppended = bAppended Or BuildRelationSQL(childRel.ChildTable, schemaParams, sqls, ErrLog, tbl)
                        End If
                    End If
                Next

                For Each parentRel As cRelation In tbl.ParentRelations
                    If parentRel.ParentTable IsNot RecursedFrom Then
                        If parentRel.MandatoryJoin OrElse _tableDic.Contains(parentRel.ParentTable) OrElse TableNeededForJoin(parentRel.ParentTable, tbl) Then
                            ' Emit the JOIN information to the sql
                            Debug.WriteLineIf(_TraceRelations, String.Format("*** Appending PARENT JOIN info for TBL {0}.", parentRel.ParentTable.ActualTableName & " (Alias:" & parentRel.ParentTable.AliasName & ")"))

                            parentRel.JoinToSQL(sqls, schemaParams, True, ErrLog)
                            If _tableDic.Contains(parentRel.ParentTable) Then _tableDic.Remove(parentRel.ParentTable)

                            'Deal with children that end up as part of a cycle.
                            bAppended = bAppended Or BuildRelationSQL(parentRel.ParentTable, schemaParams, sqls, ErrLog, tbl)
                        End If
                    End If
                Next
            Catch ex As Exception
                Call BuildErrorLog(Nothing, New Exception("Unidentified error building SQL JOINS.", ex), True, ErrLog)
            End Try

            If _TraceRelations Then Debug.Unindent()

            Return bAppended
        End Function

        ''' <summary>
        ''' Searches tbl's neighbours, except the one it came from, for a mandatory relation or a
        ''' pending table. It looks beyond a neighbour only when the relation counts add up to more
        ''' than one. Returns False when nothing is found.
        ''' </summary>
        Private Function TableNeededForJoin(ByVal tbl As cTable, ByVal ExcludeTablePath As cTable) As Boolean
            For Each oRel As cRelation In tbl.ParentRelations
                'If we traverse up a parent, the parent can't cycle back to the child
                If oRel.ParentTable IsNot ExcludeTablePath Then
                    'Does this parent need to be included?
                    If oRel.MandatoryJoin OrElse _tableDic.Contains(oRel.ParentTable) Then Return True

                    'If the parent has other relationships, 
                    'Or the child has other relationships
                    'it may open up and cycle, so we need to check for that
                    If oRel.ParentTable.ParentRelations.Count + oRel.ChildTable.ChildRelations.Count > 1 Then
                        If TableNeededForJoin(oRel.ParentTable, tbl) Then Return True
                    End If
                End If

            Next
            For Each oRel As cRelation In tbl.ChildRelations

                If oRel.ChildTable IsNot ExcludeTablePath Then
                    If oRel.MandatoryJoin OrElse _tableDic.Contains(oRel.ChildTable) Then Return True

                    If oRel.ParentTable.ParentRelations.Count + oRel.ChildTable.ChildRelations.Count > 1 Then
                        If TableNeededForJoin(oRel.ChildTable, tbl) Then Return True
                    End If
                End If
            Next
        End Function

        Private Function GenSQLCondition(ByVal ConditionPart As SQLParts, ByRef sqls As StringBuilder, ByVal cg As cConditionGroup, _
                                         ByRef ErrLog As QueryInvalidDefinitionEventArgs) As Boolean
            '
            ' Recursive routine takes the conditions in the condition Groups and emits the SQL.
            '
            Dim iCond As cCondition
            ' iLenDelta counts characters appended ahead of a nested group before it is known to
            ' produce anything: "AND " and "NOT " are 4, "OR " is 3, "( " is 2. They are taken off
            ' again if the group yields nothing.
            Dim iLenDelta As Int32
            Dim bFoundGoodCondition As Boolean = False
            ' A conjunction goes in front of an item only after an earlier item produced SQL, so
            ' the first emitted item never starts with AND or OR.
            For iCnt As Int32 = 0 To cg.ChildConditions.Count - 1
                ' set the uselike value
                Dim bUsesLike As Boolean = False
                Dim bGroupAppendedContent As Boolean = False
                If TypeOf (cg.ChildCondition(iCnt)) Is cConditionGroup Then
                    iLenDelta = 0

                    'Check for AND/OR

                    If bFoundGoodCondition Then
                        '...to be appended to a Valid Condition.

                        Select Case cg.GroupBehavior
                            Case GroupConjunctionTypes.AllConjunction, GroupConjunctionTypes.NotAllConjunction
                                sqls.Append("AND ")
                                iLenDelta += 4
                            Case GroupConjunctionTypes.AnyConjunction, GroupConjunctionTypes.NotAnyConjunction
                                sqls.Append("OR ")
                                iLenDelta += 3
                        End Select
                    End If

                    Select Case cg.GroupBehavior
                        Case GroupConjunctionTypes.NotAllConjunction, GroupConjunctionTypes.NotAnyConjunction
                            'Only need to count the machine parens here
                            sqls.Append("NOT ")
                            iLenDelta += 4
                    End Select

                    sqls.Append("( ")
                    iLenDelta += 2
                    'For a recursed condition group, pass true back only if the group was appended
                    bGroupAppendedContent = GenSQLCondition(ConditionPart, sqls, CType(cg.ChildCondition(iCnt), cConditionGroup), ErrLog)

                    ' A group counts as a good condition only when something inside it was
                    ' emitted, so empty groups leave no "( )" behind.
                    If bGroupAppendedContent Then
                        bFoundGoodCondition = True
                        sqls.Append(") ")
                        iLenDelta = 0
                    Else
                        ' The removal window ends one character before the end, so the builder
                        ' shrinks by exactly iLenDelta while the final space stays. For "AND ( "
                        ' appended after "x=1 ", the text returns to "x=1 ".
                        sqls.Remove(sqls.Length - 1 - iLenDelta, iLenDelta) 'One less - Get rid of the last delimiter
                        iLenDelta = 0
                    End If

                Else
                    iCond = CType(cg.ChildCondition(iCnt), cCondition)
                    ' Each condition is emitted in exactly one pass: non-aggregated ones for
                    ' WherePart, aggregated ones for HavingPart. SQL calls this method once per
                    ' clause over the same tree.
                    If iCond.IsConditionValid Then
                        ' Only output valid fields and conditions.
                        ' If we are in the where part of the statement,  then we only want to add nonaggregated conditions
                        ' If we are in a having part of the statement, then we only want to add aggregated conditions
                        If ((Not iCond.ReturnsAggregate) AndAlso ConditionPart = SQLParts.WherePart) OrElse _
                           (iCond.ReturnsAggregate AndAlso ConditionPart = SQLParts.HavingPart) Then

                            Dim SQLPart As String = BuildConditionPart(iCond, ErrLog, bUsesLike)
                            If SQLPart IsNot Nothing AndAlso SQLPart.Length > 0 Then
                                ' this "OR" or "AND" placement, in front of the condition, relies on the RETURN statement that prevents the LastIndexOf below
                                ' from returning a negative.  Better and more logical would be to do the trailing check that we do below for Condition Groups.
                                If bFoundGoodCondition Then
                                    Select Case cg.GroupBehavior
                                        Case GroupConjunctionTypes.AllConjunction, GroupConjunctionTypes.NotAllConjunction
                                            sqls.Append("AND ")
                                        Case GroupConjunctionTypes.AnyConjunction, GroupConjunctionTypes.NotAnyConjunction
                                            sqls.Append("OR ")
                                    End Select
                                End If

                                Select Case cg.GroupBehavior
                                    Case GroupConjunctionTypes.NotAllConjunction, GroupConjunctionTypes.NotAnyConjunction
                                        'Only need to count the machine parens here
                                        sqls.Append("NOT ")
                                        iLenDelta += 4
                                End Select

                                sqls.Append(SQLPart)
                                If bUsesLike Then
                                    ' The ESCAPE clause is added only when the schema declares an
                                    ' SQL-92 escape character.
                                    If cSchema.DatabaseEscapeCharType = DatabaseEscapeCharTypes.SQL92EscapeCharDeclared Then
                                        sqls.Append("ESCAPE '").Append(cSchema.DatabaseEscapeChar).Append("'").Append(" ")
                                    End If
                                End If
                                bFoundGoodCondition = True
                                If iCond.uiobject IsNot Nothing Then iCond.uiobject.ShowAsInvalid = False
                            End If

                        End If
                    Else
                        ' If the condition is invalid, raise an error.
                        If iCond.uiobject IsNot Nothing Then iCond.uiobject.ShowAsInvalid = True
                        ' Invalid conditions are marked in the UI and logged as non-fatal. With
                        ' IgnoreInvalidQueryElements set, the rest of the query is still
                        ' generated.
                        If iCond.ComparisonField Is Nothing Then
                            BuildErrorLog(iCond, "A criteria item has no field selected.", False, ErrLog)

                        ElseIf iCond.ComparisonType Is Nothing Then
                            BuildErrorLog(iCond, "criteria item has no comparison operator selected.", False, ErrLog)
                        Else
                            BuildErrorLog(iCond, "is invalid.", False, ErrLog)
                        End If

                    End If
                End If
            Next iCnt

            ' If all the conditions in the group have been rejected for some reason, then return false.
            Return bFoundGoodCondition
        End Function

        Private Function BuildConditionPart(ByVal cnd As cCondition, ByRef ErrLog As QueryInvalidDefinitionEventArgs, ByRef CndUsesLike As Boolean) As String
            '
            ' Takes the comparison / condition information
            ' and formats it into an SQL expression.
            ' Flags String comparisons that use LIKE, and fills in
            ' single and multiple values from the editor, prompts, fields and functions.
            '

            Dim SuppressQuotes As Boolean = False
            Dim SuppressEscape As Boolean = False
            Dim IsNullPrompt As Boolean = False
            Dim iLenDelta As Integer
            Dim iTrailLength As Integer
            Dim CndPVT As String() = Nothing ' Condition Process Value Text Array. Used to process each value object into an SQL Comparison String Later.
            'Condition Sql Array
            If cnd.ValueSourceType = ValueSourceTypes.FunctionResult Then
                ' Function results are fetched once per condition. They are reused for every
                ' numbered token and for the list token.
                Dim result As QueryFunctionResultEventArgs = ObtainFunctionResult(cnd)
                If result IsNot Nothing Then
                    CndPVT = result.ValuesArray
                    SuppressQuotes = result.SuppressQuotes
                    SuppressEscape = result.SuppressEscape
                    IsNullPrompt = result.isNull
                    ' The throw stops SQL generation for the whole query. The message is also
                    ' logged as fatal, so SQL cannot return a statement.
                    If result.failQuery Then
                        'Throw Exception automatically and block user generated function from impacting results.
                        Dim FailMessage As String = result.failQueryMessage
                        If String.IsNullOrEmpty(FailMessage) Then FailMessage = String.Format("{0} failed the query but did Not provide a reason", result.FunctionToken)
                        BuildErrorLog(Nothing, FailMessage, True, ErrLog)
                        Throw New Exception(FailMessage)
                    End If
                End If
            End If
            Dim csb As New StringBuilder


            ' A null function result replaces the comparison template. An "equals" comparison
            ' becomes the "Is null" template; any other comparison becomes "Is Not null". Both
            ' names must exist in the schema's comparison types.
            If IsNullPrompt Then
                If cnd.ComparisonTypeName = "equals" Then
                    csb.Append(Me.Schema.ComparisonTypes.FindByName("Is null").SQLTemplate)
                Else
                    csb.Append(Me.Schema.ComparisonTypes.FindByName("Is Not null").SQLTemplate)
                End If
            Else
                csb.Append(cnd.ComparisonType.SQLTemplate) ' The "master copy" of the SQL phrase
            End If

            C4Text.TokensUseDelimiters = False

            'Set the Built-In Parameters
            'Decides whether to use "True"/"Yes" etc. or the actual value from the DB.
            Dim DispTrueString As String = String.Empty
            ' @true and @false become the schema's database boolean formats. The editor display
            ' text becomes the field's TrueDisp or FalseDisp property, defaulting to True or
            ' False.
            If cnd.ComparisonType.SQLTemplate.IndexOf("@true") > -1 Then
                C4Text.ReplaceToken("@true", cSchema.DatabaseBooleanTrueFormat, csb)
                DispTrueString = cnd.ComparisonField.ValueEditorData.PropElement(cValueEditorData.PropElementType.FieldProp, "TrueDisp").PropValue
                If DispTrueString = String.Empty Then DispTrueString = "True"
            ElseIf cnd.ComparisonType.SQLTemplate.IndexOf("@false") > -1 Then
                C4Text.ReplaceToken("@false", cSchema.DatabaseBooleanFalseFormat, csb)
                DispTrueString = cnd.ComparisonField.ValueEditorData.PropElement(cValueEditorData.PropElementType.FieldProp, "FalseDisp").PropValue
                If DispTrueString = String.Empty Then DispTrueString = "False"
            End If
            If DispTrueString.Length Then cnd.EditorDisplayText = New String() {DispTrueString} ' Ensure the UI displays Yes/No as equivalents

            C4Text.TokensUseDelimiters = False
            ' Any non-zero AggregationType wraps the field in its aggregate through
            ' FieldNameToSQL.
            If cnd.AggregationType Then
                C4Text.ReplaceToken("@f", cnd.ComparisonField.FieldNameToSQL(cnd.AggregationType, False), csb)
            Else
                C4Text.ReplaceToken("@f", cnd.ComparisonField.FullFieldName(True), csb)
            End If

            ' SECTION B: Determine if we need a value delimter (') and if so, what kind (single, square, etc..)
            Dim ValueDelim As String
            ' The delimiter chosen here wraps every value of this condition. Numbers and booleans
            ' go in unquoted, so they depend on ValueToSQL having checked them.
            Select Case cnd.ComparisonField.FieldDataType
                Case fieldDataTypes.BooleanType, fieldDataTypes.IntegerType, fieldDataTypes.DecimalType
                    ' No delimiter for these types
                    ValueDelim = String.Empty
                Case fieldDataTypes.DateType
                    ' Get the custom format if there is one.
                    ValueDelim = cSchema.DatabaseDateDelimiterChar.ToString
                Case Else
                    ValueDelim = "'" 'The default case (*not* a DBDelim) for all types except those listed above.
            End Select
            ' SECTION B End.

            C4Text.TokensUseDelimiters = False
            Dim i As Int32 = 1
            Dim ValueFound As Boolean = True
            'We don't know if functions are going to come with their own @1,@2, so:
            'A: We need to assume they know what they are doing
            'B: we need to replace their @dx values with their @f_dx_x... pattern
            'c: then reset them to @dx values, for future replaces
            Dim PartialList As Common.ConditionPart = Nothing
            Dim CsbString As String = csb.ToString
            Dim FromIndex As Integer = 0
            ' Tokens @1 to @9 are taken in order, and the scan stops at the first number missing
            ' from the template. A template using @1 and @3 but not @2 therefore never fills @3.
            While i < 10 And ValueFound
                Dim idx As Integer = CsbString.IndexOf("@" & i.ToString, FromIndex)
                If idx >= 0 Then
                    ' CsbString is a snapshot taken before any replacement, so indexes found in it
                    ' stay valid while values are collected. FieldValue replacements change csb
                    ' but not the snapshot.
                    FromIndex = idx + 1
                    Dim cndvt As String
                    Select Case cnd.ValueSourceType
                        Case ValueSourceTypes.QueryEditor, ValueSourceTypes.UserPrompt, ValueSourceTypes.FunctionResult
                            If PartialList Is Nothing Then PartialList = New Common.ConditionPart(cnd)
                            Dim PartialWild As Boolean
                            ' Walks back from the token to the nearest whitespace, counting the
                            ' characters glued to the front of the token, such as a leading %
                            ' wildcard.
                            Dim LeadIndex As Integer = idx - 1
                            While LeadIndex >= 0
                                If Not Char.IsWhiteSpace(CsbString.Chars(LeadIndex)) Then
                                    iLenDelta += 1
                                Else
                                    ' Checks whether the text before that word ends in LIKE. Only
                                    ' then are wildcard characters in the value escaped, and
                                    ' GenSQLCondition adds the ESCAPE clause.
                                    If CsbString.Substring(0, (idx - iLenDelta - 1)).Trim.ToLower.EndsWith("like") Then
                                        PartialWild = True
                                        CndUsesLike = True
                                        'Redundant variables, but this allows us to set the vars from deeper recursions.
                                        QueryUsesLike = CndUsesLike
                                    End If
                                    Exit While
                                End If
                                LeadIndex -= 1
                            End While
                            ' idx + 2 skips the "@" and a single digit. This holds because tokens
                            ' stop at @9.
                            Dim TrailIndex As Integer = idx + 2
                            While TrailIndex <= CsbString.Length - 1
                                If Not Char.IsWhiteSpace(CsbString.Chars(TrailIndex)) Then
                                    iTrailLength += 1
                                Else
                                    Exit While
                                End If
                                TrailIndex += 1
                            End While

                            If cnd.ValueSourceType <> ValueSourceTypes.FunctionResult Then
                                cndvt = ValueToSQL(cnd, i - 1, ErrLog, PartialWild)
                                ' An empty converted value means ValueToSQL rejected the value or
                                ' had none. Returning empty makes GenSQLCondition leave out the
                                ' whole condition.
                                If cndvt.Length = 0 Then
                                    BuildErrorLog(cnd, "A value was not supplied for the condition.", False, ErrLog)
                                    If cnd.uiobject IsNot Nothing Then cnd.uiobject.ShowAsInvalid = True
                                    Return String.Empty
                                End If
                            Else
                                ' i is one-based and CndPVT is zero-based, so token @n needs at
                                ' least n function values. Otherwise the condition is dropped with
                                ' a non-fatal error.
                                If CndPVT Is Nothing OrElse i > CndPVT.GetUpperBound(0) + 1 Then
                                    BuildErrorLog(cnd, String.Format("No Function Result is available for Index {0} of field '{1}'.", (i - 1).ToString, cnd.ComparisonFieldName), False, ErrLog)
                                    If cnd.uiobject IsNot Nothing Then cnd.uiobject.ShowAsInvalid = True
                                    Return String.Empty
                                End If
                                If SuppressEscape Then
                                    'IF this is a function expressing raw SQL, we don't sqlify the input.
                                    cndvt = CndPVT(i - 1)
                                Else
                                    'This is user input (other then function) so we escape it.
                                    cndvt = SQLIfyUserInput(CndPVT(i - 1), PartialWild)
                                End If

                            End If

                            ' The pattern is the whole whitespace-bounded word holding the token:
                            ' iLenDelta characters before it, the two characters of "@n", and
                            ' iTrailLength characters after. For the template "@f LIKE %@1%" and
                            ' the value abc, the pattern is "%@1%", and it later becomes "'%abc%'
                            ' " in the SQL.
                            Dim sFullPattern As String = CsbString.Substring(idx - iLenDelta, iLenDelta + 2 + iTrailLength)
                            PartialList.SetValue(i - 1, cndvt, sFullPattern)

                        Case ValueSourceTypes.FieldValue
                            cndvt = Me.Schema.FindFieldByName(cnd.ValueSourceTitle).FullFieldName(True) & " "
                            If cndvt.Length = 0 Then
                                ' This should never happen
                                BuildErrorLog(cnd, "An field selection was not supplied for the value of the condition.", False, ErrLog)
                                If cnd.uiobject IsNot Nothing Then cnd.uiobject.ShowAsInvalid = True
                                Return String.Empty
                            End If

                            ' ReplaceToken returns the number of replacements made; a token with
                            ' no replacement ends the scan.
                            If Not C4Text.ReplaceToken("@" & i.ToString, cndvt, csb) > 0 Then ValueFound = False

                    End Select
                Else
                    ValueFound = False 'i will always be a higher number, break loop
                End If
                i += 1
            End While

            ' Values are collected for every token before any is replaced. This lets the host see
            ' and change all values of the condition in one QueryBeforeGenerateCondition call.
            If PartialList IsNot Nothing Then
                'Create A cancelable event that can doctor the values
                Dim Args As QueryBeforeGenerateConditionEventArgs = OnBeforeGenerateCondition(PartialList)
                ' A handler can only turn quote suppression on. It cannot clear a suppression
                ' requested by a function result.
                If Args.SuppressQuotes = True Then
                    SuppressQuotes = True
                End If
                ' Each stored pattern gets its value and is then swapped into csb as a whole, so
                ' wildcard characters around the token end up inside the value delimiters.
                For pi As Integer = 0 To PartialList.Values.Length - 1
                    Dim nv As String = PartialList.Values(pi).TokenPattern
                    C4Text.ReplaceToken("@" & CType(pi + 1, String), PartialList.Values(pi).Value, nv)
                    Dim nvt As String
                    If SuppressQuotes Then
                        nvt = nv & " "
                    Else
                        ' Unicode string comparisons get the N prefix, as in N'abc'.
                        If IsConditionUnicode(cnd) Then
                            nvt = "N" & ValueDelim & nv & ValueDelim & " "
                        Else
                            nvt = ValueDelim & nv & ValueDelim & " "
                        End If
                    End If
                    C4Text.ReplaceToken(PartialList.Values(pi).TokenPattern, nvt, csb)
                Next
            End If

            csb.Append(" ")
            ' There are delimiters at the start and the end of this (value))
            If cnd.ComparisonType.SQLTemplate.IndexOf("@l") >= 0 OrElse cnd.ComparisonType.SQLTemplate.IndexOf("@L") >= 0 Then
                ' The SQL template uses the list token..
                ' I.E. if the condition has multiple values, insert the values delimited
                ' with commas, in place of the special token.
                Dim csbList As New StringBuilder
                C4Text.TokensUseDelimiters = False
                csbList.Append(" ( ")
                ' For the list token, function results take precedence over the values stored on
                ' the condition.
                If CndPVT IsNot Nothing OrElse cnd.NumConditionValues > 0 Then
                    If CndPVT IsNot Nothing Then
                        Dim LimitI As Int32 = CndPVT.GetUpperBound(0)
                        For i = 0 To LimitI
                            If Not SuppressQuotes Then
                                If IsConditionUnicode(cnd) Then csbList.Append("N")
                                csbList.Append(ValueDelim)
                            End If
                            If SuppressEscape Then
                                csbList.Append(CndPVT(i))
                            Else
                                ' List items are escaped without wildcard escaping.
                                csbList.Append(SQLIfyUserInput(CndPVT(i), False))
                            End If
                            If Not SuppressQuotes Then
                                csbList.Append(ValueDelim)
                            End If
                            If i < CndPVT.GetUpperBound(0) Then csbList.Append(", ")
                        Next
                    Else
                        ' Values stored on the condition are always wrapped in delimiters;
                        ' SuppressQuotes is not consulted on this path.
                        For i = 0 To cnd.NumConditionValues - 1
                            If IsConditionUnicode(cnd) Then csbList.Append("N")
                            csbList.Append(ValueDelim).Append(ValueToSQL(cnd, i, ErrLog, False)).Append(ValueDelim)
                            If i < cnd.NumConditionValues - 1 Then csbList.Append(", ")
                        Next
                    End If
                Else
                    ' If we get to the ELSE, then no values are specified
                    BuildErrorLog(cnd, "Condition does not have any values available to populate the set.", False, ErrLog)
                    If Not cnd.uiobject Is Nothing Then cnd.uiobject.ShowAsInvalid = True
                    Return String.Empty
                End If
                csbList.Append(" ) ")
                C4Text.ReplaceToken("@l", csbList.ToString, csb)
            Else ' If multiple value and multiple value position is not specified...
                If cnd.NumConditionValues < i - 2 And cnd.ValueSourceType <> ValueSourceTypes.FunctionResult And cnd.ValueSourceType <> ValueSourceTypes.FieldValue Then
                    BuildErrorLog(cnd, "Condition does not have a value assigned.", False, ErrLog)
                    If Not cnd.uiobject Is Nothing Then cnd.uiobject.ShowAsInvalid = True
                    Return String.Empty
                End If
                ' If there are multiple values, only the first is added.
            End If

            Return csb.ToString
        End Function

        ''' <summary>
        ''' Only string-like fields can be Unicode. Either the schema-wide switch or the field's own
        ''' flag turns the N prefix on.
        ''' </summary>
        Private Shared Function IsConditionUnicode(ByVal cnd As cCondition) As Boolean
            Select Case cnd.ComparisonField.FieldDataType
                Case fieldDataTypes.BooleanType, fieldDataTypes.DateType, fieldDataTypes.DecimalType, fieldDataTypes.IntegerType
                    ' The unicode property is NOT important for these datatypes
                    Return False
                Case Else
                    If cnd.ComparisonField.Table.Schema.SchemaForceEnableUnicodeStrings OrElse cnd.ComparisonField.UnicodeField Then
                        Return True
                    Else
                        Return False
                    End If
            End Select
        End Function

        Private Function OnBeforeGenerateCondition(ByVal cnd As ConditionPart) As QueryBeforeGenerateConditionEventArgs
            Dim e As New QueryBeforeGenerateConditionEventArgs(cnd)
            RaiseEvent QueryBeforeGenerateCondition(Me, e)
            Return e
        End Function

        ''' <summary>
        ''' Converts one stored value to SQL text without delimiters. An empty result means the
        ''' value was rejected or missing; errors are logged as non-fatal and the condition is
        ''' marked invalid.
        ''' </summary>
        Protected Friend Shared Function ValueToSQL(ByVal Condition As cCondition, ByVal ValueIndex As Integer, ByRef ErrLog As QueryInvalidDefinitionEventArgs, ByVal EscapePatternMatchChars As Boolean) As String
            Dim CndValue As String = String.Empty
            ' Parameter conditions get their own error wording. An empty number in a parameter
            ' stays empty without an error.
            Dim IsParamCondition As Boolean = Condition.Parent.Mode = ConditionsModes.Parameters

            Select Case Condition.ValueSourceType
                Case ValueSourceTypes.QueryEditor
                    Select Case Condition.ComparisonField.FieldDataType
                        Case fieldDataTypes.DateType
                            Try
                                'All dates are expressed in local server time.
                                Select Case Condition.ComparisonField.ValueEditorData.ValueEditorType
                                    Case ValueEditorTypes.AutoSelect, ValueEditorTypes.DateEdit
                                        ' DateTime.Parse uses the current culture. A value at
                                        ' midnight is written with the date format only; any other
                                        ' time adds the time format.
                                        Dim d As DateTime = DateTime.Parse(Condition.ConditionValue(ValueIndex))
                                        If d.TimeOfDay <> TimeSpan.Zero Then
                                            CndValue = DateTime.Parse(Condition.ConditionValue(ValueIndex)).ToString(cSchema.DatabaseDateFormat & " " & cSchema.DatabaseTimeFormat)
                                        Else
                                            CndValue = d.ToString(cSchema.DatabaseDateFormat)
                                        End If

                                    Case ValueEditorTypes.DateTimeEdit, ValueEditorTypes.CustomEdit
                                        CndValue = DateTime.Parse(Condition.ConditionValue(ValueIndex)).ToString(cSchema.DatabaseDateFormat & " " & cSchema.DatabaseTimeFormat)
                                    Case ValueEditorTypes.TimeEdit
                                        CndValue = DateTime.Parse(Condition.ConditionValue(ValueIndex)).ToString(cSchema.DatabaseTimeFormat)
                                End Select
                            Catch ex As Exception
                                If IsParamCondition Then
                                    BuildErrorLog(Condition, New Exception("Invalid value in parameters.", ex), False, ErrLog)
                                Else
                                    BuildErrorLog(Condition, New Exception("Invalid value in criteria.", ex), False, ErrLog)
                                End If

                                If Condition.uiobject IsNot Nothing Then Condition.uiobject.ShowAsInvalid = True
                                CndValue = String.Empty
                            End Try

                        Case fieldDataTypes.BooleanType

                            ' The value is trimmed and lower-cased before matching. True values
                            ' are 1, -1, true, yes, y and t; false values are 0, false, no, n and
                            ' f. Anything else is an error.
                            Dim sv As String = LCase(Trim(Condition.ConditionValue(ValueIndex)))
                            Dim vb As Boolean

                            'NB: These are not mutually exclusive.

                            'Now Let's see if vb tests true for any True configured value in the alias system
                            vb = (sv = "1" OrElse sv = "true" OrElse sv = "-1" OrElse _
                                sv = "yes" OrElse sv = "y" OrElse sv = "t") OrElse sv = System.Boolean.TrueString

                            'FIRST we attempt to match the submitted value to the known prompt terms for T.
                            'LATER we attempt to match it to the database value format of True

                            If vb Then
                                CndValue = cSchema.DatabaseBooleanTrueFormat
                            Else
                                vb = (sv = "0" OrElse sv = "false" OrElse sv = "no" OrElse _
                                    sv = "n" OrElse sv = "f") OrElse sv = System.Boolean.FalseString

                                If vb Then
                                    CndValue = cSchema.DatabaseBooleanFalseFormat
                                Else
                                    ' No valid condition value
                                    If IsParamCondition Then
                                        BuildErrorLog(Condition, "Invalid Boolean value in parameters.", False, ErrLog)
                                    Else
                                        BuildErrorLog(Condition, "Invalid Boolean value in criteria.", False, ErrLog)
                                    End If
                                    If Condition.uiobject IsNot Nothing Then Condition.uiobject.ShowAsInvalid = True
                                    CndValue = String.Empty
                                End If
                            End If

                        Case fieldDataTypes.IntegerType, fieldDataTypes.DecimalType
                            If Condition.ConditionValue(ValueIndex).Trim.Length = 0 Then
                                If IsParamCondition = False Then
                                    BuildErrorLog(Condition, "Condition Value (Number) was not specified.", False, ErrLog)
                                    If Condition.uiobject IsNot Nothing Then Condition.uiobject.ShowAsInvalid = True
                                End If
                                CndValue = String.Empty
                            ElseIf Not IsNumeric(Condition.ConditionValue(ValueIndex)) Then
                                BuildErrorLog(Condition, "Condition Value (Number) is not a valid number.", False, ErrLog)
                                If Condition.uiobject IsNot Nothing Then Condition.uiobject.ShowAsInvalid = True
                                CndValue = String.Empty
                            Else
                                ' The number is passed through as typed and placed in the SQL
                                ' unquoted.
                                CndValue = Condition.ConditionValue(ValueIndex)
                            End If

                        Case Else
                            CndValue = SQLIfyUserInput(Condition.ConditionValue(ValueIndex), EscapePatternMatchChars)

                    End Select
                Case ValueSourceTypes.FieldValue
                    ' A FieldValue source compares against another field of the same schema,
                    ' written as its full field name.
                    Dim CndValueField As cField = Condition.ComparisonField.Table.Schema.FindFieldByName(Condition.ValueSourceTitle)
                    If CndValueField IsNot Nothing Then
                        CndValue = CndValueField.FullFieldName(True)
                    Else
                        BuildErrorLog(Condition, String.Format("Referenced Field '{0}' Not Found for Value Assignment.", Condition.ValueSourceTitle), False, ErrLog)
                        If Condition.uiobject IsNot Nothing Then Condition.uiobject.ShowAsInvalid = True
                        CndValue = String.Empty
                    End If
                Case ValueSourceTypes.UserPrompt

                    ' Prompted values are always treated as text and escaped, whatever the field's
                    ' data type.
                    CndValue = SQLIfyUserInput(Condition.ConditionValue(ValueIndex), EscapePatternMatchChars)

            End Select
            Return CndValue
        End Function


        ''' <summary>
        ''' Nothing or an empty string gives an empty result. The order matters: the escape
        ''' character is escaped first, then wildcards, then quotes. This way, escape characters
        ''' inserted by later steps are not escaped a second time.
        ''' </summary>
        Private Shared Function SQLIfyUserInput(ByVal UserInputString As String, ByVal EscapePatternMatchChars As Boolean) As String
            'NB; This all needs to be encapsulated in the DAL that calls GetSQL or something like that, whereas it is also needed in SQLDesigner

            If Not UserInputString Is Nothing AndAlso UserInputString.Length > 0 Then

                ' The escape character itself is escaped for LIKE values. It is also always
                ' escaped when the schema's escape type is EscapeCharNotDeclared.
                If EscapePatternMatchChars OrElse cSchema.DatabaseEscapeCharType = DatabaseEscapeCharTypes.EscapeCharNotDeclared Then
                    EscapeEscapableChar(cSchema.DatabaseEscapeChar(0), UserInputString)
                End If

                If EscapePatternMatchChars Then
                    'Wildcards
                    For Each sc As Char In cSchema.DatabaseEscapableChars
                        ' The escape character and the quote are skipped here because the steps
                        ' before and after handle them.
                        If sc.ToString <> New String(cSchema.DatabaseEscapeChar) AndAlso sc <> "'"c Then
                            EscapeEscapableChar(sc, UserInputString)
                        End If
                    Next
                End If

                'Quotes are always doubled so the value stays inside its string literal
                EscapeEscapableChar("'"c, UserInputString)

            Else
                UserInputString = String.Empty
            End If
            Return UserInputString
        End Function

        ''' <summary>
        ''' Rewrites the string in place. Each occurrence gets the escape character inserted before
        ''' it, or a pair around it for EscapeDelimiters. A quote is always doubled, so O'Brien
        ''' becomes O''Brien.
        ''' </summary>
        Private Shared Sub EscapeEscapableChar(ByVal CharToEscape As Char, ByRef UserInputString As String)
            ' Starting at -2 makes the first search begin at index 0. After an insert at iLoc, the
            ' found character sits at iLoc + 1, so the next search starts past it at iLoc + 2. The
            ' same character is never escaped twice.
            Dim iLoc As Int32 = -2
            Do While UserInputString.Length > iLoc + 2 AndAlso UserInputString.IndexOf(CharToEscape, iLoc + 2) >= 0
                'As Static Counter increments check each Index
                iLoc = UserInputString.IndexOf(CharToEscape, iLoc + 2)
                If UserInputString.Chars(iLoc) = "'"c Then
                    UserInputString = UserInputString.Insert(iLoc, "'")
                Else
                    Select Case cSchema.DatabaseEscapeCharType
                        ' With a delimiter pair X and Y, a%b becomes aX%Yb.
                        Case DatabaseEscapeCharTypes.EscapeDelimiters
                            'Insert an EscapeChar at the current location pointer
                            UserInputString = UserInputString.Insert(iLoc, cSchema.DatabaseEscapeChar(0))
                            'Now we advance past the escapeChar and anything that needs to be escaped 
                            'and insert the second part of the tag set.
                            UserInputString = UserInputString.Insert(iLoc + 2, cSchema.DatabaseEscapeChar(1))
                        Case DatabaseEscapeCharTypes.SQL92EscapeCharDeclared, DatabaseEscapeCharTypes.EscapeCharNotDeclared
                            UserInputString = UserInputString.Insert(iLoc, cSchema.DatabaseEscapeChar(0))

                    End Select
                End If
            Loop
        End Sub


        ''' <summary>
        ''' Returns False when nothing handles the event, so callers can show the message
        ''' themselves.
        ''' </summary>
        Public Function RaiseQueryDisplayMessage(ByVal message As String) As Boolean

            If QueryDisplayMessageEvent Is Nothing Then
                Return False
            Else
                RaiseEvent QueryDisplayMessage(Me, message)
                Return True
            End If
        End Function

#End Region


        ' -------------------------------------------------------------------------------------------
        '
        ' Functions to deal with value lookups etc
        '
        ' -------------------------------------------------------------------------------------------

#Region " Values for Editors and Other Functions "

        ''' <summary>
        ''' Host functions are registered once per token. When a token is already known, only its
        ''' comparison types are merged.
        ''' </summary>
        Public Function ObtainFunctionList(ByVal condition As cCondition, ByVal Context As CriteriaContext) As QueryNeedsFunctionListEventArgs
            Dim e As New QueryNeedsFunctionListEventArgs(condition, Context)
            RaiseEvent QueryNeedsFunctionList(Me, e)
            '_ValueFunctions doesn't exist yet, value functions have not been loaded
            'so it the very first call to this class, The function list could be set up for the design schema
            If e.FunctionList.Count > 0 Then
                'access or create the ValueFunctions colleciton
                'and merge any new Comp Types (should be none on first pass at registering the schema)
                For Each vf As cValueFunction In e.FunctionList
                    Dim RegVF As cValueFunction = ValueFunctions.GetByToken(vf.TokenName)
                    If RegVF Is Nothing Then
                        ValueFunctions.Add(vf)
                    Else
                        RegVF.MergeComparisonTypes(vf.ImplementsComparisonTypes, vf.ComparisonTypesDisplayNames)
                    End If
                Next
            End If
            Return e
        End Function

        Public Function ObtainOptionsList(ByVal [Condition] As cCondition) As QueryNeedsOptionListEventArgs
            Dim Env As New QueryNeedsOptionListEventArgs
            Env.ValueData = Condition.ComparisonField.ValueData
            Env.Condition = Condition
            RaiseEvent QueryNeedsOptionsList(Me, Env)
            Return Env
        End Function

        ''' <summary>
        ''' Three sources, in this order. A value provider on the condition maps each stored value.
        ''' Otherwise a function registered in the schema is evaluated locally. Otherwise the host
        ''' is asked through QueryNeedsFunctionResult with only FunctionToken set.
        ''' </summary>
        Public Function ObtainFunctionResult(ByVal Condition As cCondition) As QueryFunctionResultEventArgs
            If Condition.ValueProvider Is Nothing Then
                Dim cvf As cValueFunction = Me.Schema.ValueFunctions.GetByToken(Condition.ValueSourceTitle)
                Dim e As New QueryFunctionResultEventArgs
                If cvf Is Nothing Then
                    e.FunctionToken = Condition.ValueSourceTitle
                    RaiseEvent QueryNeedsFunctionResult(Me, e)
                    Return e
                Else
                    e.ValuesArray = CalcGlobalFunctionResult(cvf)
                    Return e
                End If
            Else
                Dim e As New QueryFunctionResultEventArgs
                Dim params As New Dictionary(Of String, String)
                For i As Integer = 0 To Condition.ConditionValueCount - 1
                    e(i) = Condition.ValueProvider.GetValue(Condition.ComparisonField, Condition.ConditionValue(i))
                Next
                Return e
            End If
        End Function

        ''' <summary>
        ''' Returns Nothing when nothing handles the event. Otherwise the handler gets the field's
        ''' ListControl or SingleControl editor property, depending on ListMode.
        ''' </summary>
        Public Function ObtainCustomEditor(ByVal condition As cCondition, ByVal ListMode As Boolean) As Type
            If QueryNeedsCustomEditorEvent Is Nothing Then
                Return Nothing
            Else
                Dim args As QueryNeedsCustomEditorEventArgs
                If ListMode Then
                    args = New QueryNeedsCustomEditorEventArgs(condition, _
                         condition.ComparisonField.ValueEditorData.PropElement(cValueEditorData.PropElementType.FieldProp, "ListControl").PropValue, ListMode)
                Else
                    args = New QueryNeedsCustomEditorEventArgs(condition, _
                         condition.ComparisonField.ValueEditorData.PropElement(cValueEditorData.PropElementType.FieldProp, "SingleControl").PropValue, ListMode)
                End If
                RaiseEvent QueryNeedsCustomEditor(Me, args)
                Return args.Editor
            End If
        End Function

        ''' <summary>
        ''' The event args are only built when something handles the event.
        ''' </summary>
        Public Sub RaiseQueryConditionValueClicked(ByVal Condition As cCondition)
            If QueryConditionValueClickedEvent IsNot Nothing Then
                Dim e As New QueryConditionValueClickedEventArgs(Condition)
                RaiseEvent QueryConditionValueClicked(Me, e)
            End If
        End Sub

        Public Function RaiseValueEditorActivating(ByVal condition As cCondition, ByVal ListMode As Boolean, ByVal DefaultType As Type) As Type
            If ValueEditorActivatingEvent IsNot Nothing Then
                Dim args As New ValueEditorActivatingEventArgs(condition, ListMode, DefaultType)
                RaiseEvent ValueEditorActivating(Me, args)
                Return args.Editor
            Else
                Return Nothing
            End If
        End Function

        Public Sub RaiseValueEditorActivated(ByVal condition As cCondition, ByVal ListMode As Boolean, ByVal editor As ICustomEditor)
            Dim args As New ValueEditorActivatedEventArgs(condition, ListMode, editor)
            RaiseEvent ValueEditorActivated(Me, args)
        End Sub

#End Region

#Region "DateTime Token Parsing"

        ''' <summary>
        ''' Evaluates each script of a schema-level value function as a date token relative to
        ''' today. Returns Nothing when the function has no scripts.
        ''' </summary>
        Private Function CalcGlobalFunctionResult(ByVal ValueFunction As cValueFunction) As String()
            If ValueFunction.ValueScriptCount > 0 Then
                Dim result(ValueFunction.ValueScriptCount - 1) As String
                For i As Integer = 0 To ValueFunction.ValueScriptCount - 1
                    result(i) = cQuery.GetTokenValue(ValueFunction(i), Nothing)
                Next
                Return result
            Else
                Return Nothing
            End If
        End Function


        ''' <summary>
        ''' Turns a relative date token into a date string in the database date format. A token is
        ''' an optional this/next/last prefix, an optional "fin" plus a day-of-year number or "cal",
        ''' then a period name. Examples are "lastmonthstart" and "thisfin091yearstart". Case is
        ''' ignored.
        ''' </summary>
        Public Shared Function GetTokenValue(ByVal Token As String, ByVal RefDate As DateTime) As String
            Dim DTScriptToken = LCase(Token)

            Dim YearDelta As Integer
            Dim YearDayDelta As Integer

            'Reference date evaluation
            If RefDate = Nothing Then
                ' A default DateTime means no reference date was given, so the current date is
                ' used.
                RefDate = Today
            End If

            'Year Level Evaluation
            Select Case Mid(DTScriptToken, 1, 4)
                ' The prefix sets an offset: this is 0, next is +1, last is -1. Year and month
                ' tokens use it in their own units; week tokens reinterpret it below.
                Case "this"
                    YearDelta = 0
                    DTScriptToken = Mid(DTScriptToken, 5)
                Case "next"
                    YearDelta = 1
                    DTScriptToken = Mid(DTScriptToken, 5)
                Case "last"
                    YearDelta = -1
                    DTScriptToken = Mid(DTScriptToken, 5)
            End Select

            'Intermediary Year Level Evaluation
            Select Case Mid(DTScriptToken, 1, 3)
                Case "fin"
                    ' "fin" takes the next three characters as the day of year on which the
                    ' financial year starts. The "0" prefix makes missing digits give 0, and
                    ' "fin091" starts the year on day 91.
                    YearDayDelta = CInt("0" & Mid(DTScriptToken, 4, 3))
                    DTScriptToken = Mid(DTScriptToken, 7)
                Case "cal"
                    YearDayDelta = 0
                    DTScriptToken = Mid(DTScriptToken, 4)
                Case Else
                    YearDayDelta = 0
            End Select

            'Sub Year Level Evaluation
            Select Case LCase(DTScriptToken)
                Case "yearstart"
                    ' Before the financial year's start day, the current financial year began in
                    ' the previous calendar year.
                    If RefDate.DayOfYear < YearDayDelta Then YearDelta -= 1
                    Return NewYearStartDate(RefDate.Year + YearDelta, YearDayDelta).ToString(cSchema.DatabaseDateFormat)
                Case "yearend"
                    ' With "cal", YearDayDelta is 0, so DayOfYear is always greater and the year
                    ' moves forward. NewYearStartDate(year + 1, -1) then gives the last day of the
                    ' reference year.
                    If RefDate.DayOfYear > YearDayDelta Then YearDelta += 1

                    Return NewYearStartDate(RefDate.Year + YearDelta, YearDayDelta - 1).ToString(cSchema.DatabaseDateFormat)
                Case "weekstartsunday"
                    ' For week tokens the offset is counted in days: last moves 7 days earlier,
                    ' next moves 7 days later.
                    If YearDelta = -1 Then YearDelta = 7
                    If YearDelta = 1 Then YearDelta = -7
                    ' DayOfWeek counts Sunday as 0, so on a Wednesday "thisweekstartsunday" goes
                    ' back 3 days.
                    Return RefDate.Subtract(TimeSpan.FromDays(CDbl(RefDate.DayOfWeek + YearDelta))).ToString(cSchema.DatabaseDateFormat)
                Case "weekstartmonday"
                    If YearDelta = -1 Then YearDelta = 7
                    If YearDelta = 1 Then YearDelta = -7

                    Select Case RefDate.DayOfWeek
                        Case DayOfWeek.Sunday
                            ' Sunday is the last day of a Monday-based week, hence 6 days back.
                            Return RefDate.Subtract(TimeSpan.FromDays(6 + YearDelta)).ToString(cSchema.DatabaseDateFormat)
                        Case DayOfWeek.Monday
                            Return RefDate.Subtract(TimeSpan.FromDays(YearDelta)).ToString(cSchema.DatabaseDateFormat)
                        Case Else
                            Return RefDate.Subtract(TimeSpan.FromDays((CInt(RefDate.DayOfWeek) - 1) + YearDelta)).ToString(cSchema.DatabaseDateFormat)
                    End Select

                Case "weekendsaturday"
                    ' Saturday is DayOfWeek 6, so from a Wednesday this adds 7 - 3 - 1 = 3 days.
                    ' Here the offset counts whole weeks.
                    Return RefDate.Add(TimeSpan.FromDays(7 - CInt(RefDate.DayOfWeek) - 1 + (YearDelta * 7))).ToString(cSchema.DatabaseDateFormat)
                Case "weekendsunday"
                    Return RefDate.Add(TimeSpan.FromDays(7 - CInt(RefDate.DayOfWeek) + (YearDelta * 7))).ToString(cSchema.DatabaseDateFormat)

                Case "monthstart"
                    Dim d As New Date(RefDate.Year, RefDate.Month, 1)
                    ' The offset counts months here.
                    Return d.AddMonths(YearDelta).ToString(cSchema.DatabaseDateFormat)
                Case "monthend"
                    Dim d As New Date(RefDate.Year, RefDate.Month, Date.DaysInMonth(RefDate.Year, RefDate.Month))
                    Return d.AddMonths(YearDelta).ToString(cSchema.DatabaseDateFormat)
                Case "qtrstart"
                    Dim YearAdj As Integer
                    If RefDate.DayOfYear < YearDayDelta Then YearAdj = -1

                    ' Quarters are found in three-month steps from the start of the current
                    ' calendar or financial year.
                    Dim yrStrt As Date = NewYearStartDate(RefDate.Year + YearAdj, YearDayDelta)
                    If YearDelta > 0 Then
                        Do Until RefDate < yrStrt.AddMonths(3)
                            yrStrt = yrStrt.AddMonths(3)
                        Loop
                        Return (yrStrt.AddMonths(3)).ToString(cSchema.DatabaseDateFormat)
                    ElseIf YearDelta < 0 Then
                        Do While RefDate > yrStrt.AddMonths(3)
                            yrStrt = yrStrt.AddMonths(3)
                        Loop
                        Return (yrStrt.AddMonths(-3)).ToString(cSchema.DatabaseDateFormat)
                    Else
                        Do While RefDate > yrStrt.AddMonths(3)
                            yrStrt = yrStrt.AddMonths(3)
                        Loop
                        Return (yrStrt.ToString(cSchema.DatabaseDateFormat))
                    End If

                Case "qtrend"
                    Dim YearAdj As Integer
                    Dim MonthAdj As Integer
                    If RefDate.DayOfYear < YearDayDelta Then
                        YearAdj = -1
                        MonthAdj = 3
                    End If

                    Dim QtrStrt As Date = NewYearStartDate(RefDate.Year + YearAdj, YearDayDelta - 1).AddMonths(1)
                    If YearDelta > 0 Then
                        Do Until RefDate < QtrStrt.AddMonths(3)
                            QtrStrt = QtrStrt.AddMonths(3)
                        Loop
                        Return (QtrStrt.AddMonths(5 + MonthAdj).AddDays(0)).ToString(cSchema.DatabaseDateFormat)
                    ElseIf YearDelta < 0 Then
                        Do While RefDate > QtrStrt.AddMonths(3)
                            QtrStrt = QtrStrt.AddMonths(3)
                        Loop
                        Return (QtrStrt.AddMonths(-1 + MonthAdj).AddDays(0)).ToString(cSchema.DatabaseDateFormat)
                    Else
                        Do While RefDate > QtrStrt.AddMonths(3)
                            QtrStrt = QtrStrt.AddMonths(3)
                        Loop
                        Return (QtrStrt.AddMonths(2 + MonthAdj).AddDays(0)).ToString(cSchema.DatabaseDateFormat)
                    End If

            End Select

            ' Returned for any token not matched above.
            Return "0000-00-00"

        End Function

        ''' <summary>
        ''' Day numbers are counted as in a non-leap year. In a leap year, dates from March 1 on
        ''' move one day later, so the same number names the same calendar day in every year. Day 0
        ''' and day 1 both give January 1.
        ''' </summary>
        Private Shared Function NewYearStartDate(ByVal Year As Integer, ByVal NormalDayOfYear As Integer) As Date
            Dim d As DateTime
            Dim DayDelta As Integer

            If NormalDayOfYear > 0 Then DayDelta = -1
            d = New DateTime(Year, 1, 1)
            d = d.AddDays(NormalDayOfYear + DayDelta)

            If DateTime.IsLeapYear(Year) Then
                Dim LpD As Date = New Date(Year, 3, 1)
                If d >= LpD Then d = d.AddDays(1)
            End If
            Return d
        End Function

#End Region

#Region " Events "
        '
        ' *** Note Events should run either
        ' a) synchronously and then return
        ' b) asynchronously and then runs the callback when completed.
        '
        '--------------------------------------------------------------------------------------------------------
        '
        ' Query supports customized display of denied user access rights errors
        '
        '--------------------------------------------------------------------------------------------------------
        Public Event QueryInvalidDefinition(ByVal Query As cQuery, ByRef e As QueryInvalidDefinitionEventArgs)
        Public Event QueryDisplayMessage(ByVal Query As cQuery, ByVal e As String)
        Public Event QuerySchemaNeeded(ByVal Query As cQuery, ByRef e As QuerySchemaEventInfo)
        Public Event QueryNeedsSavingChanged(ByVal Query As cQuery, ByVal NeedsSaving As Boolean)
        Public Event QueryDefinitionChanged As EventHandler
        Public Event QueryNameChanged(ByVal Query As cQuery, ByVal NewName As String)
        Public Event QueryNeedsFunctionList(ByVal Query As cQuery, ByRef e As QueryNeedsFunctionListEventArgs)
        Public Event QueryConditionValueClicked(ByVal Query As cQuery, ByRef e As QueryConditionValueClickedEventArgs)
        Public Event QueryNeedsFunctionResult(ByVal Query As cQuery, ByRef e As QueryFunctionResultEventArgs)
        Public Event QueryNeedsUserInput(ByVal Query As cQuery, ByRef e As QueryUserInputEventArgs)
        Public Event QueryNeedsOptionsList(ByVal Query As cQuery, ByRef e As QueryNeedsOptionListEventArgs)
        Public Event QueryNeedsCustomEditor(ByVal Query As cQuery, ByVal e As QueryNeedsCustomEditorEventArgs)
        Public Event ValueEditorActivating(ByVal Query As cQuery, ByVal e As ValueEditorActivatingEventArgs)
        Public Event ValueEditorActivated(ByVal Query As cQuery, ByVal e As ValueEditorActivatedEventArgs)
        Public Event QueryBeforeGenerateCondition(ByVal query As cQuery, ByVal e As QueryBeforeGenerateConditionEventArgs)
        Public Event QueryLoaded As EventHandler

        Public Sub SuspendQueryDefinitionChangedEvent()
            _SuspendQueryDefinitionChangedEventCount += 1
        End Sub
        Public Sub ResumeQueryDefinitionChangedEvent(ByVal raise As Boolean)
            ResumeQueryDefinitionChangedEvent(raise, False)
        End Sub
        Public Sub ResumeQueryDefinitionChangedEvent(ByVal raise As Boolean, ByVal resetCounter As Boolean)
            ' Suspensions nest: each Suspend needs a matching Resume, unless resetCounter clears
            ' them all at once.
            If _SuspendQueryDefinitionChangedEventCount > 0 Then
                If resetCounter Then
                    _SuspendQueryDefinitionChangedEventCount = 0
                Else
                    _SuspendQueryDefinitionChangedEventCount -= 1
                End If

            End If
            ' Nothing is raised on resume when no change was recorded during the suspension.
            If raise AndAlso _QueryDefinitionChangedRaisedWhileSuspended Then
                PerformQueryDefinitionChangedEvent()
            End If
        End Sub
        Private Sub PerformQueryDefinitionChangedEvent()
            _QueryDefinitionChangedRaisedWhileSuspended = False
            RaiseEvent QueryDefinitionChanged(Me, New EventArgs)
        End Sub
        Private ReadOnly Property IsQueryDefinitionChangedEventSuspended() As Boolean

            Get
                Return _SuspendQueryDefinitionChangedEventCount > 0
            End Get
        End Property

#End Region


        ' -------------------------------------------------------------------------------------------
        '
        ' Public and internal properties
        '
        ' -------------------------------------------------------------------------------------------

#Region " Properties "

        ''' <summary>
        ''' Collection of references and relationships list
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ReturnFields() As cReturnFields
            Get
                Return _selectList
            End Get
        End Property

        Public Property ReturnSetGUI() As ISQLGUI
            Get
                Return GUI(PanelModes.ReturnSet)
            End Get
            Set(ByVal value As ISQLGUI)
                GUI(PanelModes.ReturnSet) = value
            End Set
        End Property

        Public Property CriteriaGUI() As ISQLGUI
            Get
                Return GUI(PanelModes.Criteria)
            End Get
            Set(ByVal value As ISQLGUI)
                GUI(PanelModes.Criteria) = value
            End Set
        End Property

        Public ReadOnly Property ExtendedProperties() As QueryExtendedProperties
            Get
                ' A query not loaded from XML gets an empty set on first access.
                If _ExtProps Is Nothing Then _ExtProps = New QueryExtendedProperties(Me, Nothing)
                Return _ExtProps
            End Get
        End Property

        Private Property GUI(ByVal mode As PanelModes) As ISQLGUI
            Get
                If mode = PanelModes.Criteria Then
                    Return _CriteriaGUI
                Else
                    Return _SelectGUI
                End If
            End Get
            Set(ByVal value As ISQLGUI)
                If mode = PanelModes.Criteria Then

                    ' Assigning the same panel again does nothing. Rebuilding its UI requires
                    ' assigning Nothing first.
                    If _CriteriaGUI IsNot value Then
                        If value IsNot Nothing Then
                            _CriteriaGUI = value
                            _CriteriaGUI.Query = Me
                            ' _queryLoaded is cleared while the UI objects are built, so changes
                            ' made during construction do not set NeedsSaving or raise change
                            ' events. Redraw is off for the same span; both are restored in
                            ' Finally.
                            Dim OldQueryLoadVal As Boolean = Me._queryLoaded
                            Try
                                _CriteriaGUI.Redraw = False
                                Me._queryLoaded = False
                                CreateUIObjects(_CriteriaGUI)
                            Finally
                                Me._queryLoaded = OldQueryLoadVal
                                _CriteriaGUI.Redraw = True
                            End Try

                        Else
                            If _CriteriaGUI IsNot Nothing Then
                                'release query call deletes the query component that the GUI's were hooked up to.
                                _CriteriaGUI.Clear()
                                ' The old panel is unhooked only if it still points at this query;
                                ' another query may have taken it over.
                                If _CriteriaGUI.Query Is Me Then
                                    _CriteriaGUI.Query = Nothing
                                End If
                            End If
                            'Assigned last to ensure no callbacks into the interface are activated after the UI is destroyed
                            _CriteriaGUI = value
                        End If
                    End If
                Else
                    If _SelectGUI IsNot value Then
                        If value IsNot Nothing Then
                            _SelectGUI = value
                            _SelectGUI.Query = Me
                            Dim OldQueryLoadVal As Boolean = Me._queryLoaded
                            Try
                                _SelectGUI.Redraw = False
                                Me._queryLoaded = False
                                CreateUIObjects(_SelectGUI)
                            Finally
                                Me._queryLoaded = OldQueryLoadVal
                                _SelectGUI.Redraw = True
                            End Try
                        Else
                            If _SelectGUI IsNot Nothing Then
                                _SelectGUI.Clear()
                                If _SelectGUI.Query Is Me Then
                                    _SelectGUI.Query = Nothing
                                End If
                            End If
                            'Assigned last to ensure no callbacks into the interface are activated after the UI is destroyed
                            _SelectGUI = value
                        End If
                    End If
                End If
            End Set
        End Property

        Public Property SchemaID() As String
            Get
                If _schemaIDUsed Is Nothing Then
                    Return String.Empty
                Else
                    Return _schemaIDUsed
                End If
            End Get
            Set(ByVal Value As String)
                _schemaIDUsed = Value
            End Set
        End Property

        Public Property SchemaVersion() As Integer
            Get
                Return _schemaVersionUsed
            End Get
            Set(ByVal Value As Integer)
                _schemaVersionUsed = Value
            End Set
        End Property

        Public ReadOnly Property WhereConditions() As cConditionGroup
            Get
                Return _whereList
            End Get
        End Property

        Public ReadOnly Property SchemaParameterValues() As cConditionGroup
            Get
                Return _paramsList
            End Get
        End Property

        Public ReadOnly Property HasCriteriaGUI() As Boolean
            Get
                Return _CriteriaGUI IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property HasReturnSetGUI() As Boolean
            Get
                Return _SelectGUI IsNot Nothing
            End Get
        End Property

        Public Property QueryName() As String
            Get
                If _queryName Is Nothing Then
                    Return String.Empty
                Else
                    Return _queryName
                End If
            End Get
            Set(ByVal Value As String)
                ' The event is raised and the query marked dirty only when the name actually
                ' changes.
                If _queryName <> Value Then
                    _queryName = Value
                    NeedsSaving = True
                    RaiseEvent QueryNameChanged(Me, Value)
                End If
            End Set
        End Property

        Public Property QueryGUID() As String
            Get
                ' A query without a GUID gets a fresh one on first read and, when loaded, is
                ' marked as needing saving so the GUID is kept by the next save.
                If (_queryGUID Is Nothing) OrElse _queryGUID.Length = 0 Then
                    'This situation occurs when the query is created without a call to LoadQueryDefinition
                    ' or with a call to LoadQueryDefinition with a schema defn from an older version.
                    _queryGUID = Guid.NewGuid.ToString
                    NeedsSaving = True
                End If
                Return _queryGUID
            End Get
            Set(ByVal Value As String)
                'This needs to be set when LoadQueryDefinition is called.
                If _queryGUID <> Value Then
                    _queryGUID = Value
                    NeedsSaving = True
                End If
            End Set
        End Property
        Public ReadOnly Property Schema() As cSchema
            Get
                Return _schema
            End Get
        End Property

        Public Property NeedsSaving() As Boolean
            Get
                Return _needsSaving
            End Get
            Set(ByVal Value As Boolean)
                ' NeedsSaving changes are ignored while _queryLoaded is False. The GUI setter and
                ' loading rely on this to build state without marking the query dirty.
                If Me._queryLoaded Then
                    If Me._needsSaving <> Value Then
                        Me._needsSaving = Value
                        RaiseEvent QueryNeedsSavingChanged(Me, Me._needsSaving)
                    End If
                End If

                If Me._queryLoaded Then
                    ' Every assignment of True raises QueryDefinitionChanged, even when the flag
                    ' was already True. While suspended, only a single deferred raise is recorded.
                    If Value Then
                        If Me.IsQueryDefinitionChangedEventSuspended Then
                            Me._QueryDefinitionChangedRaisedWhileSuspended = True
                        Else
                            PerformQueryDefinitionChangedEvent()
                        End If

                    End If
                End If
            End Set
        End Property


        Public Property Top() As String
            Get
                ' Returning the top condition - not the hard condition. Probably created as a disply condition.
                If _top Is Nothing OrElse _top.Length = 0 Then
                    Return "All"
                Else
                    Return _top
                End If
            End Get
            Set(ByVal Value As String)
                If Value <> _top Then
                    ' Value has changed
                    ' Ensure Value can be validated.
                    If Value = "100%" OrElse Value.ToLower = "all" OrElse Not IsNumeric(Value.Replace("%", "")) Then
                        ' "100%", "all", and anything not numeric once "%" is removed become
                        ' "All". Values such as "25%" and "10" are kept as given.
                        Value = "All"
                    End If
                    _top = Value
                    NeedsSaving = True

                    If _selectList IsNot Nothing AndAlso _selectList.HasGUI Then DirectCast(_selectList.UIObject, ISelectGroup).TopN = Value
                End If
            End Set
        End Property

        Public Function SQLPreview(ByVal TopLimit As String) As String
            Dim TopCash As String = _top
            Try
                ' The limit is written straight to the field. It bypasses the Top setter's
                ' validation and does not mark the query as needing saving. The old value is
                ' restored afterwards.
                If Not TopLimit Is Nothing AndAlso TopLimit.Length > 0 Then _top = TopLimit
                Return SQL(SQLParts.AllParts)
            Finally
                _top = TopCash
            End Try

        End Function
        Public Function SQLCount() As String
            Try
                ' Count mode is on only for this call and is reset even if generation throws.
                _CountOverrride = True
                Return SQL()
            Finally
                _CountOverrride = False
            End Try
        End Function


        Public Property ResultGrouping() As ResultGroupingTypes
            Get
                Return _resultGrouping
            End Get
            Set(ByVal Value As ResultGroupingTypes)

                ' A change is also pushed to the select panel's GroupBehavior when a panel is
                ' attached.
                If _resultGrouping <> Value Then
                    _resultGrouping = Value
                    NeedsSaving = True
                    If _selectList IsNot Nothing AndAlso _selectList.HasGUI Then DirectCast(_selectList.UIObject, ISelectGroup).GroupBehavior = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Aggregates force GroupBy. Without them, GroupBy falls back to AllRows, while Distinct is
        ''' kept.
        ''' </summary>
        Public Sub ReevaluateGrouping()
            If Me.ReturnSetHasAggregation Then
                Me.ResultGrouping = ResultGroupingTypes.GroupBy
            Else
                If Me.ResultGrouping = ResultGroupingTypes.GroupBy Then
                    Me.ResultGrouping = ResultGroupingTypes.AllRows
                End If
            End If
        End Sub



        Public ReadOnly Property HasAggregation() As Boolean
            Get
                Return (Me.ReturnSetHasAggregation OrElse Me.CriteriaHasAggregation)
            End Get
        End Property

        Public ReadOnly Property CriteriaHasAggregation() As Boolean
            Get
                Dim hasConditionsWithAggs As Boolean = False
                For i As Integer = 0 To Me.WhereConditions.ChildCount - 1
                    If Not Me.WhereConditions.GroupOnlyContainsSameType(Nothing, False, True) Then hasConditionsWithAggs = True
                Next
                Return hasConditionsWithAggs
            End Get
        End Property
        Public ReadOnly Property ReturnSetHasAggregation() As Boolean
            Get
                Dim hasAggs As Boolean = False
                For i As Integer = 0 To Me.ReturnFields.Count - 1
                    If Me.ReturnFields.Item(i).ReturnsAggregate Then hasAggs = True
                Next
                Return hasAggs
            End Get
        End Property


        ''' <summary>
        ''' Lets Service Requestor control UI Objecdt from the query using it, for Query statement generation.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>The Query.QueryIsExecuting should be used to prevent re-entrant Querries</remarks>
        Public ReadOnly Property QueryIsExecuting() As Boolean
            Get
                Return _queryIsExecuting
            End Get
        End Property


        ''' <summary>
        '''  When set to false the invalid element collection run on the query will throw an exceptiion if the invalid elements are encountered in the Query.GetSQL Phase. The default is True (Ingore Invalid Elements)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Property IgnoreInvalidQueryElements() As Boolean
            Get
                Return _ignoreInvalidQueryElements
            End Get
            Set(ByVal value As Boolean)
                _ignoreInvalidQueryElements = value
            End Set
        End Property

        Public Property PreventAutoRenameOnAggregate As Boolean

#End Region


        ' -------------------------------------------------------------------------------------------
        '
        ' SQL Statement Generator Code
        '
        ' -------------------------------------------------------------------------------------------

#Region " SQL Statement Generator Code "

        ''' <summary>
        ''' The flag is reset in Finally so an exception cannot leave later SQL calls stuck in
        ''' schema-only mode.
        ''' </summary>
        Public ReadOnly Property SQLSchema() As String
            Get
                Try
                    _limitSQLToSchemaOnly = True
                    Return SQL(SQLParts.AllParts)
                Finally
                    _limitSQLToSchemaOnly = False
                End Try
            End Get
        End Property

        Public Function SQL() As String
            Return SQL(SQLParts.AllParts)
        End Function

        Public Function SQL(ByVal SQLPart As SQLParts) As String
            '
            ' NB. This routine to be used for display of the SQL ONLY
            '       NOT for Running the SQL at runtime.
            ' Calls supporting private sub procedures to assemble and return
            ' the actual SQL based upon the current collection properties,
            ' with support for query grouping and SQL Parts (Select, Where / Having, From).
            '
            Dim ErrLog As QueryInvalidDefinitionEventArgs = Nothing
            Dim sqls As New StringBuilder
            Dim PromptCancelled As Boolean

            Try

                ' A query that is not loaded yields an empty string and logs no errors.
                If _queryLoaded Then

                    ' QueryIsExecuting is True only while this call runs. Event handlers raised
                    ' during generation can check it to avoid reentry.
                    _queryIsExecuting = True

                    If _tableDic Is Nothing Then _tableDic = New GenericCollection

                    ' Reformat the SQL query into a SQL string.

                    ' Select Group
                    Dim SchemaParamsExist As Boolean
                    If ISSQLPart(SQLParts.SelectPart, SQLPart) Then

                        sqls.Append("SELECT ")

                        If Me.ResultGrouping = ResultGroupingTypes.Distinct Then
                            sqls.Append("DISTINCT ")
                        End If

                        ' In AllRows mode the count replaces the select list directly. In Distinct
                        ' or GroupBy mode the full statement is built and wrapped at the end, so
                        ' rows are counted after grouping.
                        If _CountOverrride AndAlso Me.ResultGrouping = ResultGroupingTypes.AllRows Then
                            sqls.Append("Count(*) ")
                        Else

                            Try
                                If cSchema.DatabaseTopLimitSpecification = TopLimitSpecificationTypes.SQLServerSpec OrElse _
                                     cSchema.DatabaseTopLimitSpecification = TopLimitSpecificationTypes.MSAccessSpec Then

                                    If Not Top Is Nothing AndAlso Top.Length > 0 AndAlso Top.ToLower <> "all" Then
                                        ' If the database uses the MS Access TOP spec and the Top value entered by user is 0 then TOP 1 is used
                                        If (cSchema.DatabaseTopLimitSpecification = TopLimitSpecificationTypes.MSAccessSpec) AndAlso (CType("0" & Top, Integer) = 0) Then
                                            ' Access gets TOP 1 when the value is zero. The "0"
                                            ' prefix makes an empty value convert to 0.
                                            sqls.Append("TOP ").Append("1").Append(" ")
                                        Else
                                            sqls.Append("TOP ").Append(Top).Append(" ")
                                        End If
                                    End If

                                End If

                            Catch ex As Exception
                                BuildErrorLog(Nothing, New Exception("Error processing TOP/Limit specification for limiting the number of rows returned.", ex), True, ErrLog)
                            End Try
                            If _selectList.Count > 0 Then
                                Call GenSQLSelect(sqls, ErrLog)
                            Else
                                sqls.Append("* ")
                            End If
                        End If
                    End If

                    ' The prompt runs after the SELECT list is built and before FROM, and only
                    ' when there are WHERE children. The handler fills in the values that
                    ' BuildConditionPart reads afterwards.
                    If _whereList.ChildCount > 0 Then
                        '
                        ' If we end up cancelling the prompt for special criteria, then abort
                        '   If we don't (for whatever reason), then continue on (with an error).
                        '
                        PromptCancelled = Not CheckFieldsForUserPrompt(ErrLog)
                        ' GoTo leaves the Try block, so the Finally still clears _queryIsExecuting
                        ' before the cancellation is reported at SQLEnd.
                        If PromptCancelled Then GoTo SQLEnd
                    End If


                    If ISSQLPart(SQLParts.FromPart, SQLPart) Then

                        Dim SqlFrom As New StringBuilder
                        GenSQLFrom(SqlFrom, _paramsList, ErrLog)
                        sqls.Append("FROM ").Append(SqlFrom.ToString)
                        SqlFrom = Nothing
                    End If

                    ' WHERE clause
                    If ISSQLPart(SQLParts.WherePart, SQLPart) Then
                        If _whereList.ChildCount > 0 Then
                            sqls.Append("WHERE ")

                            ' Remove the last conjunction from the "WHERE" or "HAVING" statement
                            Dim OrAnd As Int32 = 6 ' "AND " or "OR " + cr
                            '
                            ' Call sub (recursively) to parse the condition tree into SQL terms and append to SQL string.
                            '
                            SchemaParamsExist = GenSQLCondition(SQLParts.WherePart, sqls, _whereList, ErrLog)
                            If Not SchemaParamsExist Then
                                ' When no condition qualified, only "WHERE " is left at the end.
                                ' The window is shifted one character back, so it removes the
                                ' preceding character and "WHERE" and leaves one trailing space.
                                sqls.Remove(sqls.Length - 1 - OrAnd, OrAnd) 'One less - Get rid of the last delimiter
                                OrAnd = 0
                            End If

                            'Ok, so if we are in the builder, we have special feedback needs. If we can't build SQL because of
                            'not having valid conditions in the WHere/Having clause, we still want to return the asked for result
                            'however, we want to blank the query.

                            If _limitSQLToSchemaOnly Then
                                ' SchemaParamsExist holds whether any WHERE condition was emitted.
                                ' Schema-only mode then forces "1=0", so the statement yields the
                                ' columns but no rows.
                                If SchemaParamsExist Then
                                    sqls.Append("AND ")
                                Else
                                    sqls.Append("WHERE ")

                                End If
                                sqls.Append("1=0 ")
                                SchemaParamsExist = True
                            End If

                        Else
                            'If the Where phrase does not exist with SQLSChema, then it is ocluded from the SQL.
                            If _limitSQLToSchemaOnly Then

                                ' Without conditions, schema-only mode still gets a WHERE clause
                                ' that matches no rows.
                                sqls.Append("WHERE 1=0 ")
                                SchemaParamsExist = True
                            End If
                        End If
                    End If

                    'GROUP BY
                    Dim HasGroupBy As Boolean

                    If ISSQLPart(SQLParts.GroupByPart, SQLPart) Then
                        ' Every return field valid in GROUP BY is listed by its full field name,
                        ' in return-field order.
                        If Me.ResultGrouping = ResultGroupingTypes.GroupBy Then
                            For Each oRF As cReturnField In _selectList
                                If oRF.Field IsNot Nothing AndAlso oRF.ValidInGroupBy Then
                                    If Not HasGroupBy Then
                                        sqls.Append("GROUP BY ")
                                        HasGroupBy = True
                                    End If
                                    sqls.Append(oRF.Field.FullFieldName(True)).Append(", ")
                                End If
                            Next
                            If HasGroupBy Then sqls.Remove(sqls.Length - 2, 2).Append(" ")
                        End If
                    End If

                    ' HAVING clause
                    If ISSQLPart(SQLParts.HavingPart, SQLPart) Then
                        ' HAVING is tried only in GroupBy mode. In other modes, aggregated
                        ' criteria go into neither clause.
                        If Me.ResultGrouping = ResultGroupingTypes.GroupBy AndAlso _whereList.ValidChildCount > 0 Then
                            sqls.Append("HAVING ")
                            Dim HasCondition = GenSQLCondition(SQLParts.HavingPart, sqls, _whereList, ErrLog)
                            ' Removes the 7 characters of "HAVING " when no aggregated condition
                            ' was emitted.
                            If Not HasCondition Then sqls.Remove(sqls.Length - 7, 7)
                        End If
                    End If

                    ' Here we check whether the query has count in method
                    If Not _CountOverrride Then

                        ' ORDER BY clause
                        If ISSQLPart(SQLParts.OrderByPart, SQLPart) Then
                            Dim Sorts(_selectList.Count) As cReturnField 'The last element will never be filled, due to zero based indexes, and absence of a field to set a sort order matching the count of the collection.
                            Dim HasOrderBy As Boolean
                            For Each oRF As cReturnField In _selectList
                                ' ReturnSetSortOrder is a position in the ORDER BY, negative for
                                ' unsorted. It must be below Count + 1 to fit Sorts. Gaps are
                                ' allowed: sort orders 2 and 0 emit the field with 0 first.
                                If oRF.ReturnSetSortOrder < 0 Then Continue For
                                Sorts(oRF.ReturnSetSortOrder) = oRF
                                HasOrderBy = True
                            Next

                            If HasOrderBy Then
                                ' Reorder the sql and rebuild as array
                                sqls.Append("ORDER BY ")

                                ' Each sorted field is written by its aggregated name with ASC or
                                ' DESC, and the trailing ", " is cut afterwards.
                                For i As Integer = LBound(Sorts) To UBound(Sorts)
                                    If Not Sorts(i) Is Nothing Then
                                        sqls.Append(Sorts(i).AggregatedFieldName).Append(" ")
                                        If Sorts(i).ReturnSortDirection = sortDirections.Ascending Then
                                            sqls.Append("ASC ")
                                        Else
                                            sqls.Append("DESC ")
                                        End If
                                        sqls.Append(", ")
                                    End If
                                Next
                                sqls.Remove(sqls.Length - 2, 2).Append(" ")
                            End If
                        End If
                    End If

                    ' TOP value added on to the end
                    If ISSQLPart(SQLParts.SelectPart, SQLPart) Then
                        ' Row limits for the other dialects go at the end, after ORDER BY. A "%"
                        ' limit is accepted only for the SQLServerSpec dialect; elsewhere it is a fatal
                        ' error.
                        If Not Top Is Nothing AndAlso Len(Top) > 0 AndAlso Top.Trim.ToLower <> "all" Then
                            If Top.IndexOf("%") >= 0 AndAlso cSchema.DatabaseTopLimitSpecification <> TopLimitSpecificationTypes.SQLServerSpec Then
                                BuildErrorLog(Nothing, "This database does not support '%' as a specification for the number of rows returned", True, ErrLog)
                            Else
                                Select Case cSchema.DatabaseTopLimitSpecification
                                    Case TopLimitSpecificationTypes.MySQLSpec
                                        ' MySQL form "LIMIT offset,count" with offset 0, for
                                        ' example LIMIT 0,10.
                                        sqls.Append("LIMIT 0,").Append(Top.ToString()).Append(" ")
                                    Case TopLimitSpecificationTypes.PostgreSQLSpec
                                        sqls.Append("LIMIT ").Append(Top.ToString()).Append(" ")
                                    Case TopLimitSpecificationTypes.OracleSpec
                                        ' The whole statement becomes "SELECT * FROM(...) WHERE
                                        ' ROWNUM <= n", so the limit applies after the inner
                                        ' ordering.
                                        sqls.Insert(0, "SELECT * FROM(")
                                        sqls.Append(") WHERE ROWNUM <= ").Append(Top.ToString()).Append(" ")
                                    Case Else
                                        ' Do Nothing. LimitSpecificationTypes.SQLServerSpec handled elsewhere.  Other DBs don't support a LIMIT Spec
                                End Select
                            End If
                        End If
                    End If

                    ' Count wrapper for grouped or distinct queries.
                    If _CountOverrride AndAlso Me.ResultGrouping <> ResultGroupingTypes.AllRows Then
                        ' The count wrapper is applied last. For grouped or distinct queries it
                        ' counts the rows left after any row limit.
                        sqls.Insert(0, "Select Count(*) from (")
                        sqls.Append(") as OriginalQuery")
                    End If

                End If

            Catch ex As Exception
                BuildErrorLog(Nothing, "An unexpected error occured in generating the SQL for the query.", True, ErrLog)
            Finally
                'Keeps the GUI either in or out of the executing
                _queryIsExecuting = False

            End Try
SQLEnd:
            ' The SQL is returned only when there were no errors, or only non-fatal errors while
            ' IgnoreInvalidQueryElements is True. Otherwise the QueryInvalidDefinition handler
            ' gets the log and an empty string is returned. If nothing handles that event,
            ' InvalidQueryDefinitionException is thrown.
            If Not PromptCancelled AndAlso (ErrLog Is Nothing OrElse (Not ErrLog.ErrorsAreFatal AndAlso IgnoreInvalidQueryElements)) Then
                Return sqls.ToString
            Else
                If ErrLog Is Nothing Then ErrLog = New QueryInvalidDefinitionEventArgs
                ErrLog.PromptWasCancelled = PromptCancelled
                If QueryInvalidDefinitionEvent IsNot Nothing Then
                    RaiseEvent QueryInvalidDefinition(Me, ErrLog)
                Else
                    If ErrLog.PromptWasCancelled Then
                        Throw New InvalidQueryDefinitionException("The prompt for values dialoge was canceled", Nothing, ErrLog)
                    End If
                    Throw New InvalidQueryDefinitionException(String.Format("{0} errors were encountered while building the SQL string.", ErrLog.Count), Nothing, ErrLog)
                End If
                Return String.Empty 'This doesn't betray an error to the caller.

            End If

        End Function

#End Region

        Public Property Tag() As Object
            Get
                Return _tag
            End Get
            Set(ByVal Value As Object)
                _tag = Value
            End Set
        End Property

        ''' <summary>
        ''' Created on first use and filled by ObtainFunctionList.
        ''' </summary>
        Friend ReadOnly Property ValueFunctions() As cValueFunctionList
            Get
                If _ValueFunctions Is Nothing Then
                    _ValueFunctions = New cValueFunctionList
                End If

                Return _ValueFunctions
            End Get
        End Property

        Private Property QueryUsesLike() As Boolean
            Get
                Return _queryUsesLike
            End Get
            Set(ByVal value As Boolean)
                _queryUsesLike = value
            End Set
        End Property

        Public Shared Property TraceRelations As Boolean
            Get
                Return _TraceRelations
            End Get
            Set(value As Boolean)
                _TraceRelations = value
            End Set
        End Property


    End Class
End Namespace
