' Shows schema tables, fields and relationships in a property grid through three PropertyBag
' instances that store no values. Each read and each write goes to whichever engine object is
' current. SetupProps declares every spec once and routes all GetValue and SetValue events into
' PropsValue. PropsValue picks the target object from the spec's category and the member from the
' spec's name. Setting ActiveEngineObject picks the bag that the attached uPropertyWindow shows
' and makes the grid re-read it.
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Schema
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class cSchemaPropertyBag
  ''' <summary>
  ''' The field bag also carries the table specs, which SetupProps appends at the end, so a selected
  ''' field lists its table's properties too.
  ''' </summary>
  Private _FieldProps As PropertyBag
  Private _TableProps As PropertyBag
  Private _RelationshipProps As PropertyBag
  Private Const FieldPropCat As String = "Field Properties"
  Private Const TablePropCat As String = "Table Properties"
  Private Const RelationshipPropCat As String = "Relationship Properties"
  ''' <summary>
  ''' The cTable, cField or cRelation now being edited, or Nothing. PropsValue converts it according
  ''' to the category of the spec being read or written.
  ''' </summary>
  Private _ActiveEngineObject As Object
  ''' <summary>
  ''' Optional grid host. While it is Nothing, setting ActiveEngineObject only records the object.
  ''' </summary>
  Private _PropertyWindow As uPropertyWindow

  ''' <summary>
  ''' Wraps a composite string so the grid cell shows a summary word rather than the raw text. For
  ''' ComparisonTypes the owner is the cField the list came from.
  ''' </summary>
  Public Class CompositeStringProperty
    Public CurrentValue As String
    Public OwningObject As Object
    Public DefaultValue As String

    Public Sub New(ByVal CurrentValue As String, ByVal DefaultValue As String, ByVal OwningObject As Object)
      Me.CurrentValue = CurrentValue
      Me.OwningObject = OwningObject
      Me.DefaultValue = DefaultValue
    End Sub
    ''' <summary>
    ''' For example, ComparisonTypes is built with an empty DefaultValue, so an empty list shows
    ''' Standard and a list such as "a,b" shows Custom.
    ''' </summary>
    Public Overrides Function ToString() As String
      If CurrentValue <> DefaultValue Then Return "Custom" Else Return "Standard"
    End Function
  End Class

  ''' <summary>
  ''' The bags and specs are built once per instance and then reused for every object that is
  ''' selected later.
  ''' </summary>
  Public Sub New()
    SetupProps()
  End Sub

  Private Sub SetupProps()
    _FieldProps = New PropertyBag
    _TableProps = New PropertyBag
    _RelationshipProps = New PropertyBag

    ' All three bags share the same two handlers, and PropsValue tells them apart by the spec's
    ' category, not by the sender.
    AddHandler _FieldProps.GetValue, AddressOf Props_GetValue
    AddHandler _FieldProps.SetValue, AddressOf Props_SetValue
    AddHandler _TableProps.GetValue, AddressOf Props_GetValue
    AddHandler _TableProps.SetValue, AddressOf Props_SetValue
    AddHandler _RelationshipProps.GetValue, AddressOf Props_GetValue
    AddHandler _RelationshipProps.SetValue, AddressOf Props_SetValue
    With _TableProps.Properties
      .Add(New PropertySpec("TableDisplayName", "Table Display Name", GetType(String), TablePropCat, "The table name that will be displayed in the Query Designer. Defaults to AliasName."))
      ' RefreshProperties.All makes the grid re-read every property after the alias changes, so
      ' the display-name and table-name defaults that PropsValue derives from AliasName are
      ' updated.
      .Add(New PropertySpec("TableAliasName", "Table Alias Name", GetType(String), TablePropCat, "The table alias name (ie: Table AS AliasName).").AddAttributeRange(New RefreshPropertiesAttribute(RefreshProperties.All)))
      .Add(New PropertySpec("TableName", "Table Name", GetType(String), TablePropCat, "The actual name of the table in the DBMS. Defaults to AliasName."))
      ' The DialogUITypeEditor type installs the modal editor. The DialogUIEditorAttribute gives
      ' that editor its dialog title and the fTextEdit type it creates.
      .Add(New PropertySpec("TableSourceSQL", "Table Source SQL", GetType(String), TablePropCat, "The source SQL statement that must be executed to obtain the table. This property is used when the tableType property is set to Query or SQL Designer Query (for SQL Designer Query the GUID of the XDQ file is required).", "", GetType(DialogUITypeEditor), "").AddAttributeRange(New DialogUIEditorAttribute("Table Source SQL", GetType(fTextEdit))))
      .Add(New PropertySpec("TableType", "Table Type", GetType(tableTypes), TablePropCat, "This defines whether the table is an actual table in the databse, the result of a SQL query or the result of a SQLDesigner Query, if the result of a SQL Query or SQL Designer Query then the Table Source SQL must be filled in."))
    End With
    With _FieldProps.Properties
      ' A refresh is needed because FieldDisplayName takes its default from FieldName, and
      ' FieldAliasName may take its default from either of these two names.
      .Add(New PropertySpec("FieldName", "Field Name", GetType(String), FieldPropCat, "The actual field name").AddAttributeRange(New RefreshPropertiesAttribute(RefreshProperties.All)))
      .Add(New PropertySpec("FieldDisplayName", "Field Display Name", GetType(String), FieldPropCat, "This is the name that will be displayed in the field pickers").AddAttributeRange(New RefreshPropertiesAttribute(RefreshProperties.All)))
      .Add(New PropertySpec("FieldAliasName", "Field Alias Name", GetType(String), FieldPropCat, "The field name used in the returnset (ie: fieldName AS AliasName)."))
      .Add(New PropertySpec("Description", "Description", GetType(String), FieldPropCat, "Allows a description of what the field represents.", "", GetType(DialogUITypeEditor), "").AddAttributeRange(New DialogUIEditorAttribute("Field Description", GetType(fTextEdit))))
      .Add(New PropertySpec("FieldType", "Field Type", GetType(fieldTypes), FieldPropCat, "The Field's Type. Value type or Expression"))
      ' The spec is read-only, and PropsValue has no write branch for it, only a read of
      ' f.FieldDataType.
      .Add(New PropertySpec("FieldDataType", "Field Data Type", GetType(fieldDataTypes), FieldPropCat, "The Field's DataType. If the field is not used in a Condition, its datatype may not be specified.").AddAttributeRange(ReadOnlyAttribute.Yes))
      .Add(New PropertySpec("Expression", "Expression", GetType(String), FieldPropCat, "If the field's type is expression, this will be used to build the field value", "", GetType(DialogUITypeEditor), "").AddAttributeRange(New DialogUIEditorAttribute("Expression", GetType(fTextEdit))))
      .Add(New PropertySpec("ExpressionIsAggregate", "Expression Is Aggregate", GetType(AutoBoolean), FieldPropCat, "If the field's type is expression, sets if it contains an aggregation (eg count, min, max) and place any queries on the field in the having clause, auto (the default) will work it out automatically, true will force it on and false will force it off.", AutoBoolean.auto))
      ' The cell value is the field's own cValueData object. A confirmed dialog copies back only
      ' its ValueDataType.
      .Add(New PropertySpec("OptionValueSource", "Option Value Source", GetType(cValueData), FieldPropCat, "Defines the type of values that can be used to satisfy a queries' 'where' clause that uses this field.", ValueDataTypes.UserSupplied, GetType(DialogUITypeEditor), String.Empty).AddAttributeRange(New DialogUIEditorAttribute("Option Value Source", GetType(fValueDataEditor))))
      ' It is typed as CompositeStringProperty so the cell shows Standard or Custom through
      ' ToString instead of the joined list.
      .Add(New PropertySpec("ComparisonTypes", "Comparison Types", GetType(CompositeStringProperty), FieldPropCat, "Defines the subset of Comparison types that you want to apply to this field.", "Standard", GetType(DialogUITypeEditor), String.Empty).AddAttributeRange(New DialogUIEditorAttribute("Comparison Types", GetType(fFieldComparisonsEditor))))
      .Add(New PropertySpec("UnicodeField", "Unicode Field", GetType(Boolean), FieldPropCat, "Is the field data in unicode.", False))
      .Add(New PropertySpec("AvailableInCriteria", "Available In Criteria", GetType(Boolean), FieldPropCat, "True if the field is to be available for inclusion in a AvailInCriteria."))
      .Add(New PropertySpec("AvailableInReturnset", "Available In Returnset", GetType(Boolean), FieldPropCat, "True if the field is to be available for inclusion in a returnset."))
      .Add(New PropertySpec("EditorType", "Editor Type", GetType(cValueEditorData), FieldPropCat, "The type of editor to use for values in a criteria condition for the field.", ValueEditorTypes.AutoSelect, GetType(DialogUITypeEditor), String.Empty).AddAttributeRange(New DialogUIEditorAttribute("Value Editor Select", GetType(fValueEditorSelect))))
      ' This must run after the table specs are added. Their TablePropCat category sends them to
      ' the table branch of PropsValue, which resolves a selected field to its Table.
      .AddRange(_TableProps.Properties.ToArray)
    End With
    With _RelationshipProps.Properties
      ' ParentTable and ChildTable are read-only. PropsValue fills them from each table's
      ' AliasName and never writes them.
      .Add(New PropertySpec("ParentTable", "Parent Table", GetType(String), RelationshipPropCat, "This is the 'left' table of the relationship").AddAttributeRange(ReadOnlyAttribute.Yes))
      .Add(New PropertySpec("ChildTable", "Child Table", GetType(String), RelationshipPropCat, "This is the 'right' table of the relationship").AddAttributeRange(ReadOnlyAttribute.Yes))
      ' The join type and the three flags below each refresh the whole grid, so all of them are
      ' re-read after any one of them changes.
      .Add(New PropertySpec("JoinType", "Join Type", GetType(joinType), RelationshipPropCat, "The type of the join").AddAttributeRange(New RefreshPropertiesAttribute(RefreshProperties.All)))
      .Add(New PropertySpec("IncludeAllFromParent", "Include All From Parent", GetType(Boolean), RelationshipPropCat, "Determines the type of join used, this will ensure all rows from the 'Left' table are included in the result.").AddAttributeRange(New RefreshPropertiesAttribute(RefreshProperties.All)))
      .Add(New PropertySpec("IncludeAllFromChild", "Include All From Child", GetType(Boolean), RelationshipPropCat, "Determines the type of join used, this will ensure allrows from the 'Right' table are included in the result.").AddAttributeRange(New RefreshPropertiesAttribute(RefreshProperties.All)))
      .Add(New PropertySpec("MandatoryJoin", "Always Include Join", GetType(Boolean), RelationshipPropCat, "If set, this join will always be included in a query even if the joined table is not referenced.").AddAttributeRange(New RefreshPropertiesAttribute(RefreshProperties.All)))
    End With
  End Sub

  Private Sub Props_GetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
    PropsValue(e, False)
  End Sub
  Private Sub Props_SetValue(ByVal sender As Object, ByVal e As PropertySpecEventArgs)
    PropsValue(e, True)
  End Sub

  ''' <summary>
  ''' One dispatcher handles both directions. With SetValue True it copies e.Value into the engine
  ''' object. With False it fills e.Value, and for some specs also e.Prop.DefaultValue. An unmatched
  ''' name, or a target that resolves to Nothing, leaves e untouched.
  ''' </summary>
  Private Sub PropsValue(ByVal e As PropertySpecEventArgs, ByVal SetValue As Boolean)
    Select Case e.Prop.Category
      Case FieldPropCat
        ' The field branch treats the active object as a cField through an implicit conversion.
        Dim f As cField = _ActiveEngineObject
        If Not (f Is Nothing) Then
          Select Case e.Prop.Name
            Case "FieldDisplayName"
              If SetValue Then
                f.DisplayName = e.Value
              Else
                ' The default is reset on each read, so it follows the field's current FieldName
                ' rather than a value fixed in SetupProps.
                e.Prop.DefaultValue = f.FieldName
                e.Value = f.DisplayName
              End If
            Case "FieldName"
              If SetValue Then
                f.FieldName = e.Value
              Else
                e.Value = f.FieldName
              End If
            Case "FieldAliasName"
              If SetValue Then
                f.AliasName = e.Value
              Else
                ' The alias default is worked out again on each read. With NoAlias it is the raw
                ' FieldName; otherwise it is the display name passed through cSchema.SQLIfy. A
                ' change to the preference or to either name shows up on the next read.
                If f.Table.Schema.AliasPreference = AliasDefaultPreferences.NoAlias Then
                  e.Prop.DefaultValue = f.FieldName
                Else
                  e.Prop.DefaultValue = cSchema.SQLIfy(f.DisplayName)
                End If
                e.Value = f.AliasName
              End If
            Case "Description"
              If SetValue Then
                f.Description = e.Value
              Else
                e.Value = f.Description
              End If
            Case "FieldDataType"
              ' This runs for reads and writes alike, but the read-only spec keeps the grid from
              ' writing it.
              e.Value = f.FieldDataType
            Case "FieldType"
              If SetValue Then
                f.FieldType = e.Value
              Else
                e.Value = f.FieldType
              End If
            Case "Expression"
              If SetValue Then
                f.CalcExpression = e.Value
              Else
                e.Value = f.CalcExpression
              End If
            Case "ExpressionIsAggregate"
              If SetValue Then
                f.ExpressionIsAggregate = e.Value
              Else
                e.Value = f.ExpressionIsAggregate
              End If
            Case "AvailableInCriteria"
              If SetValue Then
                f.AvailInCriteria = e.Value
              Else
                e.Value = f.AvailInCriteria
              End If
            Case "AvailableInReturnset"
              If SetValue Then
                f.AvailInReturnSet = e.Value
              Else
                e.Value = f.AvailInReturnSet
              End If
            Case "UnicodeField"
              If SetValue Then
                f.UnicodeField = e.Value
              Else
                e.Value = f.UnicodeField
              End If
            Case "OptionValueSource"
              If SetValue Then
                ' Only ValueDataType is copied from the edited object into the field's existing
                ' ValueData, so any other state on that instance stays as it was.
                f.ValueData.ValueDataType = CType(e.Value, cValueData).ValueDataType
              Else
                ' The grid, and so the dialog editor's starting Value, gets the field's own
                ' cValueData instance.
                e.Value = f.ValueData
              End If
            Case "EditorType"
              If SetValue Then
                ' As with OptionValueSource, only ValueEditorType is carried back into the field's
                ' existing ValueEditorData.
                f.ValueEditorData.ValueEditorType = CType(e.Value, cValueEditorData).ValueEditorType
              Else
                e.Value = f.ValueEditorData
              End If
            Case "ComparisonTypes"
              If SetValue Then
              Else
                ' The field's ComparisonTypeList is joined with commas and paired with an empty
                ' default. ToString therefore reports Standard only when the joined text is empty.
                e.Value = New CompositeStringProperty(Join(f.ComparisonTypeList, ","), String.Empty, f)
              End If
          End Select
        End If
      Case TablePropCat
        ' Table specs serve both bags. A selected cTable is edited directly, and a selected cField
        ' edits its owning table. Any other object leaves t as Nothing.
        Dim t As cTable = Nothing
        If TypeOf _ActiveEngineObject Is cTable Then
          t = CType(_ActiveEngineObject, cTable)
        ElseIf TypeOf _ActiveEngineObject Is cField Then
          t = CType(_ActiveEngineObject, cField).Table
        End If
        If Not (t Is Nothing) Then
          Select Case e.Prop.Name
            Case "TableDisplayName"
              If SetValue Then
                t.DisplayName = e.Value
              Else
                ' DisplayName and ActualTableName both take their default from the current
                ' AliasName, read again each time, so they follow a rename made through
                ' TableAliasName.
                e.Prop.DefaultValue = t.AliasName
                e.Value = t.DisplayName
              End If
            Case "TableName"
              If SetValue Then
                t.ActualTableName = e.Value
              Else
                e.Prop.DefaultValue = t.AliasName
                e.Value = t.ActualTableName
              End If
            Case "TableAliasName"
              If SetValue Then
                t.AliasName = e.Value
              Else
                e.Value = t.AliasName
              End If
            Case "TableSourceSQL"
              If SetValue Then
                t.TableSourceSQL = e.Value
              Else
                e.Value = t.TableSourceSQL
              End If
            Case "TableType"
              If SetValue Then
                t.TableType = e.Value
              Else
                e.Value = t.TableType
              End If
          End Select
        End If
      Case RelationshipPropCat
        ' The relationship branch converts the active object with CType to cRelation.
        Dim rr As cRelation = CType(_ActiveEngineObject, cRelation)
        If Not (rr Is Nothing) Then
          Select Case e.Prop.Name
            Case "ParentTable"
              ' Tables are shown by alias. There is no write path here, because both specs are
              ' read-only.
              e.Value = rr.ParentTable.AliasName
            Case "ChildTable"
              e.Value = rr.ChildTable.AliasName
            Case "JoinType"
              If SetValue Then
                ' JoinType and the Include flags are written to the relation one property at a
                ' time. The RefreshProperties attributes then make the grid show all of them
                ' again.
                rr.Join = e.Value
              Else
                e.Value = rr.Join
              End If
            Case "IncludeAllFromParent"
              If SetValue Then
                rr.IncludeAllFromParent = e.Value
              Else
                e.Value = rr.IncludeAllFromParent
              End If
            Case "IncludeAllFromChild"
              If SetValue Then
                rr.IncludeAllFromChild = e.Value
              Else
                e.Value = rr.IncludeAllFromChild
              End If
            Case "MandatoryJoin"
              If SetValue Then
                rr.MandatoryJoin = e.Value
              Else
                e.Value = rr.MandatoryJoin
              End If
          End Select
        End If
    End Select
  End Sub

  Public ReadOnly Property FieldProperties() As PropertyBag
    Get
      Return _FieldProps
    End Get
  End Property
  Public ReadOnly Property TableProperties() As PropertyBag
    Get
      Return _TableProps
    End Get
  End Property
  Public ReadOnly Property RelationshipProperties() As PropertyBag
    Get
      Return _RelationshipProps
    End Get
  End Property

  Public Property ActiveEngineObject() As Object
    Get
      Return _ActiveEngineObject
    End Get
    Set(ByVal obj As Object)
      ' The object is stored before the bag is selected, so the reads that SetSelectedObject and
      ' the refresh trigger already resolve to the new object.
      _ActiveEngineObject = obj
      If Not (_PropertyWindow Is Nothing) Then
        ' The bag is chosen by the object's runtime type. A type that matches none of these cases
        ' keeps whatever bag the window already shows.
        If TypeOf _ActiveEngineObject Is cTable Then
          _PropertyWindow.SetSelectedObject(TablePropCat, TableProperties)
        ElseIf TypeOf _ActiveEngineObject Is cField Then
          _PropertyWindow.SetSelectedObject(FieldPropCat, FieldProperties)
        ElseIf TypeOf _ActiveEngineObject Is cRelation Then
          _PropertyWindow.SetSelectedObject(RelationshipPropCat, RelationshipProperties)
        ElseIf _ActiveEngineObject Is Nothing Then
          _PropertyWindow.SetSelectedObject("Properties", Nothing)
        End If
        ' The same bag serves every table (or field, or relation); Mono's grid does not re-read an
        ' object it already shows.
        RefreshPropertyWindow()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Clearing and then reassigning SelectedObject makes the grid rebuild its rows and query every
  ''' value again through the bag. This needs a PropertyWindow to be assigned first.
  ''' </summary>
  Public Sub RefreshPropertyWindow()
    Dim currobect As Object = _PropertyWindow.PropertyGrid.SelectedObject
    _PropertyWindow.PropertyGrid.SelectedObject = Nothing
    _PropertyWindow.PropertyGrid.SelectedObject = currobect
  End Sub

  Public Property PropertyWindow() As uPropertyWindow
    Get
      Return _PropertyWindow
    End Get
    Set(ByVal Wind As uPropertyWindow)
      ' Assigning the window does not refresh it. The display changes only on the next
      ' ActiveEngineObject assignment or RefreshPropertyWindow call.
      _PropertyWindow = Wind
    End Set
  End Property
End Class
