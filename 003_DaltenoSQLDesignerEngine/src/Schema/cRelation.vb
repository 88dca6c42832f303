Imports System.Text
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Schema

Namespace Schema

  ''' <summary>
  ''' Defines a Join that can be made between 2 <see cref="cTable">tables</see>
  ''' </summary>
  ''' <remarks>Each cRelation object represents an underlying <see cref="DataRelation">DataRelation</see> object</remarks>
  Public Class cRelation

    Public RelationUI As IRelationObject

    ''' <summary>
    ''' Initializes the relationship definition based on an existing DataRelation object
    ''' </summary>
    Public Sub New(ByVal rel As DataRelation)
      ' ProcessRelation must run first, because ParentTable, ChildTable and the UI factory all
      ' read the stored DataRelation.
      ProcessRelation(rel)
      CreateUIObjects()
      Me.ParentTable.ChildRelations.Add(Me)
      Me.ChildTable.ParentRelations.Add(Me)
    End Sub

    ''' <summary>
    ''' Initializes the relationship with new parent and child table
    ''' </summary>
    ''' <remarks>Adds relationship to underlying dataset</remarks>
    Public Sub New(ByRef ParentTable As cTable, ByRef ChildTable As cTable, ByRef ParentFields() As cField, ByRef Operators() As joinOperatorTypes, ByRef ChildFields() As cField, ByRef RelationJoinType As joinType)
      Try
        ' The DataRelation is named from the two aliases, so aliases "O" and "C" give "O_C". Any
        ' failure is rethrown as InvalidOperationException with the original as the inner
        ' exception. Operators needs at least as many entries as ParentFields.
        Dim r As New DataRelation(ParentTable.AliasName & "_" & ChildTable.AliasName, _
          cFields.FieldsToDataColumns(ParentFields), cFields.FieldsToDataColumns(ChildFields))
        ParentTable.DataTbl.DataSet.Relations.Add(r)
        ProcessRelation(r)
        Me.Join = RelationJoinType
        ' Operators are keyed by parent field name and can only be stored once _rel is set.
        For item As Integer = 0 To UBound(ParentFields)
          Me.JoinOperators(ParentFields(item).FieldName) = Operators(item)
        Next
        CreateUIObjects()
        Me.ParentTable.ChildRelations.Add(Me)
        Me.ChildTable.ParentRelations.Add(Me)
      Catch ex As Exception
        Throw New InvalidOperationException(String.Format("Error creating join.  The join specification between tables '{0}' and '{1}' is invalid.", ParentTable.AliasName, ChildTable.AliasName), ex)
      End Try
    End Sub

    Public Sub CreateUIObjects()
      If Me.ParentTable.Schema.HasGUI Then
        RelationUI = Me.ParentTable.Schema.GUI.CreateRelation(Me)
      End If
    End Sub

    ''' <summary>
    ''' The underlying DataRelation for this cRelation
    ''' </summary>
    Private _rel As DataRelation

    Private _ExtProps As SchemaExtendedProperties

    Private _parentFields As cFields
    Private _childFields As cFields

    ''' <summary>
    ''' Sets/re-sets the underlying DataRelation for this cRelation
    ''' </summary>
    Private Sub ProcessRelation(ByVal relation As DataRelation)
      ' currentJoin is only read so that the Join getter runs, which writes a JoinType entry onto
      ' the new relation when none was carried over.
      Dim currentJoin As joinType
      'Transfer existing values to new relationship
      If Not (_rel Is Nothing) Then
        ' Copies the join type, operators, conjunction and mandatory flag from the previous
        ' relation, so replacing the DataRelation keeps these settings.
        For Each entry As DictionaryEntry In _rel.ExtendedProperties
          relation.ExtendedProperties.Add(entry.Key, entry.Value)
        Next
        _rel.ExtendedProperties.Clear()
      End If
      _rel = relation
      _parentFields = New cFields(Nothing)
      ' Each column must carry its cField under the "cField" extended property, because the field
      ' lists are rebuilt from those.
      For Each col As DataColumn In _rel.ParentColumns
        _parentFields.Add(CType(col.ExtendedProperties("cField"), cField))
      Next

      _childFields = New cFields(Nothing)
      For Each col As DataColumn In _rel.ChildColumns
        _childFields.Add(CType(col.ExtendedProperties("cField"), cField))
      Next

      ' The "cRelation" entry maps the DataRelation back to this wrapper.
      If relation.ExtendedProperties.Contains("cRelation") Then
        relation.ExtendedProperties("cRelation") = Me
      Else
        relation.ExtendedProperties.Add("cRelation", Me)
      End If

      ' The extended-properties wrapper is rebuilt only when the parent table has a schema, and
      ' the old one is closed first.
      If Not (ParentTable Is Nothing) AndAlso Not (ParentTable.Schema Is Nothing) Then
        If Not _ExtProps Is Nothing Then _ExtProps.Close()
        _ExtProps = New SchemaExtendedProperties(relation.ExtendedProperties, Me.ParentTable.Schema)
      End If
      'Ensures the join type is stored on the relation
      currentJoin = Me.Join
    End Sub

    Public ReadOnly Property ExtendedProperties() As SchemaExtendedProperties
      Get
        Return _ExtProps
      End Get
    End Property

    Public ReadOnly Property ParentTable() As cTable
      Get
        ' Tables are resolved through the "cTable" extended property of each DataTable.
        Return CType(_rel.ParentTable.ExtendedProperties("cTable"), cTable)
      End Get
    End Property

    Public ReadOnly Property ChildTable() As cTable
      Get
        Return CType(_rel.ChildTable.ExtendedProperties("cTable"), cTable)
      End Get
    End Property

    Public ReadOnly Property ParentFields() As cField()
      Get
        ' Returns a new array on every call, so changing it does not change the relation.
        Dim result(_parentFields.Count - 1) As cField
        For item As Integer = 0 To (_parentFields.Count - 1)
          result(item) = _parentFields.Item(item)
        Next
        Return result
      End Get
    End Property

    Default Public Overloads Property JoinOperators(ByVal parentField As String) As joinOperatorTypes
      Get
        ' Reading a missing operator stores Equal, so this getter changes the extended properties.
        If Not _rel.ExtendedProperties.Contains(parentField) Then
          _rel.ExtendedProperties.Add(parentField, joinOperatorTypes.Equal)
          Return joinOperatorTypes.Equal
        End If
        ' Converts by name: the stored text is looked up in the enum's name list and its position
        ' is used as the value. This relies on joinOperatorTypes values running 0, 1, 2 in
        ' declared order.
        Return CType(System.Array.IndexOf([Enum].GetNames(GetType(joinOperatorTypes)), _rel.ExtendedProperties(parentField).ToString), joinOperatorTypes)
      End Get
      Set(ByVal value As joinOperatorTypes)
        ' This getter call also creates an Equal entry when none exists.
        If JoinOperators(parentField) <> value Then
          If Not _rel.ExtendedProperties.Contains(parentField) Then
            If value <> joinOperatorTypes.Equal Then
              _rel.ExtendedProperties.Add(parentField, value)
              ParentTable.Schema.NeedsSaving = True
            End If
          Else
            ' Equal is the default, so it is kept by removing the entry rather than storing it.
            If value <> joinOperatorTypes.Equal Then
              _rel.ExtendedProperties(parentField) = value
              ParentTable.Schema.NeedsSaving = True
            Else
              _rel.ExtendedProperties.Remove(parentField)
              ParentTable.Schema.NeedsSaving = True
            End If
          End If
        End If
      End Set
    End Property

    Public ReadOnly Property ChildFields() As cField()
      Get
        Dim result(_childFields.Count - 1) As cField
        For item As Integer = 0 To (_childFields.Count - 1)
          result(item) = _childFields.Item(item)
        Next
        Return result
      End Get
    End Property

    ''' <summary>
    ''' Gets the underlying <see cref="System.Data.DataRelation">DataRelation</see> object
    ''' </summary>
    Public ReadOnly Property DataRel() As DataRelation
      Get
        Return _rel
      End Get
    End Property

    ''' <summary>
    ''' Sets the underlying fields used in the relation
    ''' </summary>
    Public Sub SetFields(ByVal ParentFields() As cField, ByVal Operators() As joinOperatorTypes, ByVal ChildFields() As cField)
      ' All three arrays must be non-empty and equal in length, because element 0 is used to find
      ' each table.
      If ParentFields Is Nothing _
      OrElse Operators Is Nothing _
      OrElse ChildFields Is Nothing _
      OrElse ParentFields.Length <> Operators.Length Then
        Throw New ArgumentException("All paramater arrays must exist and be of equal length")
      End If
      If ParentFields.Length <> ChildFields.Length Then
        Throw New ArgumentException("Parent and Child field arrays must contain the same number of columns")
      End If
      Dim ds As DataSet = _rel.DataSet
      ds.Relations.Remove(_rel)

      ' Any constraint carrying the old relation's name is dropped from both tables along with the
      ' old relation.
      If ParentFields(0).Table.DataTbl.Constraints.Contains(_rel.RelationName) Then ParentFields(0).Table.DataTbl.Constraints.Remove(_rel.RelationName)
      If ChildFields(0).Table.DataTbl.Constraints.Contains(_rel.RelationName) Then ChildFields(0).Table.DataTbl.Constraints.Remove(_rel.RelationName)

      Dim r As New DataRelation(ParentFields(0).Table.AliasName & "_" & ChildFields(0).Table.AliasName, _
        cFields.FieldsToDataColumns(ParentFields), cFields.FieldsToDataColumns(ChildFields))
      ' Operators are written before ProcessRelation, so they land on the old DataRelation and are
      ' then copied to the new one with the other extended properties.
      For item As Integer = 0 To UBound(ParentFields)
        Me.JoinOperators(ParentFields(item).FieldName) = Operators(item)
      Next

      ds.Relations.Add(r)
      ProcessRelation(r)
      Me.ParentTable.Schema.NeedsSaving = True
    End Sub

    ''' <summary>
    ''' Gets or sets the type of relationship from the select table
    ''' </summary>
    ''' <remarks>The relationship is stored as an extended property, the default is <see cref="joinType.Inner">Inner</see> for new relationships</remarks>
    Public Property Join() As joinType
      Get
        Dim j As joinType
        ' Falls back to the parent table's stored join type, then to Inner, and writes the result
        ' onto the relation. New relations from one parent table therefore start with the join
        ' type last set there. The value is stored as Integer.
        If _rel.ExtendedProperties.Contains("JoinType") Then
          j = CType(_rel.ExtendedProperties("JoinType"), joinType)
        Else
          If _rel.ParentTable.ExtendedProperties.Contains("JoinType") Then
            j = CType(_rel.ParentTable.ExtendedProperties("JoinType"), joinType)
          Else
            j = joinType.Inner
            _rel.ParentTable.ExtendedProperties("JoinType") = CInt(j)
          End If
          _rel.ExtendedProperties("JoinType") = CInt(j)
        End If
        Return j
      End Get
      Set(ByVal value As joinType)
        If Join <> value Then
          ' Also written on the parent table so the next relation from it defaults to this type.
          _rel.ParentTable.ExtendedProperties("JoinType") = CInt(value)
          _rel.ExtendedProperties("JoinType") = CInt(value)
          Me.ParentTable.Schema.NeedsSaving = True
          If Me.ParentTable.Schema.HasGUI _
          AndAlso (Not (Me.RelationUI Is Nothing)) Then
            Me.RelationUI.JoinType = value
          End If
        End If
      End Set
    End Property

    ''' <summary>
    ''' Determines if the parent table should include all records, even if no record exists in the child table
    ''' </summary>
    ''' <value>Read/Write Boolean</value>
    ''' <remarks>This is set by modifying the Join property value</remarks>
    Public Property IncludeAllFromParent() As Boolean
      Get
        ' The parent side keeps all rows for LeftOuter and FullOuter.
        Return (Join = joinType.LeftOuter _
                OrElse Join = joinType.FullOuter)
      End Get
      Set(ByVal Value As Boolean)
        If IncludeAllFromParent <> Value Then
          ' Only the parent side changes: Inner becomes LeftOuter and RightOuter becomes
          ' FullOuter. Clearing reverses this.
          If Value Then
            Select Case Join
              Case joinType.RightOuter
                Join = joinType.FullOuter
              Case joinType.Inner
                Join = joinType.LeftOuter
            End Select
          Else
            Select Case Join
              Case joinType.FullOuter
                Join = joinType.RightOuter
              Case joinType.LeftOuter
                Join = joinType.Inner
            End Select
          End If
        End If
      End Set
    End Property

    ''' <summary>
    ''' Determines if the child table should include all records, even if no record exists in the parent table
    ''' </summary>
    ''' <remarks>This is set by modifying the Join property value</remarks>
    Public Property IncludeAllFromChild() As Boolean
      Get
        ' The child side keeps all rows for RightOuter and FullOuter.
        Select Case Join
          Case joinType.FullOuter, joinType.RightOuter
            Return True
          Case joinType.Inner, joinType.LeftOuter
            Return False
        End Select
      End Get
      Set(ByVal Value As Boolean)
        If IncludeAllFromChild <> Value Then
          ' Only the child side changes: Inner becomes RightOuter and LeftOuter becomes FullOuter.
          ' Clearing reverses this.
          If Value Then
            Select Case Join
              Case joinType.LeftOuter
                Me.Join = joinType.FullOuter
              Case joinType.Inner
                Me.Join = joinType.RightOuter
            End Select
          Else
            Select Case Join
              Case joinType.FullOuter
                Me.Join = joinType.LeftOuter
              Case joinType.RightOuter
                Me.Join = joinType.Inner
            End Select
          End If
        End If
      End Set
    End Property

    ''' <summary>
    ''' Gets the type of join conjuctions to apply across multiple fields
    ''' </summary>
    ''' <remarks>String array contains 2 elements.  The first is 
    ''' any inversion required across the entire join definition, 
    ''' the second element is the conjunction placed between the individual clauses of the join definition. 
    ''' The join conjunction is stored as an extended property.</remarks>
    Private Function JoinConjunctionString() As String()
      ' Element 0 is written once after ON, and element 1 goes between clauses.
      Select Case JoinConjunction
        Case Common.ConjunctionTypes.ANDConjunction
          Return New String() {"", "AND "}
        Case Common.ConjunctionTypes.NotANDConjunction
          Return New String() {"NOT ", "AND "}
        Case Common.ConjunctionTypes.ORConjunction
          Return New String() {"", "OR "}
        Case Common.ConjunctionTypes.NotORConjunction
          Return New String() {"NOT ", "OR "}
      End Select
    End Function

    ''' <summary>
    ''' Gets or sets the join conjunction when there are multiple fields joined
    ''' </summary>
    ''' <remarks>The join conjunction is stored as an extended property</remarks>
    Public Property JoinConjunction() As Common.ConjunctionTypes
      Get
        ' A missing entry means AND. The entry is only written when a different value is set.
        If Not _rel.ExtendedProperties.Contains("JoinConjunction") Then
          Return Common.ConjunctionTypes.ANDConjunction
        Else
          Return CType(_rel.ExtendedProperties("JoinConjunction"), Common.ConjunctionTypes)
        End If
      End Get
      Set(ByVal value As Common.ConjunctionTypes)
        If JoinConjunction <> value Then
          If Not _rel.ExtendedProperties.Contains("JoinConjunction") Then
            _rel.ExtendedProperties.Add("JoinConjunction", value)
          Else
            _rel.ExtendedProperties("JoinConjunction") = value
          End If

          Me.ParentTable.Schema.NeedsSaving = True
        End If
      End Set
    End Property

    ''' <summary>
    ''' Gets or set whether the join is mandatory
    ''' </summary>
    ''' <remarks>The join state is stored as an extended property</remarks>
    Public Property MandatoryJoin() As Boolean
      Get
        ' A missing entry means mandatory. Only False is stored, and setting True removes it.
        If Not _rel.ExtendedProperties.Contains("MandatoryJoin") Then
          Return True
        Else
          Return CBool(_rel.ExtendedProperties("MandatoryJoin"))
        End If
      End Get
      Set(ByVal value As Boolean)
        If Not _rel.ExtendedProperties.Contains("MandatoryJoin") Then
          If Not value Then
            _rel.ExtendedProperties.Add("MandatoryJoin", value)
            Me.ParentTable.Schema.NeedsSaving = True
          End If
        Else
          If value Then
            _rel.ExtendedProperties.Remove("MandatoryJoin")
            Me.ParentTable.Schema.NeedsSaving = True
          End If
        End If
      End Set
    End Property

    ''' <summary>
    ''' Converts the relationship definition to SQL text (the join conditions) and adds to the FROM clause of the passed in sql
    ''' </summary>
    ''' <param name="sqls">The SQL Statement to add the join conditions to</param>
    Friend Sub JoinToSQL(ByVal sqls As StringBuilder, ByVal schemaParams As cConditionGroup, ByVal errLog As QueryInvalidDefinitionEventArgs)
      JoinToSQL(sqls, schemaParams, False, errLog)
    End Sub

    ''' <summary>
    ''' Converts the relationship definition to SQL text (the join conditions) and adds to the FROM clause of the passed in sql
    ''' </summary>
    ''' <param name="sqls">The SQL Statement to add the join conditions to</param>
    ''' <param name="ReverseJoin">reverses the order of the tables in the join (ie. The parent becomes the child and vice versa)</param>
    Friend Sub JoinToSQL(ByVal sqls As StringBuilder, ByVal schemaParams As cConditionGroup, ByVal ReverseJoin As Boolean, ByVal errLog As QueryInvalidDefinitionEventArgs)
      Dim conj() As String = JoinConjunctionString()

      '--Determine join type
      Select Case Join
        ' Inner and full outer read the same either way round. Left and right swap when reversed
        ' so that the same table keeps its unmatched rows.
        Case joinType.Inner
          sqls.Append("INNER JOIN ")
        Case joinType.FullOuter
          sqls.Append("FULL OUTER JOIN ")
        Case joinType.LeftOuter
          If Not ReverseJoin Then
            sqls.Append("LEFT OUTER JOIN ")
          Else 'reverse join
            sqls.Append("RIGHT OUTER JOIN ")
          End If
        Case joinType.RightOuter
          If Not ReverseJoin Then
            sqls.Append("RIGHT OUTER JOIN ")
          Else 'reverse join
            sqls.Append("LEFT OUTER JOIN ")
          End If
      End Select

      '--Determine the relative parts of the relation to include in the query
      If Not ReverseJoin Then
        ' The table named after JOIN is the child normally and the parent when reversed.
        sqls.Append(ChildTable.ActualTableNameWithDelimiters(schemaParams, errLog)).Append(" "c)
        ' The alias is written unless the table is a standard view whose actual name already
        ' matches its alias.
        If ChildTable.TableType <> tableTypes.Table OrElse ChildTable.ActualTableName.ToLower.Trim <> ChildTable.AliasName.ToLower.Trim Then
          'Only alias if it is a source view with a different alias name
          'or not a view
          sqls.Append(DBDelim(ChildTable.AliasName, True, False)).Append(" "c)
        End If
      Else
        'Inversion of the join (ie the ParentTable and ChildTable defined here are reversed in the query)
        sqls.Append(ParentTable.ActualTableNameWithDelimiters(schemaParams, errLog)).Append(" "c)
        If ParentTable.TableType <> tableTypes.Table OrElse ParentTable.ActualTableName.Trim <> ParentTable.AliasName.Trim Then
          'Only alias if it is a source view with a different alias name
          'or not a view
          sqls.Append(DBDelim(ParentTable.AliasName, True, False)).Append(" "c)
        End If
      End If

      'Append the join definitions
      sqls.Append("ON ").Append(conj(0))
      ' Each clause always reads parent alias, operator, child alias, even when reversed, so an
      ' operator such as > keeps its meaning. Two field pairs with AND give "ON P.a = C.b AND  P.c
      ' = C.d".
      For item As Integer = 0 To (_parentFields.Count - 1)
        sqls.Append(DBDelim(ParentTable.AliasName, True, False)).Append(".").Append(_parentFields.Item(item).FieldNameWithDelimiters)
        sqls.Append(JoinOperatorToText(Me.JoinOperators(_parentFields.Item(item).FieldName)))
        sqls.Append(DBDelim(ChildTable.AliasName, True, False)).Append(".").Append(_childFields.Item(item).FieldNameWithDelimiters).Append(" "c)
        If item < (_parentFields.Count - 1) Then sqls.Append(conj(1)).Append(" "c)
      Next

      If cSchema.DatabaseRequiresJoinGrouping Then
        ' Inserts at the start of the whole builder, so all text written before this join is
        ' enclosed too, and successive joins nest the parentheses.
        sqls.Insert(0, "(")
        sqls.Append(")").Append(" "c)
      End If
    End Sub

    ''' <summary>
    ''' An unknown operator returns Nothing, which Append writes as nothing.
    ''' </summary>
    Private Function JoinOperatorToText(ByVal OperatorType As joinOperatorTypes) As String
      Select Case OperatorType
        Case joinOperatorTypes.Equal
          Return " = "
        Case joinOperatorTypes.GreaterThan
          Return " > "
        Case joinOperatorTypes.GreaterThanOrEqual
          Return " >= "
        Case joinOperatorTypes.LessThan
          Return " < "
        Case joinOperatorTypes.LessThanOrEqual
          Return " <= "
        Case joinOperatorTypes.NotEqual
          Return " <> "
      End Select
    End Function

    ''' <summary>
    ''' Matches the field on either side of the join.
    ''' </summary>
    Public Function Contains([field] As cField) As Boolean
      If Array.IndexOf(Of cField)(ChildFields, [field]) > -1 Then
        Return True
      ElseIf Array.IndexOf(Of cField)(ParentFields, [field]) > -1 Then
        Return True
      Else
        Return False
      End If
    End Function

    Public Sub Remove()
      ' Only detaches from the parent table's child relations. That collection's Remove also
      ' clears the child side, the DataSet entry and the UI.
      Me.ParentTable.ChildRelations.Remove(Me)
    End Sub
  End Class
End Namespace
