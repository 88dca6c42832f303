' A dialog edits a join between a parent and a child table. It holds the join as a three-column
' DataTable of parent field, operator and child field, shown in a grid whose cells are dropdowns
' of each table's fields. On OK it turns the rows back into field arrays and operators, then
' creates, updates or removes a cRelation. Each constructor sets the table fields, and optionally
' a relation or a starting field, before Setup runs, because Setup builds the captions, rows and
' grid columns from them. Cells show display names or real names depending on the schema panel's
' UseFriendlyNamesInPanel setting, and the lookup on OK follows the same setting.
Imports Dalteno.SQLDesigner.Engine

Public Class fRelationships

    ''' <summary>
    ''' Opens the editor on an existing relation. With Nothing, only the designer controls are
    ''' created and no grid table is built.
    ''' </summary>
    Public Sub New(ByVal relationship As Dalteno.SQLDesigner.Engine.Schema.cRelation)
        InitializeComponent()
        ProcessRelationship(relationship)
    End Sub

    ''' <summary>
    ''' Starts from one field and a target table. If a DataRelation already links the two tables,
    ''' its cRelation is loaded and the field is added as an extra row. Otherwise an inner join with
    ''' a single suggested row is prepared.
    ''' </summary>
    Public Sub New(ByVal ParentField As Dalteno.SQLDesigner.Engine.Schema.cField, ByVal ChildTable As Dalteno.SQLDesigner.Engine.Schema.cTable)
        InitializeComponent()
        If Not ParentField Is Nothing AndAlso Not ChildTable Is Nothing Then
            'check to see if the join already exists...
            Dim rel As DataRelation = ParentField.Table.DataTbl.DataSet.Relations.Item(ParentField.Table.AliasName & "_" & ChildTable.AliasName)
            If rel Is Nothing Then
                rel = ParentField.Table.DataTbl.DataSet.Relations.Item(ChildTable.AliasName & "_" & ParentField.Table.AliasName)
            End If
            If Not rel Is Nothing Then
                ' The stored cRelation travels in the DataRelation's ExtendedProperties under the
                ' key "cRelation".
                If rel.ExtendedProperties.Contains("cRelation") Then
                    ProcessRelationship(CType(rel.ExtendedProperties.Item("cRelation"), Dalteno.SQLDesigner.Engine.Schema.cRelation))
                End If
                ' The field is set only after ProcessRelationship. While that call runs, AddRows
                ' sees no field and lists the stored relation's rows; this second AddRows then
                ' appends one row for the field.
                Me._ParentField = ParentField
                AddRows()
            Else
                'set up default join information.

                Me._ParentTable = ParentField.Table
                Me._ParentField = ParentField
                Me._ChildTable = ChildTable

                Me.Setup()

                Me.JoinPic.JoinType = Engine.Common.joinType.Inner
            End If
        End If
    End Sub

    ''' <summary>
    ''' With no field and no relation, AddRows adds nothing, so the grid starts with no rows.
    ''' </summary>
    Public Sub New(ByVal ParentTable As Dalteno.SQLDesigner.Engine.Schema.cTable, ByVal ChildTable As Dalteno.SQLDesigner.Engine.Schema.cTable)
        InitializeComponent()
        If Not ParentTable Is Nothing AndAlso Not ChildTable Is Nothing Then
            'set up default join information.

            Me._ParentTable = ParentTable
            Me._ChildTable = ChildTable

            Me.Setup()

            Me.JoinPic.JoinType = Engine.Common.joinType.Inner
        End If
    End Sub

    ''' <summary>
    ''' Setup runs before the checkboxes are set, since it needs the tables. Checking a box raises
    ''' JoinTypeCheckedChanged, which rewrites JoinPic.
    ''' </summary>
    Private Sub ProcessRelationship(ByVal relationship As Dalteno.SQLDesigner.Engine.Schema.cRelation)
        If Not relationship Is Nothing Then
            Me._Relationship = relationship
            Me._ParentTable = relationship.ParentTable
            Me._ChildTable = relationship.ChildTable

            Me.Setup()

            chk_AllChild.Checked = _Relationship.IncludeAllFromChild
            chk_AllParent.Checked = _Relationship.IncludeAllFromParent
            chk_Mandatory.Checked = _Relationship.MandatoryJoin
            ' Assigned last so that the relation's stored join type replaces whatever the checkbox
            ' handlers computed.
            Me.JoinPic.JoinType = _Relationship.Join
        End If
    End Sub

    ' General data
    Private _Relationship As Dalteno.SQLDesigner.Engine.Schema.cRelation
    Private _ParentTable As Dalteno.SQLDesigner.Engine.Schema.cTable
    Private _ParentField As Dalteno.SQLDesigner.Engine.Schema.cField
    Private _ChildTable As Dalteno.SQLDesigner.Engine.Schema.cTable
    ''' <summary>
    ''' The grid's data source. Its rows are the only record of the user's edits until OK is
    ''' pressed.
    ''' </summary>
    Private _JoinInfo As DataTable

    ''' <summary>
    ''' The designer captions are used as format strings, so a {0} in them becomes the table alias.
    ''' </summary>
    Private Sub Setup()
        'set the text on the checkboxes.
        Me.chk_AllParent.Text = String.Format(Me.chk_AllParent.Text, _ParentTable.AliasName)
        Me.chk_AllChild.Text = String.Format(Me.chk_AllChild.Text, _ChildTable.AliasName)

        CreateDataTable()
        CreateGridColumns()

    End Sub

    ''' <summary>
    ''' The table name "RelFields" must equal the MappingName set in CreateGridColumns, or the
    ''' DataGrid will not apply the custom column style.
    ''' </summary>
    Private Sub CreateDataTable()
        Dim cols As DataColumnCollection

        'create the datatable for the gridview to display the join info.
        _JoinInfo = New DataTable("RelFields")
        cols = _JoinInfo.Columns

        cols.Add(New DataColumn("Parent"))
        cols.Add(New DataColumn("Operator"))
        cols.Add(New DataColumn("Child"))

        cols = Nothing

        ' Rows are added before the table is bound to the grid.
        Me.AddRows()

        ' Now bind the grid to the table
        Me.dg_Fields.DataSource = _JoinInfo
    End Sub

    ''' <summary>
    ''' Rows come from one of two sources. A starting field gives one suggested row; otherwise each
    ''' field pair of the loaded relation gives one row. The field takes priority when both are set.
    ''' </summary>
    Private Sub AddRows()
        Dim row As DataRow
        If Not Me._ParentField Is Nothing Then
            ' Create the data row to be added to the datatable
            row = _JoinInfo.NewRow

            ' The field goes under the column of its own table and is matched against the other table.
            Dim FieldCol As String = "Parent"
            Dim OtherCol As String = "Child"
            Dim OtherTable As Dalteno.SQLDesigner.Engine.Schema.cTable = _ChildTable
            ' The field may belong to either table. If it is in the child table, it goes under
            ' "Child" and the parent table is searched for its partner.
            If Not _ParentField.Table Is _ParentTable Then
                FieldCol = "Child"
                OtherCol = "Parent"
                OtherTable = _ParentTable
            End If

            row.Item(FieldCol) = FieldNameInUse(_ParentField)
            row.Item("Operator") = "="

            ' The other table's field is matched by name, ignoring case. With no match it stays empty
            ' and the grid shows "Select Field". With several matches the last one wins.
            For Each fld As Dalteno.SQLDesigner.Engine.Schema.cField In OtherTable.Fields
                If fld.FieldName.ToLower = _ParentField.FieldName.ToLower Then

                    row.Item(OtherCol) = FieldNameInUse(fld)
                End If
            Next

            _JoinInfo.Rows.Add(row)
        ElseIf Not Me._Relationship Is Nothing Then
            ' Parent and child fields are paired by index. The operator for each pair is looked up
            ' by the parent field's FieldName.
            Dim PFields As Engine.Schema.cField() = _Relationship.ParentFields
            Dim CFields As Engine.Schema.cField() = _Relationship.ChildFields

            For i As Integer = 0 To UBound(PFields)
                ' Create the data row to be added to the datatable
                row = _JoinInfo.NewRow

                row.Item("Parent") = FieldNameInUse(PFields(i))
                ' OperatorEnumToString throws for any value outside the six operators.
                row.Item("Operator") = Me.OperatorEnumToString(Me._Relationship.JoinOperators(PFields(i).FieldName))
                row.Item("Child") = FieldNameInUse(CFields(i))

                _JoinInfo.Rows.Add(row)
            Next
        End If


    End Sub

    Private Sub CreateGridColumns()
        Dim TableStyle As New DataGridTableStyle

        TableStyle.MappingName = "RelFields"
        TableStyle.RowHeaderWidth = 20

        Dim ParentColumn As New Dalteno.SQLDesigner.WinUI.DataGridTextBoxCombo.DataGridComboBoxColumn

        ParentColumn.MappingName = "Parent"
        ParentColumn.HeaderText = _ParentTable.AliasName
        ParentColumn.NullText = "Select Field"
        ' The operator column is 45 wide and the row header is 20. For a grid 390 wide, each field
        ' column gets (390 - 90) / 2 = 150.
        ParentColumn.Width = CInt((Me.dg_Fields.Width - 90) / 2)

        TableStyle.GridColumnStyles.Add(ParentColumn)

        ' The combo items are cleared so each column lists only its own table's fields.
        ParentColumn.ColumnComboBox.Items.Clear()

        Me.PopulateComboColumn(_ParentTable.Fields, ParentColumn.ColumnComboBox)

        ParentColumn.ColumnComboBox.DropDownStyle = ComboBoxStyle.DropDownList

        Dim OperatorColumn As New Dalteno.SQLDesigner.WinUI.DataGridTextBoxCombo.DataGridComboBoxColumn

        OperatorColumn.MappingName = "Operator"
        OperatorColumn.HeaderText = ""
        OperatorColumn.NullText = "Select"
        OperatorColumn.Width = 45
        OperatorColumn.Alignment = HorizontalAlignment.Center

        TableStyle.GridColumnStyles.Add(OperatorColumn)

        OperatorColumn.ColumnComboBox.Items.Clear()

        ' Add the Operator types
        OperatorColumn.ColumnComboBox.Items.Add("=")
        OperatorColumn.ColumnComboBox.Items.Add("<>")
        OperatorColumn.ColumnComboBox.Items.Add("<")
        OperatorColumn.ColumnComboBox.Items.Add("<=")
        OperatorColumn.ColumnComboBox.Items.Add(">")
        OperatorColumn.ColumnComboBox.Items.Add(">=")

        OperatorColumn.ColumnComboBox.DropDownStyle = ComboBoxStyle.DropDownList

        Dim ChildColumn As New Dalteno.SQLDesigner.WinUI.DataGridTextBoxCombo.DataGridComboBoxColumn

        ChildColumn.MappingName = "Child"
        ChildColumn.HeaderText = _ChildTable.AliasName
        ChildColumn.NullText = "Select Field"
        ChildColumn.Width = CInt((Me.dg_Fields.Width - 90) / 2)

        TableStyle.GridColumnStyles.Add(ChildColumn)

        ChildColumn.ColumnComboBox.Items.Clear()

        Me.PopulateComboColumn(_ChildTable.Fields, ChildColumn.ColumnComboBox)


        ChildColumn.ColumnComboBox.DropDownStyle = ComboBoxStyle.DropDownList

        ' now add the table style to the datagridview
        TableStyle.PreferredRowHeight = ParentColumn.ColumnComboBox.Height + 3

        Me.dg_Fields.TableStyles.Add(TableStyle)

    End Sub

    ''' <summary>
    ''' Fills a column's dropdown with one ListBoxMember per field, wrapping the field object with
    ''' its label. Fields whose name starts with "__" are left out. Friendly names are used only
    ''' when the schema has a GUI whose panel asks for them.
    ''' </summary>
    Private Sub PopulateComboColumn(ByVal flds As Engine.Schema.cFields, ByVal ComboColumn As DataGridTextBoxCombo.NoKeyUpCombo)
        Dim DisplayName As String
        For Each fld As Dalteno.SQLDesigner.Engine.Schema.cField In flds
            If Not fld.FieldName.StartsWith("__") Then

                'ignore hidden fields.

                If fld.Table.Schema.HasGUI AndAlso CType(fld.Table.Schema.GUI, uSchemaPanel).UseFriendlyNamesInPanel Then
                    ' Add the Display name
                    DisplayName = fld.DisplayName
                Else
                    DisplayName = fld.FieldName
                End If

                ComboColumn.Items.Add(New CommonUI.ListBoxMember(fld, DisplayName))
            End If
        Next
    End Sub

#Region "  User Interaction with Join type"


    ''' <summary>
    ''' Maps the two "include all" boxes to a join type: neither gives Inner, parent only gives
    ''' LeftOuter, child only gives RightOuter, and both give FullOuter. These four cases cover
    ''' every combination, so the last Else is never reached.
    ''' </summary>
    Private Sub JoinTypeCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_AllChild.CheckedChanged, chk_AllParent.CheckedChanged

        If Not Me.chk_AllParent.Checked AndAlso Not Me.chk_AllChild.Checked Then
            Me.JoinPic.JoinType = Engine.Common.joinType.Inner
        Else
            If Me.chk_AllParent.Checked AndAlso Not Me.chk_AllChild.Checked Then
                Me.JoinPic.JoinType = Engine.Common.joinType.LeftOuter
            Else
                If Not Me.chk_AllParent.Checked AndAlso Me.chk_AllChild.Checked Then
                    Me.JoinPic.JoinType = Engine.Common.joinType.RightOuter
                Else
                    If Me.chk_AllParent.Checked AndAlso Me.chk_AllChild.Checked Then
                        Me.JoinPic.JoinType = Engine.Common.joinType.FullOuter
                    Else
                        ' invalid state
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Converts a grid cell's text to the operator enum. It has no Case Else, so text other than
    ''' the six operators falls through and returns the enum's default value.
    ''' </summary>
    Private Function OperatorStringToEnum(ByVal OperatorID As String) As Dalteno.SQLDesigner.Engine.Common.joinOperatorTypes
        Select Case OperatorID
            Case "="
                Return Engine.Common.joinOperatorTypes.[Equal]
            Case "<>"
                Return Engine.Common.joinOperatorTypes.NotEqual
            Case "<"
                Return Engine.Common.joinOperatorTypes.LessThan
            Case "<="
                Return Engine.Common.joinOperatorTypes.LessThanOrEqual
            Case ">"
                Return Engine.Common.joinOperatorTypes.GreaterThan
            Case ">="
                Return Engine.Common.joinOperatorTypes.GreaterThanOrEqual
        End Select
    End Function

    ''' <summary>
    ''' The inverse of OperatorStringToEnum, used when listing a stored relation. It raises
    ''' ArgumentException instead of returning a default.
    ''' </summary>
    Private Function OperatorEnumToString(ByVal OperatorID As Dalteno.SQLDesigner.Engine.Common.joinOperatorTypes) As String
        Select Case OperatorID
            Case Engine.Common.joinOperatorTypes.[Equal]
                Return "="
            Case Engine.Common.joinOperatorTypes.NotEqual
                Return "<>"
            Case Engine.Common.joinOperatorTypes.LessThan
                Return "<"
            Case Engine.Common.joinOperatorTypes.LessThanOrEqual
                Return "<="
            Case Engine.Common.joinOperatorTypes.GreaterThan
                Return ">"
            Case Engine.Common.joinOperatorTypes.GreaterThanOrEqual
                Return ">="
            Case Else
                Throw New System.ArgumentException("OperatorID must be a valid joinOperatorType")
        End Select
    End Function

#End Region

    ''' <summary>
    ''' Builds three parallel arrays, one slot per grid row, and resolves each cell's text to a
    ''' field of its own table. With zero rows the arrays are empty and validation passes; an
    ''' existing relation is then removed from its parent's ChildRelations, and with no relation
    ''' nothing is changed.
    ''' </summary>
    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Try
            Dim ParentFields(_JoinInfo.Rows.Count - 1) As Dalteno.SQLDesigner.Engine.Schema.cField
            Dim ChildFields(_JoinInfo.Rows.Count - 1) As Dalteno.SQLDesigner.Engine.Schema.cField
            Dim Operators(_JoinInfo.Rows.Count - 1) As Dalteno.SQLDesigner.Engine.Common.joinOperatorTypes

            For i As Integer = 0 To _JoinInfo.Rows.Count - 1
                ' Convert.ToString turns an empty cell's DBNull into an empty string. That matches
                ' no field, so the lookup returns Nothing and ValidateJoins rejects the row.
                ParentFields(i) = FindFieldUsingDisplayName(Convert.ToString(_JoinInfo.Rows(i).Item("Parent")), _ParentTable)
                ChildFields(i) = FindFieldUsingDisplayName(Convert.ToString(_JoinInfo.Rows(i).Item("Child")), _ChildTable)
                Operators(i) = OperatorStringToEnum(CType(_JoinInfo.Rows(i).Item("Operator"), String))
            Next

            If ValidateJoins(ParentFields, ChildFields, Operators) Then
                If _JoinInfo.Rows.Count > 0 Then
                    If _Relationship Is Nothing Then
                        ' A new relation takes the join type shown in JoinPic at the moment OK is
                        ' pressed.
                        Me._Relationship = New Dalteno.SQLDesigner.Engine.Schema.cRelation(Me._ParentTable, Me._ChildTable, ParentFields, Operators, ChildFields, Me.JoinPic.JoinType)
                        Me._Relationship.MandatoryJoin = Me.chk_Mandatory.Checked
                    Else
                        ' An existing relation is updated in place, so the caller's cRelation
                        ' reference reflects the edit.
                        Me._Relationship.SetFields(ParentFields, Operators, ChildFields)
                        Me._Relationship.Join = Me.JoinPic.JoinType
                        Me._Relationship.MandatoryJoin = Me.chk_Mandatory.Checked
                    End If
                ElseIf Not Me._Relationship Is Nothing Then
                    'Destroy the relationship
                    Me._Relationship.ParentTable.ChildRelations.Remove(Me._Relationship)
                End If

                ' The form is hidden rather than closed, and the result is set to OK only after a
                ' successful validation.
                Me.DialogResult = Windows.Forms.DialogResult.OK

                Me.Hide()
            End If
        Catch ex As Exception
            MessageBox.Show("An error occurred while creating the join." & Environment.NewLine & Environment.NewLine & _
                            "The error was:" & Environment.NewLine & ex.Message, "Relationships Editor", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the label shown in grid cells. It must agree with FindFieldUsingDisplayName, which
    ''' reads the same panel setting, so that cell text maps back to the same field.
    ''' </summary>
    Private Function FieldNameInUse(ByVal fld As Engine.Schema.cField) As String
        Dim returnFName As Boolean = CType(fld.Table.Schema.GUI, uSchemaPanel).UseFriendlyNamesInPanel
        If returnFName Then
            Return fld.DisplayName
        Else
            Return fld.FieldName
        End If
    End Function

    ''' <summary>
    ''' Finds the first field whose display name or real name exactly matches the text,
    ''' case-sensitively, unlike the ignore-case matching in AddRows. It returns Nothing if no field
    ''' matches or if the schema has no GUI.
    ''' </summary>
    Private Function FindFieldUsingDisplayName(ByVal DisplayName As String, ByVal TableToSearch As Dalteno.SQLDesigner.Engine.Schema.cTable) As Dalteno.SQLDesigner.Engine.Schema.cField
        Dim FFN As Boolean
        If TableToSearch.Schema.GUI Is Nothing Then
            Return Nothing
        End If
        FFN = CType(TableToSearch.Schema.GUI, uSchemaPanel).UseFriendlyNamesInPanel

        For Each fld As Dalteno.SQLDesigner.Engine.Schema.cField In TableToSearch.Fields
            If FFN Then
                If fld.DisplayName = DisplayName Then
                    Return fld
                End If
            Else
                If fld.FieldName = DisplayName Then
                    Return fld
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Checks each row in order and stops at the first problem with a message. Both fields must be
    ''' found, and they must share a FieldDataType; operators are not checked. Any exception shows
    ''' an error and returns False.
    ''' </summary>
    Private Function ValidateJoins(ByVal ParentFields() As Dalteno.SQLDesigner.Engine.Schema.cField, ByVal ChildFields() As Dalteno.SQLDesigner.Engine.Schema.cField, ByVal Operators() As Dalteno.SQLDesigner.Engine.Common.joinOperatorTypes) As Boolean
        Try
            For r As Integer = 0 To _JoinInfo.Rows.Count - 1
                If ParentFields(r) Is Nothing OrElse ChildFields(r) Is Nothing Then
                    'invalid join
                    MessageBox.Show("Currently selected relationships are not valid, please check them fix any errors.", "Relationships Editor", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

                ' Fields of different FieldDataType are refused whatever the operator, even for
                ' "<>".
                If Not ParentFields(r).FieldDataType = ChildFields(r).FieldDataType Then
                    Dim Msg As String
                    Msg = String.Format("The fields '{0}' and '{1}' are not the same data type, a join cannot be made" & Environment.NewLine & Environment.NewLine & "The field '{0}' is of type {2}" & Environment.NewLine & "The field '{1} is of type {3}", _
                        FieldNameInUse(ParentFields(r)), FieldNameInUse(ChildFields(r)), Common.GetEnumNames(GetType(Common.fieldDataTypes))(CInt(ParentFields(r).FieldDataType)), Common.GetEnumNames(GetType(Common.fieldDataTypes))(CInt(ChildFields(r).FieldDataType)))
                    MessageBox.Show(Msg, "Unable To Create Relationship", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

            Next
            Return True
        Catch ex As Exception
            MessageBox.Show("An error occured while validating the join, the join cannot be created." & Environment.NewLine & Environment.NewLine & _
                            "The error was:" & Environment.NewLine & ex.Message, "Relationships Editor", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

End Class
