' Wraps a DataTable from the schema DataSet as a schema table. Nearly all of its settings are kept
' as entries in the DataTable's ExtendedProperties so they travel with the DataSet: the real name,
' display name, type, source SQL, drawing position, minimized state and persistence flags. The
' wrapper registers itself under the "cTable" key. It finds its cSchema through the "cSchema" key,
' on the DataSet or, when the table is detached, on the table itself. Setters skip unchanged
' values, set the schema's NeedsSaving flag unless the table is non-persistent, and refresh the
' drawn table when one exists. ActualTableNameWithDelimiters turns the table into the text used in
' a FROM clause, putting schema parameter values into query sources.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.ComponentModel
Imports System.Drawing
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query

Namespace Schema


    Public Class cTable
        ''' <summary>
        ''' Storage for every persisted setting below; the table alias is this DataTable's own
        ''' TableName.
        ''' </summary>
        Private _tbl As DataTable
        ''' <summary>
        ''' Both start as collections built with Nothing; cTables.Add replaces ChildRelations with
        ''' one built from the DataTable.
        ''' </summary>
        Private _childRelations As cRelations = New cRelations(Nothing)
        Private _parentRelations As cRelations = New cRelations(Nothing)
        Private _fields As cFields
        Private _ExtProps As SchemaExtendedProperties

        ''' <summary>
        ''' Drawn table for this schema table, left Nothing when the schema has no GUI or when
        ''' creation was deferred.
        ''' </summary>
        Public TableUI As ITableObject

        Public Sub New(ByVal tbl As DataTable)
            Me.New(tbl, True)
        End Sub

        ''' <summary>
        ''' Passing CreateGUI False leaves TableUI empty, so a caller can build it later with
        ''' CreateUIObjects.
        ''' </summary>
        Public Sub New(ByVal tbl As DataTable, ByVal CreateGUI As Boolean)
            If tbl Is Nothing Then
                Exit Sub
            End If

            'DATA STORAGE 
            Me._tbl = tbl
            ' Storing the wrapper in the table's ExtendedProperties lets code that holds only the
            ' DataTable, such as cTables.Add, get back to this cTable. A second wrapper for the
            ' same table replaces the first entry.
            If Me._tbl.ExtendedProperties.Contains("cTable") Then
                Me._tbl.ExtendedProperties("cTable") = Me
            Else
                Me._tbl.ExtendedProperties.Add("cTable", Me)
            End If

            If Me.Schema IsNot Nothing Then
                ' The extended properties are wrapped together with the schema they belong to.
                Me._ExtProps = New SchemaExtendedProperties(tbl.ExtendedProperties, Me.Schema)
            End If

            'FIELDS COLLECTION
            Me._fields = New cFields(tbl)

            'GRAPHIC TABLE
            If Me._tbl.DataSet IsNot Nothing AndAlso Me.Schema.HasGUI AndAlso CreateGUI Then
                ' A table outside any DataSet never gets a drawn table here, even when CreateGUI
                ' is True.
                Me.TableUI = Me.Schema.GUI.CreateTable(Me)
            End If

        End Sub

        ''' <summary>
        ''' Creates the drawn table first and then the field UI objects; does nothing when the
        ''' schema has no GUI.
        ''' </summary>
        Public Sub CreateUIObjects()
            If Me.Schema.HasGUI Then
                Me.TableUI = Me.Schema.GUI.CreateTable(Me)
                Me._fields.CreateUIObjects()
            End If
        End Sub

        ''' <summary>
        ''' A table inside a DataSet takes the schema from the DataSet, and a detached one from its
        ''' own ExtendedProperties. With neither entry this throws rather than returning Nothing, so
        ''' every setter that marks NeedsSaving needs a schema to be attached.
        ''' </summary>
        Public ReadOnly Property Schema() As cSchema
            Get
                If Me._tbl.DataSet Is Nothing AndAlso Me._tbl.ExtendedProperties.Contains("cSchema") Then
                    Return CType(Me._tbl.ExtendedProperties("cSchema"), cSchema)
                ElseIf Me._tbl.DataSet IsNot Nothing AndAlso Me._tbl.DataSet.ExtendedProperties.Contains("cSchema") Then
                    Return CType(Me._tbl.DataSet.ExtendedProperties("cSchema"), cSchema)
                Else
                    Throw New InvalidOperationException("Table does not have a cSchema object assigned to it. Cannot return reference to this table's schema object.")
                End If
            End Get
        End Property

        Public ReadOnly Property DataTbl() As DataTable
            Get
                Return Me._tbl
            End Get
        End Property

        Public ReadOnly Property Fields() As cFields
            Get
                Return Me._fields
            End Get
        End Property

        ''' <summary>
        ''' Counts fields whose name does not start with two underscores, so a table with ID, Name
        ''' and __stamp reports 2 while Fields.Count is 3.
        ''' </summary>
        Public ReadOnly Property FieldCount() As Integer
            Get
                Dim i As Integer = 0
                For n As Integer = 0 To Me.Fields.Count - 1
                    If Not Me.Fields.Item(n).FieldName.StartsWith("__") Then
                        i += 1
                    End If
                Next
                Return i
            End Get
        End Property

        Public ReadOnly Property ExtendedProperties() As SchemaExtendedProperties
            Get
                Return _ExtProps
            End Get
        End Property

        ''' <summary>
        ''' A plain table gives its delimited real name. A query table gives its source SQL with
        ''' parameter values put in, wrapped in parentheses so it can stand as a derived table. A
        ''' designer query first has the schema's ObtainQuerySQL turn TableSourceSQL into SQL. Any
        ''' other type gives Nothing.
        ''' </summary>
        Public Function ActualTableNameWithDelimiters(ByVal schemaParams As cConditionGroup, ByVal errLog As QueryInvalidDefinitionEventArgs) As String
            Select Case TableType
                Case tableTypes.Table
                    Return DBDelim(ActualTableName, True, False)
                Case tableTypes.Query
                    Dim sql As String = GetTableSQLWithParamsReplaced(TableSourceSQL, schemaParams, errLog)
                    Return "( " & sql & " ) "
                Case tableTypes.SQLDesignerQuery
                    Dim sql As String = GetTableSQLWithParamsReplaced(Schema.ObtainQuerySQL(TableSourceSQL, False), schemaParams, errLog)
                    Return "( " & sql & " ) "
            End Select
            Return Nothing
        End Function

        Private Function GetTableSQLWithParamsReplaced(ByVal sql As String, ByVal schemaParams As cConditionGroup, ByVal errLog As QueryInvalidDefinitionEventArgs) As String
            Dim tableSql As String = sql
            For Each cond As cCondition In schemaParams.ChildConditions
                ' Is compares references, so only fields whose Table is this very wrapper match.
                If cond.ComparisonField.Table Is Me Then
                    Dim value As String = cQuery.ValueToSQL(cond, 0, errLog, True)

                    Dim valuedel As String
                    Select Case cond.ComparisonField.FieldDataType
                        Case fieldDataTypes.StringType
                            valuedel = "'"
                        Case fieldDataTypes.DateType
                            valuedel = cSchema.DatabaseDateDelimiterChar
                        Case Else
                            valuedel = String.Empty
                    End Select
                    If String.IsNullOrEmpty(value) Then
                        value = "null"
                    Else
                        value = valuedel & value & valuedel
                    End If
                    tableSql = tableSql.Replace("@" & cond.ComparisonField.FieldName, value)
                End If

            Next
            Return tableSql
        End Function

        ''' <summary>
        ''' The real database name. It is stored as its own entry only once the alias has been
        ''' changed or a name has been set; without the entry the DataTable name serves as both.
        ''' </summary>
        Public Property ActualTableName() As String
            Get
                If Me._tbl.ExtendedProperties.Contains("ActualTableName") Then
                    Return Convert.ToString(Me._tbl.ExtendedProperties("ActualTableName"))
                Else
                    Return Me._tbl.TableName
                End If
            End Get
            Set(ByVal Value As String)
                If Value = Me.ActualTableName Then
                    Exit Property
                End If
                ' newName is only used to test for a blank value; the stored name keeps the
                ' caller's casing, trimmed.
                Dim newName As String = LCase(Trim(Value))
                ' A blank name drops the stored entry so the getter falls back to the alias, and
                ' it marks the schema only if an entry was actually removed.
                If Len(newName) = 0 Then
                    If Me._tbl.ExtendedProperties.Contains("ActualTableName") Then
                        Me._tbl.ExtendedProperties.Remove("ActualTableName")
                        If Not Me.NonPersistentTable Then
                            Me.Schema.NeedsSaving = True
                        End If
                    End If
                    If Me.TableUI IsNot Nothing Then
                        Me.TableUI.TableName = Me._tbl.TableName
                    End If
                Else
                    If Me._tbl.ExtendedProperties.Contains("ActualTableName") Then
                        Me._tbl.ExtendedProperties("ActualTableName") = Trim(Value)
                    Else
                        Me._tbl.ExtendedProperties.Add("ActualTableName", Trim(Value))
                    End If
                    If Not Me.NonPersistentTable Then
                        Me.Schema.NeedsSaving = True
                    End If
                    If Me.TableUI IsNot Nothing Then
                        Me.TableUI.TableName = Value
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' This overload adds database delimiters around the alias when WithDelimiters is True.
        ''' </summary>
        Public ReadOnly Property AliasName(ByVal WithDelimiters As Boolean) As String
            Get
                If WithDelimiters Then
                    Return DBDelim(Me._tbl.TableName, True, False)
                End If
                Return Me._tbl.TableName
            End Get
        End Property

        ''' <summary>
        ''' The alias is the DataTable's TableName itself, so changing the alias renames the
        ''' DataTable.
        ''' </summary>
        Public Property AliasName() As String
            Get
                Return Me._tbl.TableName
            End Get
            Set(ByVal Value As String)
                If Value = Me.AliasName Then
                    Exit Property
                End If
                ' strLCaseOldID holds the new value, trimmed and lower-cased, for the
                ' case-insensitive checks below.
                Dim strLCaseOldID As String = LCase(Trim(Value))
                If strLCaseOldID.IndexOfAny(NonLegalObjectNameChars) >= 0 Then
                    Throw New InvalidOperationException("Table Alias name contains one or more illegal character.")
                End If
                ' The new alias is rejected when it matches, ignoring case and outer spaces, the
                ' real name or alias of any other table in the schema.
                For Each t As cTable In Me.Schema.Tables
                    If Not t Is Me AndAlso ((LCase(Trim(t.ActualTableName)) = strLCaseOldID) OrElse (LCase(Trim(t.AliasName)) = strLCaseOldID)) Then
                        Throw New InvalidOperationException(String.Format("Table Alias name cannot be changed to {0} as that name is already used for a table elsewhere in this schema.", Value))
                    End If
                Next
                ' Before the first rename, the old TableName is saved as the real name so SQL
                ' keeps using it: renaming orders to o2 leaves ActualTableName orders and
                ' AliasName o2.
                If Not Me._tbl.ExtendedProperties.Contains("ActualTableName") Then
                    Me._tbl.ExtendedProperties.Add("ActualTableName", Me._tbl.TableName)
                End If
                Me._tbl.TableName = Trim(Value)
                If Not Me.NonPersistentTable Then
                    Me.Schema.NeedsSaving = True
                End If
                If Me.TableUI IsNot Nothing Then
                    Me.TableUI.RefreshNames()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Falls back to the alias when no display name is stored.
        ''' </summary>
        Public Property DisplayName() As String
            Get
                If Me._tbl.ExtendedProperties.Contains("DisplayName") Then
                    Return CType(Me._tbl.ExtendedProperties("DisplayName"), String)
                Else
                    Return Me.AliasName
                End If
            End Get
            Set(ByVal Value As String)
                If Value = Me.DisplayName Then
                    Exit Property
                End If
                Dim strLCaseOldID As String = LCase(Trim(Value))
                ' A blank display name only removes the entry so the getter falls back to the
                ' alias; this branch does not check other tables.
                If Len(strLCaseOldID) = 0 Then
                    If Me._tbl.ExtendedProperties.Contains("DisplayName") Then
                        Me._tbl.ExtendedProperties.Remove("DisplayName")
                    End If
                Else
                    For Each t As cTable In Me.Schema.Tables
                        ' Display names must be unique among tables when compared trimmed and
                        ' lower-cased, though the value is stored exactly as given.
                        If Not t Is Me AndAlso LCase(Trim(t.DisplayName)) = strLCaseOldID Then
                            Throw New InvalidOperationException(String.Format("Table Display name cannot be changed to {0} as that name is already used for a table elsewhere in this schema.", Value))
                        End If
                    Next
                    If Me._tbl.ExtendedProperties.Contains("DisplayName") Then
                        Me._tbl.ExtendedProperties("DisplayName") = Value
                    Else
                        Me._tbl.ExtendedProperties.Add("DisplayName", Value)
                    End If
                    If Not Me.NonPersistentTable Then
                        Me.Schema.NeedsSaving = True
                    End If
                    If Me.TableUI IsNot Nothing Then
                        Me.TableUI.RefreshNames()
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored as an Integer; with no entry the table counts as a plain table.
        ''' </summary>
        Public Property TableType() As tableTypes
            Get
                If Me._tbl.ExtendedProperties.Contains("TableType") Then
                    Return CType(Me._tbl.ExtendedProperties("TableType"), tableTypes)
                Else
                    Return tableTypes.Table
                End If
            End Get
            Set(ByVal Value As tableTypes)
                If Value = Me.TableType Then
                    Exit Property
                ElseIf Me._tbl.ExtendedProperties.Contains("TableType") Then
                    Me._tbl.ExtendedProperties("TableType") = CType(Value, Integer)
                Else
                    Me._tbl.ExtendedProperties.Add("TableType", CType(Value, Integer))
                End If
                If Not Me.NonPersistentTable Then
                    Me.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        Public Property TableSourceSQL() As String
            Get
                If Me._tbl.ExtendedProperties.Contains("TableSourceSQL") Then
                    Return Me._tbl.ExtendedProperties("TableSourceSQL").ToString
                Else
                    Return String.Empty
                End If
            End Get
            Set(ByVal Value As String)
                If Value = Me.TableSourceSQL Then
                    Exit Property
                End If
                If Me._tbl.ExtendedProperties.Contains("TableSourceSQL") Then
                    Me._tbl.ExtendedProperties("TableSourceSQL") = Value
                Else
                    Me._tbl.ExtendedProperties.Add("TableSourceSQL", Value)
                End If
                If Not Me.NonPersistentTable Then
                    Me.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        Public Property ParentRelations() As cRelations
            Get
                Return Me._parentRelations
            End Get
            Set(ByVal Value As cRelations)
                Me._parentRelations = Value
            End Set
        End Property

        Public Property ChildRelations() As cRelations
            Get
                Return Me._childRelations
            End Get
            Set(ByVal Value As cRelations)
                Me._childRelations = Value
            End Set
        End Property

        ''' <summary>
        ''' Kept as a comma-joined Left,Top,Right,Bottom string. A rectangle at 10,20 sized 90 by 50
        ''' is stored as 10,20,100,70 and read back with FromLTRB into the same rectangle. With no
        ''' entry the default Rectangle is returned.
        ''' </summary>
        Public Property DrawLocation() As System.Drawing.Rectangle
            Get
                If Me._tbl.ExtendedProperties.Contains("DrawLocation") Then
                    Dim s() As String = Split(Me._tbl.ExtendedProperties("DrawLocation").ToString, ",")
                    Dim r As Rectangle = Rectangle.FromLTRB(CInt(s(0)), CInt(s(1)), CInt(s(2)), CInt(s(3)))
                    Return r
                End If
                Return Nothing
            End Get
            Set(ByVal Value As System.Drawing.Rectangle)
                ' Comparing with the current value first keeps an unchanged position from marking
                ' the schema as needing saving.
                If Value.Equals(Me.DrawLocation) Then
                    Exit Property
                End If
                Dim s(3) As String
                s(0) = CStr(Value.Left)
                s(1) = CStr(Value.Top)
                s(2) = CStr(Value.Right)
                s(3) = CStr(Value.Bottom)
                If Me._tbl.ExtendedProperties.Contains("DrawLocation") Then
                    Me._tbl.ExtendedProperties("DrawLocation") = Join(s, ",")
                Else
                    Me._tbl.ExtendedProperties.Add("DrawLocation", Join(s, ","))
                End If
                If Not Me.NonPersistentTable Then
                    Me.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        ''' <summary>
        ''' A missing entry, or one that CBool cannot convert, reads as False, since Nothing for a
        ''' Boolean is False.
        ''' </summary>
        Public Property IsDrawnMinimized() As Boolean
            Get
                If Me._tbl.ExtendedProperties.Contains("IsDrawnMinimized") Then
                    Try
                        Return CBool(Me._tbl.ExtendedProperties("IsDrawnMinimized"))
                    Catch ex As InvalidCastException
                        Return Nothing
                    End Try
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As Boolean)
                If Value = Me.IsDrawnMinimized Then
                    Exit Property
                End If
                If Me._tbl.ExtendedProperties.Contains("IsDrawnMinimized") Then
                    Me._tbl.ExtendedProperties("IsDrawnMinimized") = Value
                Else
                    Me._tbl.ExtendedProperties.Add("IsDrawnMinimized", Value)
                End If
                If Not Me.NonPersistentTable Then
                    Me.Schema.NeedsSaving = True
                End If
            End Set
        End Property

        <Browsable(False)>
        Public ReadOnly Property NonPersistentTable() As Boolean
            Get
                ' When the key is missing, the indexer yields Nothing and CBool turns it into
                ' False, so the result is False. The setters consult this flag to skip
                ' NeedsSaving.
                Return Me._tbl.ExtendedProperties.Contains("NonPersistentTable") And CBool(Me._tbl.ExtendedProperties("NonPersistentTable"))
            End Get
        End Property

        <Browsable(False)>
        Public Property NonPersistentTableCategory() As String
            Get
                If Me._tbl.ExtendedProperties.Contains("NonPersistentTableCategory") Then
                    Return CStr(Me._tbl.ExtendedProperties("NonPersistentTableCategory"))
                Else
                    Return String.Empty
                End If
            End Get
            Set(ByVal Value As String)
                ' A Nothing or empty category removes the entry, and removing an absent key does
                ' nothing in the underlying Hashtable. This setter never marks the schema for
                ' saving.
                If Value Is Nothing OrElse Value.Length = 0 Then
                    Me._tbl.ExtendedProperties.Remove("NonPersistentTableCategory")
                    Exit Property
                End If
                If Me._tbl.ExtendedProperties.Contains("NonPersistentTableCategory") Then
                    Me._tbl.ExtendedProperties("NonPersistentTableCategory") = Value
                Else
                    Me._tbl.ExtendedProperties.Add("NonPersistentTableCategory", Value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Collects each relation for which Contains reports the field, parent relations first and
        ''' then child relations. The result is a typed array, empty when none match.
        ''' </summary>
        Public Function GetDependentRelationsForField(ByVal field As cField) As cRelation()
            Dim arl As New ArrayList(Me.ParentRelations.Count + Me.ChildRelations.Count)
            Dim Rel As cRelation
            For Each Rel In Me.ParentRelations
                If Rel.Contains(field) Then
                    arl.Add(Rel)
                End If
            Next
            For Each Rel In Me.ChildRelations
                If Rel.Contains(field) Then
                    arl.Add(Rel)
                End If
            Next
            Return CType(arl.ToArray(GetType(cRelation)), cRelation())
        End Function

        ''' <summary>
        ''' Returns this table's fields of type Parameter in Fields order, in a new list on each
        ''' call.
        ''' </summary>
        Friend Function GetParameterFields() As List(Of cField)
            Dim listParameterFields As New List(Of cField)
            For Each field As cField In Me.Fields
                If field.FieldType = fieldTypes.Parameter Then
                    listParameterFields.Add(field)
                End If
            Next
            Return listParameterFields
        End Function
    End Class

End Namespace
