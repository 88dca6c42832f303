' Runs a modal dialog that collects a new field's table, name, display name, data type, optional
' expression and list flags, then adds the field to the chosen table. Callers go through the
' shared AddField, which sets the schema and starting table before ShowDialog so that Load can
' fill the combos. OK runs ValidateField and, when it returns no errors, CreateField, which leaves
' the new field in _field. AddField reads that field only when the result is OK, then clears it
' and disposes the form.
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine
Imports System.Windows.Forms

Public Class fNewExpField
	Private _schema As Schema.cSchema
	Private _table As Schema.cTable
	Private _field As Schema.cField

	Private Sub fNewExpField_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If Not _schema Is Nothing Then
			Dim tbl As Schema.cTable
			Dim intTableIndex As Integer

			For Each tbl In _schema.Tables
				' Shows only the alias when the display name already starts with it, e.g. alias
				' "Ord" with display "Orders" gives "Ord", but alias "O1" gives "O1 (Orders)".
				If Not tbl.DisplayName.StartsWith(tbl.AliasName) Then
					cbo_Table.Items.Add(New CommonUI.ListBoxMember(tbl, tbl.AliasName & " (" & tbl.DisplayName & ")"))
				Else
					cbo_Table.Items.Add(New CommonUI.ListBoxMember(tbl, tbl.AliasName))
				End If
				' The starting table is matched by reference. With no match, or a Nothing table,
				' the index stays 0 and the first table is selected.
				If tbl Is _table Then intTableIndex = cbo_Table.Items.Count - 1
			Next

			cbo_Table.SelectedIndex = intTableIndex


			Dim strValues() As String = Common.GetEnumNames(GetType(fieldDataTypes))
			Dim i As Integer

			' Skips the first enum name. Each item stores its array position, which CreateField
			' casts straight to fieldDataTypes.
			For i = LBound(strValues) + 1 To UBound(strValues)
				cbo_DataType.Items.Add(New CommonUI.ListBoxMember(i, strValues(i)))
			Next

		End If
	End Sub

	Public ReadOnly Property Field() As Schema.cField
		Get
			Return _field
		End Get
	End Property

	Private Function ValidateField() As String
		' Replaces _table with the combo's current choice, so the checks here and CreateField both
		' use the table the user picked, not the one passed in.
		_table = DirectCast(DirectCast(cbo_Table.SelectedItem, CommonUI.ListBoxMember).ValueMember, Schema.cTable)

		Dim strValidationErrors As String = String.Empty

		'Validate the field: check that a column name has been entered and that there
		'are no naming conflicts with the field's display name or column name.

		If Len(txt_ColumnName.Text.Trim()) = 0 Then
			strValidationErrors &= "A valid field Name must be selected. Valid field names cannot be empty." & vbCrLf
		Else

			Dim strInvalidCharacters() As Char = New Char() {"/"c, "\"c, ","c, "."c, ":"c, ";"c, _
			"{"c, "}"c, "["c, "]"c, "="c, "+"c, "!"c, _
			"@"c, "&"c, "*"c, "^"c, "~"c, "`"c, _
			"@"c}
			Dim i As Integer
			' One message is appended per offending character, so "a.b;c" adds the same line
			' twice.
			For i = 0 To Len(txt_ColumnName.Text) - 1
				If Array.IndexOf(strInvalidCharacters, txt_ColumnName.Text.Chars(i)) > -1 Then
					strValidationErrors &= "A valid field Name must be selected. Valid field names contain only the characters (A..Z, a..z, 0-9, _ or -)" & vbCrLf
				End If
			Next


			'Check to see if any other field has this same name in this table. (Duplicate fields or field and column names
			'not allowed).
			For Each fld As Schema.cField In _table.Fields
				' This is an exact match on the trimmed names, so "Total" does not clash with an
				' existing "TotalCost".
				If fld.FieldName.Trim() = txt_ColumnName.Text.Trim() Then
					strValidationErrors &= String.Format("A field with the specified Field Name already exists in the '{0}' table.", _
											_table.AliasName) & vbCrLf
				End If
			Next
		End If

		' Display-name clashes are checked only when one is entered, by exact match after
		' trimming.
		If Len(txt_DisplayName.Text.Trim) > 0 Then
			For Each fld As Dalteno.SQLDesigner.Engine.Schema.cField In _table.Fields
				If fld.DisplayName.Trim = txt_DisplayName.Text.Trim() Then
					strValidationErrors &= String.Format("A field with the specified Display Name already exists as '{0}' in table '{1}'.", _
										fld.FieldName, _table.AliasName) & vbCrLf
				End If
			Next
		End If


		If cbo_DataType.SelectedIndex = -1 Then
			strValidationErrors &= "A valid Data Type must be chosen for the field." & vbCrLf
		End If

		' The availability warning appears only when there are no errors and does not block
		' creation.
		If Len(strValidationErrors) = 0 Then
			If Not (ckb_AvailableInCriteria.Checked Or ckb_AvailableInSelect.Checked) Then
				MsgBox("You should make the field available in either the 'Return Set Field List', the 'Criteria Field List' or both. You can do this from the properties panel.", MsgBoxStyle.Information Or MsgBoxStyle.OKOnly, "Field will not display in any lists.")
			End If
		End If
		Return strValidationErrors
	End Function


	Private Sub CreateField()
		'Create the new column
		Dim col As Data.DataColumn = New Data.DataColumn(txt_ColumnName.Text, Schema.cField.DataTypeFromEnum(CType(DirectCast(cbo_DataType.SelectedItem, CommonUI.ListBoxMember).ValueMember, fieldDataTypes)))

		' The column joins the table's DataTable before it is wrapped in a cField. The field is
		' then added to Fields and then to the table UI, in that order.
		_table.DataTbl.Columns.Add(col)

		'Create the new cField object
		Dim fld As Schema.cField = New Schema.cField(col)
		fld.DisplayName = txt_DisplayName.Text
		fld.AvailInReturnSet = ckb_AvailableInSelect.Checked
		fld.AvailInCriteria = ckb_AvailableInCriteria.Checked

		' An expression of only spaces still gives a ValueField.
		If txt_Expression.Text.Trim().Length > 0 Then
			fld.CalcExpression = txt_Expression.Text
			fld.FieldType = fieldTypes.ExpressionField
		Else
			fld.FieldType = fieldTypes.ValueField
		End If

		'Add it to the table's fields collection
		_table.Fields.Add(fld)

		'Add it to the table UI
		fld.Table.TableUI.AddField(fld)

		' Set last, and read by AddField only after an OK result.
		_field = fld

	End Sub

	Private Sub BuildDataTypes()

	End Sub

	Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
		'Validate
		Dim strValidationErrors As String = ValidateField()

		' On failure the dialog stays open so the user can correct the input.
		If Len(strValidationErrors) = 0 Then
			'Create Field
			CreateField()
			Me.DialogResult = Windows.Forms.DialogResult.OK
			' Hiding rather than closing ends ShowDialog but leaves the form and its _field
			' readable by AddField.
			Me.Hide()
		Else
			'Unable to create field
			MsgBox("Unable to create the new field:" & vbCrLf & vbCrLf & strValidationErrors, MsgBoxStyle.Exclamation Or MsgBoxStyle.OKOnly, "Invalid Field Specification")
		End If
	End Sub

	Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
		Me.DialogResult = Windows.Forms.DialogResult.Cancel
		Me.Hide()
	End Sub

	Shared Function AddField(ByVal Schema As Schema.cSchema) As Schema.cField
		' Passing Nothing preselects the first table.
		Return AddField(Schema, Nothing)
	End Function

	Shared Function AddField(ByVal Schema As Schema.cSchema, ByVal ToTable As Schema.cTable) As Schema.cField
		Dim objForm As New fNewExpField
		Dim RetValue As Schema.cField

		objForm._schema = Schema
		objForm._table = ToTable

		objForm.ShowDialog()

		If objForm.DialogResult = Windows.Forms.DialogResult.OK Then
			RetValue = objForm.Field
		Else
			RetValue = Nothing
		End If

		' The reference is dropped before the form is closed and disposed.
		objForm._field = Nothing
		objForm.Close()
		objForm.Dispose()

		Return RetValue
	End Function
End Class
