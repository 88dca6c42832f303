' Wraps a System.Data.DataColumn as a query-designer field, keeping nearly every setting (display
' name, alias, description, field type, expression, criteria and return-set flags, comparison list
' and more) as keyed entries in the column's ExtendedProperties rather than in private fields. The
' constructor finds the owning cTable through the DataTable's own ExtendedProperties and registers
' this object on the column under "cField", so either side can reach the other. Name-like setters
' check the other fields of the table for clashes, then flag the schema as needing saving unless
' the table is non-persistent, and refresh the table's UI when one exists. The SQL-building
' members (FullFieldName, FieldNameToSQL, AliasName) combine these stored values with schema-level
' alias and delimiter settings, while GetFieldType and DataTypeFromEnum translate between .NET
' column types and the designer's data-type enum.
Imports System.ComponentModel


Namespace Schema
    Public Class cField
        ''' <summary>
        ''' The wrapped column; every persisted setting of the field is read from and written to its
        ''' ExtendedProperties, so two cField objects over one column share all of that state.
        ''' </summary>
        Protected Friend ReadOnly DataCol As System.Data.DataColumn

        ''' <summary>
        ''' Cache built by ValidComparisonTypes from ComparisonTypeList; the ComparisonTypeList
        ''' setter clears it so the next read rebuilds it.
        ''' </summary>
        Private _comparisonTypes As Common.GenericCollection
        ''' <summary>
        ''' Owning table captured once in the constructor; the setters use it for clash checks, the
        ''' save flag and UI refresh, while the Table property re-reads the column's current table
        ''' each time.
        ''' </summary>
        Private _table As cTable
        Private _valueData As cValueData
        Private _valueEditorData As cValueEditorData

        ''' <summary>
        ''' Stays Nothing when the table had no schema at construction time, so ExtendedProperties
        ''' can return Nothing.
        ''' </summary>
        Private _ExtProps As Common.SchemaExtendedProperties

        ''' <summary>
        ''' Per-instance values kept only in memory; unlike the other settings they are not placed
        ''' in the column's ExtendedProperties.
        ''' </summary>
        Public ReadOnly Property NonPersistingProperties As New Dictionary(Of String, Object)

        ''' <summary>
        ''' When set, FieldNameToSQL uses this text verbatim in place of the whole table-qualified
        ''' column reference, and FieldNameWithDelimiters(True) delimits it instead of FieldName.
        ''' </summary>
        Public Property OverrideFieldName As String
        Public Property OverrideFieldNameIsDTO As Boolean
        Public Property FieldDateTimeUsesClientZone As Boolean


        ''' <summary>
        ''' The column must already belong to a DataTable whose ExtendedProperties hold a "cTable"
        ''' entry; if that entry is missing, _table ends up Nothing and the next line throws.
        ''' </summary>
        Public Sub New(dc As DataColumn)
            DataCol = dc
            _table = CType(dc.Table.ExtendedProperties.Item("cTable"), cTable)

            If _table.Schema IsNot Nothing Then _ExtProps = New Common.SchemaExtendedProperties(dc.ExtendedProperties, _table.Schema)

            ' Replacing rather than adding keeps construction from failing when the column was
            ' wrapped before; the newest wrapper becomes the one the column points to.
            If dc.ExtendedProperties.Contains("cField") Then
                dc.ExtendedProperties.Item("cField") = Me
            Else
                dc.ExtendedProperties.Add("cField", Me)
            End If
            ' The value-data helpers are created last, after this object is registered on the
            ' column and _table is known, because they receive a reference to the finished field.
            _valueData = New cValueData(Me)
            _valueEditorData = New cValueEditorData(Me)
        End Sub

        <Description("The Full Name of the field, including its table, in dot notation."), Category("Field")>
        Public Function FullFieldName(WithDelimiters As Boolean) As String
            Return FullFieldName(WithDelimiters, False)
        End Function
        ''' <summary>
        ''' Non-value fields (expressions, parameters and so on) are written as their parenthesised
        ''' CalcExpression when delimiters are requested, because they have no real column to
        ''' qualify; without delimiters they still produce alias.name text.
        ''' </summary>
        Public Function FullFieldName(WithDelimiters As Boolean, useNameBypass As Boolean) As String
            If WithDelimiters AndAlso FieldType <> [Common].fieldTypes.ValueField Then
                Return "(" & Me.CalcExpression & ")"
            Else
                ' useNameBypass switches the name part to OverrideFieldName, giving e.g. the table
                ' alias, a dot, then the override wrapped by DBDelim.
                Return String.Concat(Table.AliasName(WithDelimiters), ".", FieldNameWithDelimiters(useNameBypass))
            End If
        End Function
        <Description("The Full Name of the field, including its table, in dot notation."), Category("Field")>
        Public Function FullFieldName() As String
            ' Undelimited form used for display and by SerializeOut; it never substitutes
            ' CalcExpression.
            Return Table.AliasName & "." & FieldName
        End Function
        Public Function FieldNameWithDelimiters() As String
            Return FieldNameWithDelimiters(False)
        End Function
        Public Function FieldNameWithDelimiters(fieldNameBypass As Boolean) As String
            Dim fName As String
            If fieldNameBypass Then
                fName = OverrideFieldName
            Else
                fName = FieldName
            End If
            ' DBDelim is called with both flags False for every delimited field name in this
            ' class, so all names are delimited the same way.
            Return Common.DBDelim(fName, False, False)
        End Function

        Public ReadOnly Property ExtendedProperties As Common.SchemaExtendedProperties
            Get
                Return _ExtProps
            End Get
        End Property

        <Description("The Name of the field"), Category("Field")>
        Public Property FieldName() As String
            Get
                Return DataCol.ColumnName
            End Get
            Set(ByVal Value As String)
                ' Renaming to the current name does nothing, so no clash check runs and the save
                ' flag is left alone.
                If Value <> FieldName Then
                    ' Candidate is trimmed and lower-cased; the loop compares it with the trimmed,
                    ' lower-cased names of the other fields, so renaming to " Price " fails when
                    ' another field is displayed as "price".
                    Dim StrippedCol As String = LCase(Trim(Value)), CurField As cField

                    For Each CurField In _table.Fields
                        If Not CurField Is Me Then
                            ' Both display names and field names of the other fields are checked,
                            ' because either can identify a field in the table.
                            If CurField.DisplayName.Trim.ToLower() = StrippedCol OrElse CurField.FieldName.Trim.ToLower() = StrippedCol Then Throw New InvalidOperationException("Field name cannot be changed to " & Value & " as that name is already used for a field elsewhere in this table.")
                        End If
                    Next

                    ' The DataColumn itself is renamed, so FieldName is always the live ColumnName
                    ' and never a separate copy.
                    DataCol.ColumnName = Value
                    If Not _table.NonPersistentTable Then _table.Schema.NeedsSaving = True

                    ' The UI is refreshed only after the rename succeeds; a clash throws before
                    ' any state changes.
                    If _table.TableUI IsNot Nothing Then _table.TableUI.RefreshNames()
                End If
            End Set
        End Property

        <Description("The Display Name for the Field"), Category("Field")>
        Public Property DisplayName() As String
            Get
                ' With no stored display name the field shows its FieldName, so a display name
                ' only needs storing when it differs.
                If DataCol.ExtendedProperties.Contains("DisplayName") Then
                    Return CStr(DataCol.ExtendedProperties.Item("DisplayName"))
                Else
                    Return FieldName
                End If
            End Get
            Set(ByVal Value As String)
                Dim StrippedCol As String

                If Value <> Me.DisplayName Then
                    StrippedCol = LCase(Trim(Value))

                    ' A blank or whitespace-only value removes the stored entry, so the getter
                    ' falls back to FieldName again.
                    If Len(StrippedCol) = 0 Then
                        If DataCol.ExtendedProperties.Contains("DisplayName") Then DataCol.ExtendedProperties.Remove("DisplayName")
                    Else
                        Dim CurField As cField

                        For Each CurField In Me._table.Fields
                            If Not CurField Is Me Then
                                ' Clashes are checked against other fields' display names and
                                ' field names; the value is stored untrimmed, but the check uses
                                ' the trimmed, lower-cased form.
                                If LCase(Trim(CurField.DisplayName)) = StrippedCol OrElse LCase(Trim(CurField.FieldName)) = StrippedCol Then Throw New InvalidOperationException("Field Display name cannot be changed to " & Value & " as that name is already used for a field elsewhere in this table.")
                            End If
                        Next

                        If DataCol.ExtendedProperties.Contains("DisplayName") Then
                            DataCol.ExtendedProperties.Item("DisplayName") = Value
                        Else
                            DataCol.ExtendedProperties.Add("DisplayName", Value)
                        End If
                    End If
                    ' The save flag and refresh run for both clearing and setting a display name.
                    If Not _table.NonPersistentTable Then _table.Schema.NeedsSaving = True
                    If _table.TableUI IsNot Nothing Then _table.TableUI.RefreshNames()
                End If
            End Set
        End Property


        <Description("The Description for the Field"), Category("Field")>
        Public Property Description() As String
            Get
                If DataCol.ExtendedProperties.Contains("Description") Then
                    Return CStr(DataCol.ExtendedProperties.Item("Description"))
                Else
                    Return System.String.Empty
                End If
            End Get
            Set(ByVal Value As String)
                If Value <> Me.Description Then
                    ' An empty description removes the key instead of storing an empty string, so
                    ' the getter's String.Empty default covers it.
                    If Len(Value) = 0 Then
                        If DataCol.ExtendedProperties.Contains("Description") Then DataCol.ExtendedProperties.Remove("Description")
                    Else
                        If DataCol.ExtendedProperties.Contains("Description") Then
                            DataCol.ExtendedProperties.Item("Description") = Value
                        Else
                            DataCol.ExtendedProperties.Add("Description", Value)
                        End If
                    End If
                    If Not _table.NonPersistentTable Then _table.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        <Description("The Alias (Return AS) Name for the Field"), Category("Field")>
        Public Property AliasName() As String
            Get
                ' The stored or default alias always comes back delimited through DBDelim,
                ' whatever delimiters it was entered with.
                Return Common.DBDelim(Me.AliasNameWithoutDelimiters, False, False)
            End Get
            Set(ByVal Value As String)
                Dim StrippedCol As String, OfColl As cField

                ' Trimming and stripping one leading left delimiter and one trailing right
                ' delimiter let a delimited alias be entered and compared with the undelimited
                ' stored form, e.g. a value wrapped in the schema's delimiter characters becomes
                ' its bare text.
                Value = Value.Trim
                If Value.StartsWith(cSchema.DatabaseTokenDelimiterCharLeft) Then Value = Value.Substring(1)
                If Value.EndsWith(cSchema.DatabaseTokenDelimiterCharRight) Then Value = Value.Substring(0, Value.Length - 1)

                If Value <> Me.AliasNameWithoutDelimiters Then
                    ' A value that is empty or equals what the default would produce (FieldName
                    ' under NoAlias, or SQLIfy(DisplayName) when the preference's numeric value is
                    ' 0) is not stored; removing the key lets the alias keep following later
                    ' renames.
                    If Value = Nothing OrElse Len(Value) = 0 OrElse ((Table.Schema.AliasPreference = Common.AliasDefaultPreferences.NoAlias AndAlso Value = FieldName) OrElse (CInt(Table.Schema.AliasPreference) = 0 AndAlso Value = cSchema.SQLIfy(DisplayName))) Then
                        If DataCol.ExtendedProperties.Contains("AliasName") Then
                            DataCol.ExtendedProperties.Remove("AliasName")
                            ' Clearing marks the schema dirty only when an entry was actually
                            ' removed.
                            If Not _table.NonPersistentTable Then _table.Schema.NeedsSaving = True
                        End If
                    Else
                        StrippedCol = LCase(Trim(Value))

                        For Each OfColl In _table.Fields
                            If Not OfColl Is Me Then
                                ' Aliases must differ from the other fields' aliases and field
                                ' names; display names are not part of this check.
                                If LCase(Trim(OfColl.AliasNameWithoutDelimiters)) = StrippedCol OrElse LCase(Trim(OfColl.FieldName)) = StrippedCol Then Throw New InvalidOperationException("The Field's Alias name cannot be changed to " & Value & " as that name is already used for a field elsewhere in this table.")
                            End If
                        Next

                        If DataCol.ExtendedProperties.Contains("AliasName") Then
                            DataCol.ExtendedProperties.Item("AliasName") = Value
                        Else
                            DataCol.ExtendedProperties.Add("AliasName", Value)
                        End If
                        If Not _table.NonPersistentTable Then _table.Schema.NeedsSaving = True
                        If _table.TableUI IsNot Nothing Then _table.TableUI.RefreshNames()
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Resolution order: an explicit "AliasName" entry, else FieldName under the NoAlias
        ''' preference, else SQLIfy(DisplayName); StripDelimiters is then applied to whichever was
        ''' chosen.
        ''' </summary>
        Public ReadOnly Property AliasNameWithoutDelimiters As String
            Get
                Dim Nom As String

                If DataCol.ExtendedProperties.Contains("AliasName") Then
                    Nom = DataCol.ExtendedProperties.Item("AliasName").ToString()
                Else
                    If Table.Schema.AliasPreference = [Common].AliasDefaultPreferences.NoAlias Then
                        Nom = FieldName
                    Else
                        Nom = cSchema.SQLIfy(DisplayName)
                    End If
                End If

                Return Common.StripDelimiters(Nom)
            End Get
        End Property

        <Description("The Display Group Name for the Field"), Category("Field")>
        Public Property DisplayGroupName() As String
            Get
                If DataCol.ExtendedProperties.Contains("DisplayGroupName") Then
                    Return CStr(DataCol.ExtendedProperties.Item("DisplayGroupName"))
                Else
                    Return System.String.Empty
                End If
            End Get
            Set(ByVal Value As String)

                ' Unlike Description, an empty value is stored as an empty entry rather than
                ' removed; the getter returns String.Empty either way.
                If Me.DisplayGroupName <> Value Then
                    If DataCol.ExtendedProperties.Contains("DisplayGroupName") Then
                        DataCol.ExtendedProperties.Item("DisplayGroupName") = Value
                    Else
                        DataCol.ExtendedProperties.Add("DisplayGroupName", Value)
                    End If
                    If Not _table.NonPersistentTable Then _table.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        Public Property DisplayOrder() As Integer
            Get
                ' The stored order is used only in GroupedElements presentation mode; in any other
                ' mode, or without a table or schema, the column's Ordinal is returned even if an
                ' order was stored.
                If _table IsNot Nothing AndAlso Table.Schema IsNot Nothing AndAlso _table.Schema.SchemaPresentationMode = Common.SchemaPresentationModes.GroupedElements Then
                    If DataCol.ExtendedProperties.Contains("DisplayOrder") Then
                        Return CInt(DataCol.ExtendedProperties.Item("DisplayOrder"))
                    Else
                        Return DataCol.Ordinal
                    End If
                Else
                    Return DataCol.Ordinal
                End If
            End Get
            Set(ByVal Value As Integer)
                ' The comparison uses the mode-dependent getter, so outside grouped mode assigning
                ' the current Ordinal is ignored, while any other value is stored but not reported
                ' until grouped mode is on.
                If Me.DisplayOrder <> Value Then
                    If DataCol.ExtendedProperties.Contains("DisplayOrder") Then
                        DataCol.ExtendedProperties.Item("DisplayOrder") = Value
                    Else
                        DataCol.ExtendedProperties.Add("DisplayOrder", Value)
                    End If
                    If Not _table.NonPersistentTable Then _table.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        <Description("The Field's DataType. If the field is not used in a Condition, its datatype need not be specified."), Category("Field")>
        Public ReadOnly Property FieldDataType() As [Common].fieldDataTypes
            Get
                ' Derived from the column's .NET type on every read; there is no setter because
                ' changing the type means changing the column.
                Return cField.GetFieldType(DataCol)
            End Get
        End Property

        <Description(""), Category("Field")>
        Public Property FieldType() As Common.fieldTypes
            Get
                ' Absent entries mean ValueField, which is the only type that FullFieldName
                ' qualifies as a real table column.
                If DataCol.ExtendedProperties.Contains("FieldType") Then
                    Return CType(DataCol.ExtendedProperties.Item("FieldType"), [Common].fieldTypes)
                Else
                    Return [Common].fieldTypes.ValueField
                End If
            End Get
            Set(ByVal Value As Common.fieldTypes)
                If Me.FieldType <> Value Then
                    If DataCol.ExtendedProperties.Contains("FieldType") Then
                        ' Stored as an Integer and converted back to the enum by the getter.
                        DataCol.ExtendedProperties.Item("FieldType") = CInt(Value)
                    Else
                        DataCol.ExtendedProperties.Add("FieldType", CInt(Value))
                    End If
                    If Not Me._table.NonPersistentTable Then _table.Schema.NeedsSaving = True

                    ' For a parameter field the private setter is called with True and then with
                    ' False, so unless the name starts with "__" the stored AvailInCriteria ends
                    ' up False, and the public setters then ignore further changes.
                    If Value = [Common].fieldTypes.Parameter Then
                        __AvailInCriteria = True
                        __AvailInCriteria = False
                    End If
                End If
            End Set
        End Property

        Public Property CalcExpression As String
            Get
                If DataCol.ExtendedProperties.Contains("CalcExpression") Then
                    Return CStr(DataCol.ExtendedProperties.Item("CalcExpression"))
                Else
                    ' An empty expression is reported as an empty string; the setter stores empty
                    ' strings rather than removing the key.
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                If Value <> Me.CalcExpression Then
                    If DataCol.ExtendedProperties.Contains("CalcExpression") Then
                        DataCol.ExtendedProperties.Item("CalcExpression") = Value
                    Else
                        DataCol.ExtendedProperties.Add("CalcExpression", Value)
                    End If
                    If Not _table.NonPersistentTable Then _table.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        Public Property ExpressionIsAggregate As [Common].AutoBoolean
            Get
                If DataCol.ExtendedProperties.Contains("ExpressionIsAggregate") Then
                    ' Enum.Parse accepts either the member name or its numeric text, so the value
                    ' converts back through CStr in either form.
                    Return CType([System].Enum.Parse(GetType([Common].AutoBoolean), CStr(DataCol.ExtendedProperties.Item("ExpressionIsAggregate"))), [Common].AutoBoolean)
                Else
                    Return [Common].AutoBoolean.Auto
                End If
            End Get
            Set(ByVal Value As [Common].AutoBoolean)
                If Value <> ExpressionIsAggregate Then
                    If DataCol.ExtendedProperties.Contains("ExpressionIsAggregate") Then
                        ' Auto is the default and is represented by the absence of the key, so
                        ' setting Auto removes any stored value.
                        If Value = [Common].AutoBoolean.Auto Then
                            DataCol.ExtendedProperties.Remove("ExpressionIsAggregate")
                        Else
                            DataCol.ExtendedProperties.Item("ExpressionIsAggregate") = Value
                        End If
                    Else
                        If Value <> [Common].AutoBoolean.Auto Then DataCol.ExtendedProperties.Add("ExpressionIsAggregate", Value)
                    End If
                    If Not _table.NonPersistentTable Then _table.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        Public Property AvailInCriteria() As Boolean
            Get
                ' Fields whose names start with "__" are never available in criteria, whatever is
                ' stored.
                If FieldName.StartsWith("__") Then
                    Return False
                Else
                    If DataCol.ExtendedProperties.Contains("AvailInCriteria") Then
                        Return CType(DataCol.ExtendedProperties.Item("AvailInCriteria"), Boolean)
                    Else
                        ' Reading also writes: a missing entry is added as True, without setting
                        ' NeedsSaving.
                        DataCol.ExtendedProperties.Add("AvailInCriteria", True)
                        Return True
                    End If
                End If
            End Get
            Set(ByVal Value As Boolean)
                ' Parameter fields ignore assignments; their flag is set only by the FieldType
                ' setter.
                If FieldType = [Common].fieldTypes.Parameter Then Exit Property
                __AvailInCriteria = Value
            End Set
        End Property
        Public Property AvailInReturnSet() As Boolean
            Get
                ' Same rules as AvailInCriteria: "__"-prefixed names report False, and a missing
                ' entry is added as True on first read.
                If FieldName.StartsWith("__") Then
                    Return False
                Else
                    If DataCol.ExtendedProperties.Contains("AvailInReturnSet") Then
                        Return CType(DataCol.ExtendedProperties.Item("AvailInReturnSet"), Boolean)
                    Else
                        DataCol.ExtendedProperties.Add("AvailInReturnSet", True)
                        Return True
                    End If
                End If
            End Get
            Set(ByVal Value As Boolean)
                If FieldType = [Common].fieldTypes.Parameter Then Exit Property
                __AvailInReturnSet = Value
            End Set
        End Property

        ''' <summary>
        ''' Shared by the public setter and, for criteria, by the FieldType setter; the comparison
        ''' goes through the public getter, which may itself add a default entry first.
        ''' </summary>
        Private WriteOnly Property __AvailInReturnSet() As Boolean
            Set(ByVal Value As Boolean)
                If Me.AvailInReturnSet <> Value Then
                    ' Storage is skipped for "__"-prefixed names because their getter reports
                    ' False regardless of any stored entry.
                    If Not FieldName.StartsWith("__") Then
                        If DataCol.ExtendedProperties.Contains("AvailInReturnSet") Then
                            DataCol.ExtendedProperties.Item("AvailInReturnSet") = Value
                        Else
                            DataCol.ExtendedProperties.Add("AvailInReturnSet", Value)
                        End If
                    End If
                    If Not _table.NonPersistentTable Then _table.Schema.NeedsSaving = True
                End If
            End Set
        End Property
        Private WriteOnly Property __AvailInCriteria() As Boolean
            Set(ByVal Value As Boolean)
                ' Mirrors __AvailInReturnSet for the "AvailInCriteria" key.
                If Me.AvailInCriteria <> Value Then
                    If Not FieldName.StartsWith("__") Then
                        If DataCol.ExtendedProperties.Contains("AvailInCriteria") Then
                            DataCol.ExtendedProperties.Item("AvailInCriteria") = Value
                        Else
                            DataCol.ExtendedProperties.Add("AvailInCriteria", Value)
                        End If
                    End If
                    If Not _table.NonPersistentTable Then _table.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        Public Property UnicodeField() As Boolean
            Get
                If DataCol.ExtendedProperties.Contains("UnicodeField") Then
                    Dim TestVal As Object
                    TestVal = DataCol.ExtendedProperties.Item("UnicodeField")
                    ' A null or empty stored value reads as False, so the Boolean conversion below
                    ' only sees non-empty text or a real Boolean.
                    If TestVal Is Nothing OrElse String.IsNullOrEmpty(TestVal.ToString) Then Return False
                    Return CType(DataCol.ExtendedProperties.Item("UnicodeField"), Boolean)
                Else
                    Return False
                End If
            End Get
            Set(ByVal Value As Boolean)
                If Me.UnicodeField <> Value Then
                    ' Only True is stored; False removes the key, so an absent entry and False
                    ' mean the same thing.
                    If Value Then
                        If DataCol.ExtendedProperties.Contains("UnicodeField") Then
                            DataCol.ExtendedProperties.Item("UnicodeField") = True
                        Else
                            DataCol.ExtendedProperties.Add("UnicodeField", True)
                        End If
                    Else
                        If DataCol.ExtendedProperties.Contains("UnicodeField") Then DataCol.ExtendedProperties.Remove("UnicodeField")
                    End If
                    If Not _table.NonPersistentTable Then _table.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        Public Property ValueEditorData As cValueEditorData
            Get
                Return _valueEditorData
            End Get
            Set(value As cValueEditorData)
                ' Reference comparison: assigning the same instance does not flag a save, while a
                ' different instance with equal contents does.
                If value IsNot _valueEditorData Then
                    _valueEditorData = value
                    If Not _table.NonPersistentTable Then _table.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        Public ReadOnly Property Table As cTable
            Get
                ' Reads the column's current table each time instead of the _table captured at
                ' construction, returning Nothing for a detached column and throwing when the
                ' table has no cTable attached.
                If DataCol.Table IsNot Nothing Then
                    If DataCol.Table.ExtendedProperties.Contains("cTable") Then
                        Return CType(DataCol.Table.ExtendedProperties.Item("cTable"), cTable)
                    Else
                        Throw New InvalidOperationException("Parent table does not have a cTable Schema object assigned to it. Cannot return reference to this columns table schema object.")
                    End If
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public ReadOnly Property ValidComparisonTypes() As Common.GenericCollection
            Get
                ' Only fields available in criteria have comparison types; for others, including
                ' "__"-prefixed names, this throws.
                If AvailInCriteria Then
                    If _comparisonTypes Is Nothing Then
                        Dim ctl() As String = Me.ComparisonTypeList
                        ' Without a stored list the schema's default list for the field's data
                        ' type is returned on every call and never cached.
                        If ctl Is Nothing Then
                            Return _table.Schema.ComparisonTypes.DefaultFieldComparisonTypesList(FieldDataType)
                        Else
                            _comparisonTypes = New Common.GenericCollection()
                            Dim comparisonType As Query.cComparisonType
                            ' Names are looked up in the schema's comparison-type collection in
                            ' stored order, and the result is cached in _comparisonTypes until
                            ' ComparisonTypeList is changed.
                            For Each compName As String In ctl
                                comparisonType = _table.Schema.ComparisonTypes.FindByName(compName)
                                _comparisonTypes.Add(comparisonType)
                            Next
                            Return _comparisonTypes
                        End If
                    Else
                        Return _comparisonTypes
                    End If
                Else
                    Throw New InvalidOperationException("The field's 'AvailInCriteria' property must be set to True to be able to get a list of valid Comparison Types.")
                End If
            End Get
        End Property

        Public Property ComparisonTypeList As String()
            Get
                If DataCol.ExtendedProperties.Contains("ComparisonTypeList") Then
                    ' The stored comma-joined text is split back into names; a stored empty string
                    ' gives a one-element array holding an empty name, not Nothing.
                    Return Split(CStr(DataCol.ExtendedProperties.Item("ComparisonTypeList")), ",", -1, CompareMethod.Binary)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As String())
                Dim newValue As String
                If Value IsNot Nothing Then
                    ' Names are joined with commas, so names containing commas would not split
                    ' back into the same list.
                    newValue = Join(Value, ",")
                Else
                    newValue = String.Empty
                End If

                Dim curValue As String
                If DataCol.ExtendedProperties.Contains("ComparisonTypeList") Then
                    curValue = CStr(DataCol.ExtendedProperties.Item("ComparisonTypeList"))
                Else
                    curValue = String.Empty
                End If

                ' Nothing and an empty array both become an empty string, so the extra test is
                ' what lets Nothing remove a stored empty list.
                If newValue <> curValue OrElse (Value Is Nothing AndAlso DataCol.ExtendedProperties.Contains("ComparisonTypeList")) Then
                    If Value Is Nothing Then
                        DataCol.ExtendedProperties.Remove("ComparisonTypeList")
                    ElseIf DataCol.ExtendedProperties.Contains("ComparisonTypeList") Then
                        DataCol.ExtendedProperties.Item("ComparisonTypeList") = newValue
                    Else
                        DataCol.ExtendedProperties.Add("ComparisonTypeList", newValue)
                    End If
                    If Not _table.NonPersistentTable Then _table.Schema.NeedsSaving = True

                    ' The cache is dropped so ValidComparisonTypes rebuilds it from the new list.
                    If _comparisonTypes IsNot Nothing Then
                        _comparisonTypes.Clear()
                        _comparisonTypes = Nothing
                    End If
                End If
            End Set
        End Property

        Public ReadOnly Property ValueData() As cValueData
            Get
                Return _valueData
            End Get
        End Property


        ''' <summary>
        ''' Maps the column's .NET type name (compared lower-cased) to the designer's data types;
        ''' anything not listed, including Byte, maps to NotSpecified.
        ''' </summary>
        Public Shared Function GetFieldType(ByVal Col As DataColumn) As [Common].fieldDataTypes

            Dim rv As [Common].fieldDataTypes

            Select Case LCase(Col.DataType.ToString)
                Case "system.boolean"
                    rv = [Common].fieldDataTypes.BooleanType
                Case "system.datetime"
                    rv = [Common].fieldDataTypes.DateType
                Case "system.string", "system.char"
                    ' MaxLength defaults to -1 on a DataColumn, so an unlimited string column
                    ' passes this test and maps to StringType; only an explicit limit above 8000,
                    ' e.g. 10000, gives NotSpecified.
                    If Col.MaxLength <= 8000 Then
                        rv = [Common].fieldDataTypes.StringType
                    Else
                        rv = [Common].fieldDataTypes.NotSpecified
                    End If
                Case "system.int16", "system.int32", "system.int64"
                    rv = [Common].fieldDataTypes.IntegerType
                Case "system.byte"
                    rv = Common.fieldDataTypes.NotSpecified
                Case "system.decimal", "system.double"
                    rv = [Common].fieldDataTypes.DecimalType
                Case Else
                    rv = [Common].fieldDataTypes.NotSpecified
            End Select

            Return rv

        End Function

        Public Function FieldNameToSQL(ByVal AggregationType As [Common].AggregateFunctions, ByVal WithAlias As Boolean) As String
            Dim TempAlias As String = System.String.Empty
            ' Starts from the delimited, table-qualified name, or the parenthesised expression for
            ' non-value fields.
            Dim TempColName As String = FullFieldName(True)
            If Not String.IsNullOrEmpty(OverrideFieldName) Then TempColName = OverrideFieldName

            If WithAlias Then
                ' The AS keyword is added only when the schema says the database uses it; the
                ' alias always has a trailing space, e.g. "AS total " with a delimited alias.
                If [cSchema].DatabaseUsesASInColumnAlias Then TempAlias = "AS "
                TempAlias = TempAlias & AliasName & " "
            End If
            Select Case AggregationType
                ' No aggregation returns the bare column even when WithAlias is True.
                Case [Common].AggregateFunctions.None
                    Return TempColName
                Case [Common].AggregateFunctions.fnCount
                    ' Example: fnSum with the alias "AS total " gives "Sum(col) AS total ",
                    ' keeping the trailing spaces.
                    Return "Count(" & TempColName & ") " & TempAlias

                Case [Common].AggregateFunctions.fnCountDistinct
                    Return "Count(Distinct " & TempColName & ") " & TempAlias

                Case [Common].AggregateFunctions.fnMax
                    Return "Max(" & TempColName & ") " & TempAlias
                Case [Common].AggregateFunctions.fnMin
                    Return "Min(" & TempColName & ") " & TempAlias
                Case [Common].AggregateFunctions.fnSum
                    Return "Sum(" & TempColName & ") " & TempAlias
                Case [Common].AggregateFunctions.fnAvg
                    Return "Avg(" & TempColName & ") " & TempAlias
                ' Combined flag values match these empty cases and fall through to the plain
                ' column-with-alias return below, with no function wrapped around it.
                Case [Common].AggregateFunctions.fnCount Or [Common].AggregateFunctions.fnSum
                Case [Common].AggregateFunctions.fnCount Or [Common].AggregateFunctions.fnAvg
                Case [Common].AggregateFunctions.fnSum Or [Common].AggregateFunctions.fnAvg
                Case [Common].AggregateFunctions.fnCount Or [Common].AggregateFunctions.fnSum Or [Common].AggregateFunctions.fnAvg
            End Select

            ' FieldName is compared with the delimited AliasName, so the alias is appended unless
            ' the two strings match exactly.
            If Not FieldName = AliasName Then
                Return TempColName & " " & TempAlias
            Else
                Return TempColName & " "
            End If
        End Function

        Public Function ReturnsAggregate() As Boolean
            ' Only expression fields can aggregate; every other field type returns False.
            If FieldType = [Common].fieldTypes.ExpressionField Then
                Select Case Me.ExpressionIsAggregate
                    Case [Common].AutoBoolean.Auto
                        ' Spaces are removed and the text lower-cased before scanning, so "SUM
                        ' (Price)" becomes "sum(price)" and matches "sum(".
                        Dim ce As String = CalcExpression.Replace(" ", "").ToLower
                        Dim tokens As String() = New String() {"count(", "sum(", "avg(", "max(", "min(", "stdev(", "stdevp(", "var(", "varp("}
                        Dim MyLimit As Integer = UBound(tokens)
                        For TokenCounter As Integer = 0 To MyLimit
                            ' Plain substring search: any listed function name directly followed
                            ' by "(" anywhere in the expression counts as an aggregate.
                            If ce.IndexOf(tokens(TokenCounter)) > -1 Then Return True
                        Next
                        Return False
                    ' An explicit True or False setting overrides the text scan.
                    Case [Common].AutoBoolean.True
                        Return True
                    Case Else
                        Return False
                End Select
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Returns True for equal types, otherwise consults a fixed matrix; data types not handled
        ''' below, such as NotSpecified, reach the end without a Return and yield the Boolean
        ''' default False.
        ''' </summary>
        Public Function CheckCompatable(ByVal CompatableWith As [Common].fieldDataTypes) As Boolean
            If FieldDataType = CompatableWith Then
                Return True
            Else
                Select Case FieldDataType
                    Case [Common].fieldDataTypes.DateType
                        Select Case CompatableWith
                            Case [Common].fieldDataTypes.StringType
                                Return True
                            Case Else
                                Return False
                        End Select
                    ' Not symmetric in every case: a decimal field accepts an integer, and an
                    ' integer field accepts a decimal or string.
                    Case [Common].fieldDataTypes.DecimalType
                        Select Case CompatableWith
                            Case [Common].fieldDataTypes.IntegerType
                                Return True
                            Case Else
                                Return False
                        End Select
                    Case [Common].fieldDataTypes.IntegerType
                        Select Case CompatableWith
                            Case [Common].fieldDataTypes.DecimalType, [Common].fieldDataTypes.StringType
                                Return True
                            Case Else
                                Return False
                        End Select
                    Case [Common].fieldDataTypes.StringType
                        Select Case CompatableWith
                            ' String and date fields accept each other.
                            Case [Common].fieldDataTypes.DateType
                                Return True
                            Case Else
                                Return False
                        End Select
                    Case [Common].fieldDataTypes.BooleanType
                        Select Case CompatableWith
                            ' A boolean field accepts an integer, but an integer field does not
                            ' accept a boolean.
                            Case [Common].fieldDataTypes.IntegerType
                                Return True
                            Case Else
                                Return False
                        End Select
                End Select
            End If
        End Function

        ''' <summary>
        ''' Reverse of GetFieldType: DecimalType becomes Double and IntegerType becomes Int32, while
        ''' NotSpecified and any other value give Nothing.
        ''' </summary>
        Public Shared Function DataTypeFromEnum(ByVal FieldDataType As [Common].fieldDataTypes) As System.Type
            Select Case FieldDataType
                Case [Common].fieldDataTypes.BooleanType
                    Return GetType(Boolean)
                Case [Common].fieldDataTypes.StringType
                    Return GetType(String)
                Case [Common].fieldDataTypes.DateType
                    Return GetType(DateTime)
                Case [Common].fieldDataTypes.DecimalType
                    Return GetType(Double)
                Case [Common].fieldDataTypes.IntegerType
                    Return GetType(Integer)
                Case Else
                    Return Nothing
            End Select
        End Function

#Region "         XML Serialization "
        ''' <summary>
        ''' Writes one self-closing element indented by three tabs, carrying only the undelimited
        ''' FullFieldName(); NestAtLevel does not affect the output.
        ''' </summary>
        Public Function SerializeOut(ByVal NestAtLevel As Integer) As String
            Return vbTab & vbTab & vbTab & "<cField FullFieldName=""" & Me.FullFieldName() & """ />" & vbNewLine
        End Function
#End Region
    End Class
End Namespace
