Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.WinUI.CommonUI

''' <summary>
''' Dialog that edits the schema's value functions in place and writes them to the global settings
''' when saved. Selection is blocked while the current function has no comparison type checked.
''' </summary>
Public Class fValueFunctionEditor
    Inherits System.Windows.Forms.Form
    Private _schema As cSchema

    ''' <summary>
    ''' Six data type captions. Their positions are used directly as AppliesTo indices, and position
    ''' 0 is the "All Types" entry.
    ''' </summary>
    Private _compTypeDisplay(5) As String
    Private _currentVF As cValueFunction
    ''' <summary>
    ''' -1 means no previous selection, so UpdateEntryData skips refreshing the list item.
    ''' </summary>
    Private _PreviousIndex As Integer = -1

    Private _GridDV As DataView  'used with tokens or scripts grid
    Private _dt As New DataTable 'actual table

    Private _GridCompDV As DataView  'used with display names grid
    Private _dtComp As New DataTable 'actual table

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub New(ByVal Schema As cSchema)
        Me.New()
        Me._schema = Schema

        ' Ignore marks a close that did not come through the OK button. The Closing handler asks
        ' about saving only while the result is still Ignore.
        Me.DialogResult = DialogResult.Ignore
    End Sub

#Region " Form Level Event Handlers "

    Private Sub fValueFunctionEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Load all objects from the passed schema to the listboxes, etc...

        If Not _schema.GlobalSettingsLoaded Then
            ' Loading continues after the warning.
            MsgBox("Unable to load Global Settings. Comparison Type entries will not include any globally defined types.", MsgBoxStyle.Exclamation)
        End If

        _compTypeDisplay(0) = "All Types"
        _compTypeDisplay(1) = "Char/String Types"
        _compTypeDisplay(2) = "Integer Types"
        _compTypeDisplay(3) = "Floating Point Types"
        _compTypeDisplay(4) = "Boolean Types"
        _compTypeDisplay(5) = "DateTime Types"

        clb_AppliesToDataTypes.CheckOnClick = True
        For nCtr As Integer = 0 To 5
            clb_AppliesToDataTypes.Items.Add(_compTypeDisplay(nCtr), False)
        Next

        'setup token/script grid
        _dt.TableName = "Script"
        ' A blank default keeps new cells from being DBNull, which CStr cannot convert.
        _dt.Columns.Add("Entry", GetType(System.String), String.Empty)

        _dt.Columns(0).Caption = "Script/Token"
        ' AllowNew is off so the grid shows no append row; only nud_NumTokens changes the row
        ' count.
        _dt.DefaultView.AllowNew = False

        _GridDV = New DataView(_dt)
        _GridDV.AllowNew = False

        SetupTokenGrid()

        'setup display name grid
        _dtComp.TableName = "DisplayNames"
        ' The grid styles map to these column names, so renaming a column here also needs
        ' SetupDisplayNamesGrid changed.
        _dtComp.Columns.Add("CheckBox", GetType(System.Boolean))
        _dtComp.Columns.Add("ComparisonTypeName", GetType(System.String))
        _dtComp.Columns.Add("DisplayName", GetType(System.String))
        _dtComp.Columns(0).Caption = "Use"
        _dtComp.Columns(1).Caption = "Comparison Type"
        _dtComp.Columns(2).Caption = "Display Names"
        _dtComp.DefaultView.AllowNew = False

        _GridCompDV = New DataView(_dtComp)
        _GridCompDV.AllowNew = False

        SetupDisplayNamesGrid()
        LoadMainListBox()

        LoadCompTypes()

        ' A non-Nothing Tag lets nud_NumTokens_ValueChanged act. Value changes made during
        ' InitializeComponent are ignored because the Tag is still Nothing then.
        nud_NumTokens.Tag = 1
    End Sub

    'Set/Get Control fields
    Private Sub SetUIfields(ByVal ValueFunction As cValueFunction)
        'Set value function properties to UI area
        If txt_FunctionName.Text <> ValueFunction.TokenName Then
            txt_FunctionName.Text = ValueFunction.TokenName
        End If

        If txt_DisplayName.Text <> ValueFunction.DisplayName Then
            txt_DisplayName.Text = ValueFunction.DisplayName
        End If

        ' The Tag stops the ItemCheck handler from cascading while stored values are copied into
        ' the checklist.
        clb_AppliesToDataTypes.Tag = 1

        For nCtr As Integer = 0 To 5
            ' Example: when AppliesTo(AllDataTypes) is True, every item ends up checked, whatever
            ' the specific flags say.
            If clb_AppliesToDataTypes.GetItemChecked(nCtr) <> ValueFunction.AppliesTo(nCtr) Then
                'Note: all option will be checked if a specific type is checked
                clb_AppliesToDataTypes.SetItemChecked(nCtr, ValueFunction.AppliesTo(nCtr) Or ValueFunction.AppliesTo(fieldDataTypes.NotSpecified))
            End If
        Next

        ' A function with no scripts keeps whatever token count the control already shows. The
        ' minimum is 1 and the maximum is 10.
        If ValueFunction.ValueScriptCount > 0 Then
            ' While the Tag is set, nud_NumTokens_ValueChanged resizes the token table to the new
            ' count.
            nud_NumTokens.Tag = 0
            nud_NumTokens.Value = ValueFunction.ValueScriptCount
            ' The Tag stays set, so later changes made by the user still resize the token table.
            nud_NumTokens.Tag = 1
        End If

        If nud_NumTokens.Value > 0 Then
            Dim nEntries As Integer = CInt(nud_NumTokens.Value)

            _dt.Rows.Clear()

            'Add enough rows for nEntries
            Dim nCtr As Integer
            Dim dr As DataRow

            For nCtr = 0 To nEntries - 1
                dr = _dt.NewRow
                ' A space rather than an empty string, so the cell is never DBNull. Trimmed to
                ' nothing, it marks an unused slot.
                dr("Entry") = " "
                _dt.Rows.Add(dr)
            Next

            ' Stored scripts overwrite the first rows. The remaining rows stay blank.
            For nCtr = 0 To ValueFunction.ValueScriptCount - 1
                _dt.Rows(nCtr)(0) = ValueFunction.ValueScript(nCtr)
            Next

            _dt.DefaultView.AllowNew = False
        End If

        grd_ScriptTokens.DataSource = _GridDV

        ' Called after the token rows are rebuilt, because the comparison types shown depend on
        ' the row count.
        LoadCompTypes()
        grd_CompTypeDisplay.DataSource = _GridCompDV

        clb_AppliesToDataTypes.Tag = Nothing
    End Sub

    'Set/Get Control fields
    Private Sub GetUIfields(ByVal ValueFunction As cValueFunction)
        'Set UI area type properties from UI to value function
        If txt_FunctionName.Text <> ValueFunction.TokenName Then
            ValueFunction.TokenName = txt_FunctionName.Text
        End If

        If txt_DisplayName.Text <> ValueFunction.DisplayName Then
            ValueFunction.DisplayName = txt_DisplayName.Text
        End If

        'set typename array from display grid
        Dim aComparisonTypeNames(0) As String
        Dim aDisplayNames(0) As String

        For nRowCtr As Integer = 0 To _dtComp.Rows.Count - 1
            If CType(_dtComp.Rows(nRowCtr)("CheckBox"), Boolean) Then
                ReDim Preserve aComparisonTypeNames(aComparisonTypeNames.GetUpperBound(0) + 1)
                ReDim Preserve aDisplayNames(aDisplayNames.GetUpperBound(0) + 1)

                aComparisonTypeNames(aComparisonTypeNames.GetUpperBound(0) - 1) = _dtComp.Rows(nRowCtr)("ComparisonTypeName").ToString
                aDisplayNames(aDisplayNames.GetUpperBound(0) - 1) = _dtComp.Rows(nRowCtr)("DisplayName").ToString
            End If
        Next

        ' The spare last slot is trimmed off. With no checked rows the bound stays 0, and the
        ' function keeps its existing comparison types and display names.
        If aComparisonTypeNames.GetUpperBound(0) > 0 Then
            ReDim Preserve aComparisonTypeNames(aComparisonTypeNames.GetUpperBound(0) - 1)
            ReDim Preserve aDisplayNames(aDisplayNames.GetUpperBound(0) - 1)

            'set new array
            ValueFunction.ImplementsComparisonTypes = aComparisonTypeNames
            ' Both arrays are built together, so index n of each refers to the same comparison
            ' type. LoadCompTypes relies on this pairing.
            ValueFunction.ComparisonTypesDisplayNames = aDisplayNames
        End If

        For nCtr As Integer = 0 To 5
            'Note: all option will be checked if a specific type is checked
            ValueFunction.AppliesTo(nCtr) = clb_AppliesToDataTypes.GetItemChecked(nCtr) _
                    Or clb_AppliesToDataTypes.GetItemChecked(fieldDataTypes.NotSpecified)
        Next

        'set Value Scripts from grid
        For nCtr As Integer = 0 To _GridDV.Table.Rows.Count - 1
            ' Copying stops at the first blank entry, so stored scripts stay contiguous. Example:
            ' rows "A", " ", "C" store only "A".
            If CStr(_GridDV.Table.Rows(nCtr)("Entry")).Trim.Length > 0 Then
                ValueFunction.ValueScript(nCtr) = CStr(_GridDV.Table.Rows(nCtr)("Entry")).Trim
            Else
                Exit For
            End If
        Next

        'NOTE: display name grid set itself
    End Sub

    Private Sub ClearUIfields()
        'Reset to nothing

        txt_FunctionName.Text = String.Empty
        txt_DisplayName.Text = String.Empty

        For nCtr As Integer = 0 To 5
            clb_AppliesToDataTypes.SetItemChecked(nCtr, False)
        Next

        For nCtr As Integer = 0 To _dt.Rows.Count - 1
            ' A space, not empty, so the cells never hold DBNull.
            _dt.Rows(nCtr)(0) = " "c
        Next
    End Sub

    Private Sub lst_FunctionList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_FunctionList.SelectedIndexChanged
        'If no tag is set, then the change was a result of code - Don't process

        If lst_FunctionList.Tag Is Nothing Then
            'Before changing to a new item...
            'If the item is the same as the last (has only been edited)...
            'Update the entries in the list with the updates (otherwise, new entry will look like old
            UpdateEntryData(_PreviousIndex <> lst_FunctionList.SelectedIndex)

            ' The selection moves only when no function is current or the current one validates.
            ' Otherwise the list snaps back to the previous item.
            If _currentVF Is Nothing OrElse ValidateData(_currentVF) OrElse _currentVF Is Nothing Then
                If lst_FunctionList.SelectedIndex >= 0 Then
                    'Selected index has changed
                    'Change Entry display values to corresponding EntryData
                    _currentVF = DirectCast(DirectCast(lst_FunctionList.Items(lst_FunctionList.SelectedIndex), ListBoxMember).ValueMember, cValueFunction)

                    'Set/unset controls if GlobalLock is turned on
                    If cSchema.GlobalSettingsChangesAllowed Then
                        ' Editing is allowed only when global settings may be changed. Otherwise
                        ' the fields are shown read only and OK and Save are disabled.
                        grp_Function.Enabled = True
                        grp_Function.Text = "Value Function Properties"
                        btn_OK.Enabled = True
                        btn_Save.Enabled = True
                    Else
                        grp_Function.Enabled = False
                        grp_Function.Text = "Global Definitions are Read Only"
                        btn_OK.Enabled = False
                        btn_Save.Enabled = False
                    End If

                    SetUIfields(_currentVF)

                    txt_FunctionName.Focus()
                    txt_FunctionName.SelectAll()
                Else
                    'Nothing selected
                    'Clear Entry display values
                    grp_Function.Enabled = False
                    _currentVF = Nothing

                    ClearUIfields()
                End If

                'Store new index value
                _PreviousIndex = lst_FunctionList.SelectedIndex
            Else
                'Reset the tag to again disable event processing
                If Not _currentVF Is Nothing Then
                    ' The Tag makes this handler ignore the selection change it is about to cause.
                    lst_FunctionList.Tag = "off"
                    lst_FunctionList.SelectedIndex = _PreviousIndex
                    lst_FunctionList.Tag = Nothing
                End If
            End If
        End If
    End Sub

    Private Sub tb_ToolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tb_ToolBar.ButtonClick
        ' assigned to every toolbar button and is called every time the button_click event occurs

        ' the button's name can be compared with the receiving button (e.button)
        UpdateEntryData(False)

        If e.Button.Equals(btn_NewFunction) Then
            Dim vf As New cValueFunction("New Function", String.Empty, New String() {}, New String() {})
            _schema.ValueFunctions.Add(vf)
            vf.SQLDesignerScript = True

            ' The Tag is set only while the item is added. Selecting the new item then runs the
            ' validation and reload in SelectedIndexChanged.
            lst_FunctionList.Tag = 0
            lst_FunctionList.Items.Add(New CommonUI.ListBoxMember(vf, vf.TokenName))
            lst_FunctionList.Tag = Nothing
            lst_FunctionList.SelectedIndex = lst_FunctionList.Items.Count - 1

            txt_FunctionName.Focus()
            txt_FunctionName.SelectAll()

        ElseIf e.Button.Equals(btn_DeleteFunction) AndAlso Not lst_FunctionList.SelectedItem Is Nothing Then
            _schema.ValueFunctions.RemoveAt(_schema.ValueFunctions.IndexOf(DirectCast(DirectCast(lst_FunctionList.SelectedItem, CommonUI.ListBoxMember).ValueMember, cValueFunction)))

            lst_FunctionList.Tag = 0
            lst_FunctionList.Items.RemoveAt(lst_FunctionList.SelectedIndex)

            ' Rebuilding the list clears the current function and the fields and disables the
            ' property group.
            LoadMainListBox()

            lst_FunctionList.Tag = Nothing
        ElseIf e.Button.Equals(btn_CopyFunction) Then
            'copy current Value Function
            Try
                ' The copy is built from the serialized form, so it is a new instance and not the
                ' source object.
                Dim t As String = DirectCast(DirectCast(lst_FunctionList.SelectedItem, CommonUI.ListBoxMember).ValueMember, cValueFunction).ToXML

                _schema.ValueFunctions.Add(New cValueFunction(t))
                ' Example: "Sum" becomes "Copy of Sum". The display name gets the same prefix.
                _schema.ValueFunctions(_schema.ValueFunctions.Count - 1).TokenName = "Copy of " & _schema.ValueFunctions(_schema.ValueFunctions.Count - 1).TokenName
                _schema.ValueFunctions(_schema.ValueFunctions.Count - 1).DisplayName = "Copy of " & _schema.ValueFunctions(_schema.ValueFunctions.Count - 1).DisplayName

                lst_FunctionList.Tag = 0
                lst_FunctionList.Items.Add(New CommonUI.ListBoxMember(_schema.ValueFunctions(_schema.ValueFunctions.Count - 1), _schema.ValueFunctions(_schema.ValueFunctions.Count - 1).TokenName))
                lst_FunctionList.Tag = Nothing

                txt_FunctionName.Focus()
                txt_FunctionName.SelectAll()

            Catch ex As System.Exception
                MsgBox("Sorry, could not copy the Comparison Operator.", MsgBoxStyle.Exclamation)
            End Try
        ElseIf e.Button.Equals(btn_Save) Then
            If Not _currentVF Is Nothing Then
                GetUIfields(_currentVF)
            End If
            SaveChanges()
        End If
    End Sub

    Private Sub fValueFunctionEditor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Update entry information from UI fields
        UpdateEntryData(True)

        If DialogResult = DialogResult.Ignore Then
            ' Button3 is Cancel, so pressing Enter keeps the dialog open.
            Select Case MessageBox.Show("Do you want to save your changes ?", "Save Changes", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
                Case DialogResult.Yes
                    If ValidateData(_currentVF) Then
                        'Save and let terminate
                        SaveChanges()
                    Else
                        ' A failed validation keeps the form open so the entry can be corrected.
                        e.Cancel = True
                    End If
                Case DialogResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub
#End Region

#Region " ListBox Processing Routines "

    'initially loads the main listbox (lst_FunctionList).
    Private Sub LoadMainListBox()
        ' Cleared before ClearUIfields, together with _PreviousIndex, so UpdateEntryData has
        ' nothing to write back or refresh.
        _currentVF = Nothing
        lst_FunctionList.Items.Clear()

        ClearUIfields()
        _PreviousIndex = -1

        If _schema.ValueFunctions.Count > 0 Then
            For Each vf As cValueFunction In _schema.ValueFunctions
                lst_FunctionList.Items.Add(New CommonUI.ListBoxMember(vf, vf.TokenName))
            Next
        End If

        grp_Function.Enabled = False
        lst_FunctionList.SelectedIndex = -1
    End Sub

#End Region

#Region "Save Method"

    Private Sub SaveChanges()
        If cSchema.GlobalSettingsChangesAllowed Then
            Try
                lbl_Saving.Visible = True
                lbl_Saving.BringToFront()
                btn_OK.Enabled = False

                ' Lets the "Saving" label paint before the save blocks the UI thread.
                Application.DoEvents()

                ' Runs only when global settings may be changed; otherwise the method does
                ' nothing. The Finally block always restores the label and the OK button.
                _schema.SaveGlobalSettings()
            Catch ex As System.Exception
                MessageBox.Show(ex.Message, "Error Saving Global Settings", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                lbl_Saving.Visible = False
                btn_OK.Enabled = True

                Application.DoEvents()
            End Try
        End If
    End Sub

#End Region 'Save Method

#Region " Textbox Processing Routines "

    Private Sub txt_FunctionName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_FunctionName.TextChanged
        'Only update the display member of the listbox item
        If txt_FunctionName.Focused AndAlso Not lst_FunctionList.SelectedItem Is Nothing Then
            ' The Focused check limits this to user typing, so text set by SetUIfields does not
            ' rename the list entry.
            CType(lst_FunctionList.SelectedItem, ListBoxMember).DisplayMember = txt_FunctionName.Text
        End If
    End Sub

    ' Used if the focus leaves without the index changing
    ' (typing invalid entries and then clicking save)
    Private Sub txt_FunctionName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_FunctionName.LostFocus
        UpdateEntryData(False)
    End Sub

    Private Sub UpdateEntryData(ByVal LeavingEntry As Boolean)
        If Not _currentVF Is Nothing Then
            'Only update if LeavingEntry = true
            If LeavingEntry Then
                ' Field values are copied into the function only when leaving the entry. Otherwise
                ' only the list text is refreshed.
                GetUIfields(_currentVF)
            End If

            'If the previous index had not been selected, updating the listbox would change it's values
            If _PreviousIndex >= 0 Then
                ' The Tag keeps the remove and insert below from triggering SelectedIndexChanged.
                lst_FunctionList.Tag = _PreviousIndex
                lst_FunctionList.BeginUpdate()
                lst_FunctionList.Items.RemoveAt(_PreviousIndex)
                ' Replacing the item makes the list show the function's current TokenName.
                lst_FunctionList.Items.Insert(_PreviousIndex, New CommonUI.ListBoxMember(_currentVF, _currentVF.TokenName))

                ' When leaving, the caller sets the new selection, so the old one is not restored
                ' here.
                If Not LeavingEntry Then
                    lst_FunctionList.SelectedIndex = _PreviousIndex
                End If

                lst_FunctionList.EndUpdate()
                lst_FunctionList.Tag = Nothing
            End If
        End If
    End Sub

#End Region

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        If ValidateData(_currentVF) Then
            'Set dialog result OK.  nothing else to do
            Me.DialogResult = DialogResult.OK
            UpdateEntryData(True)

            SaveChanges()

            Me.Hide()
        End If
    End Sub

#Region "Token Grid Methods"

    Private Sub SetupTokenGrid()
        Dim gts As New DataGridTableStyle
        Dim tb1 As New DataGridTextBoxColumn

        gts.RowHeadersVisible = False
        gts.AllowSorting = False

        ' Must equal _dt.TableName, or the grid ignores this style.
        gts.MappingName = "Script"

        ' Set the column width and name.
        gts.PreferredColumnWidth = grd_ScriptTokens.Width - 18

        ' Set the column mapping name and heading.
        tb1.MappingName = "Entry"
        tb1.HeaderText = "Script/Token"
        tb1.NullText = String.Empty

        tb1.Width = grd_ScriptTokens.Width - 18

        gts.GridColumnStyles.AddRange(New DataGridColumnStyle() {tb1})
        grd_ScriptTokens.TableStyles.Add(gts)
    End Sub

    Private Function ValidateData(ByVal ValueFunction As cValueFunction) As Boolean
        'Count the Scripts/Tokens entered and check that a Comparison Type is selected

        Dim nScriptCnt As Integer
        ' With no data source, nothing has been loaded into the grid and validation passes. The
        ' only rule enforced is that at least one comparison type is checked.
        If Not grd_ScriptTokens.DataSource Is Nothing Then
            grd_ScriptTokens.DataSource = Nothing

            Dim nCtr As Integer

            For nCtr = _GridDV.Table.Rows.Count - 1 To 0 Step -1
                ' DBNull cells are turned back into a blank space so later CStr calls on the
                ' entries do not fail.
                If _GridDV.Table.Rows(nCtr)("Entry") Is DBNull.Value Then
                    _GridDV.Table.Rows(nCtr)("Entry") = " "c
                End If

                If Len(Trim(_GridDV.Table.Rows(nCtr)("Entry").ToString)) > 0 Then
                    nScriptCnt += 1
                End If
            Next

            Dim bIsCompTypeSelected As Boolean = False

            For nRowCtr As Integer = 0 To _dtComp.Rows.Count - 1
                If CType(_dtComp.Rows(nRowCtr)("CheckBox"), Boolean) Then
                    bIsCompTypeSelected = True
                End If
            Next

            If Not bIsCompTypeSelected Then
                MessageBox.Show("You must select one or more Comparison Types to which this Function will apply.", "Invalid Entry", MessageBoxButtons.OK, MessageBoxIcon.Error)
                grd_ScriptTokens.DataSource = _GridDV
                Return False
            End If
        End If

        Return True
    End Function

    Private Sub clb_AppliesToDataTypes_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles clb_AppliesToDataTypes.ItemCheck
        'Handle when the user clicks on all types
        'If "All Types" checkbox is checked, all checkboxes should be checked
        'If all boxes are checked manually, the "All Types" checkbox should be checked

        If clb_AppliesToDataTypes.Tag Is Nothing Then
            'Tag is used to stop loop in event
            clb_AppliesToDataTypes.Tag = 1

            ' Item 0 is "All Types". Its new state is pushed to items 1 through 5.
            If e.Index = 0 Then
                For nCtr As Integer = 1 To 5
                    clb_AppliesToDataTypes.SetItemChecked(nCtr, e.NewValue = CheckState.Checked)
                Next
            Else
                'Check if all boxes are checked
                Dim bFoundSelect As Boolean


                For nCtr As Integer = 1 To 5
                    If nCtr <> e.Index Then
                        ' ItemCheck fires before the clicked item changes, so the clicked item's
                        ' new state comes from e.NewValue and not from GetItemChecked.
                        If e.NewValue <> CheckState.Checked OrElse Not clb_AppliesToDataTypes.GetItemChecked(nCtr) Then
                            'Uncheck Select All - a false was found
                            bFoundSelect = True
                            Exit For
                        End If
                    End If
                Next

                If bFoundSelect Then
                    ' Uncheck Select All
                    clb_AppliesToDataTypes.SetItemChecked(0, False)
                Else
                    'Check Select All
                    clb_AppliesToDataTypes.SetItemChecked(0, True)
                End If
            End If

            clb_AppliesToDataTypes.Tag = Nothing
        End If
    End Sub

    'In order to save the contents of the Token grid, the clb control cannot have focus.
    Private Sub clb_AppliesTo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles clb_AppliesToDataTypes.LostFocus
        'Clear the selection
        clb_AppliesToDataTypes.SelectedIndex = -1
    End Sub

    Private Sub nud_NumTokens_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nud_NumTokens.ValueChanged
        If Not nud_NumTokens.Tag Is Nothing Then
            Dim nCountOfRows As Integer = CInt(nud_NumTokens.Value)

            'Add and/or delete table rows for the Script grid
            If _dt.Rows.Count < nCountOfRows Then
                'Add
                Dim dr As DataRow

                ' New rows hold a space so they count as blank but are never DBNull.
                For nCtr As Integer = _dt.Rows.Count + 1 To CInt(nCountOfRows)
                    dr = _dt.NewRow
                    dr("Entry") = " "c
                    _dt.Rows.Add(dr)
                Next
            ElseIf _dt.Rows.Count > nCountOfRows Then
                'Delete
                For nCtr As Integer = _dt.Rows.Count - 1 To CInt(nCountOfRows) Step -1
                    ' These rows were only ever added and never accepted, so Delete removes them
                    ' outright. Rows.Count then matches the new value. Example: going from 3 to 1
                    ' deletes indexes 2 and 1.
                    _dt.Rows(nCtr).Delete()
                Next
            End If

            'Add types associated with # Tokens needed to display names grid
            LoadCompTypes()
        End If
    End Sub


#End Region

#Region "Display Name Processing Routines "

    Private Sub SetupDisplayNamesGrid()
        Dim gts As New DataGridTableStyle
        Dim dc1 As New DataGridBoolColumn
        Dim tb2 As New DataGridTextBoxColumn
        Dim tb3 As New DataGridTextBoxColumn

        gts.RowHeadersVisible = False
        gts.AllowSorting = False

        gts.MappingName = "DisplayNames"

        ' Set the column width and name.
        gts.PreferredColumnWidth = grd_CompTypeDisplay.Width - 18

        'BOOLEAN COLUMN
        dc1.MappingName = "Checkbox"
        dc1.HeaderText = "Use"
        dc1.NullText = String.Empty
        dc1.Width = 35
        dc1.AllowNull = False

        ' Set the column mapping name and heading.
        tb2.MappingName = "ComparisonTypeName"
        tb2.HeaderText = "Comparison Type"
        tb2.NullText = String.Empty
        tb2.Width = 150
        tb2.ReadOnly = True

        ' Set the column mapping name and heading.
        tb3.MappingName = "DisplayName"
        tb3.HeaderText = "Operator Display Name"
        tb3.NullText = String.Empty
        tb3.Width = 150

        gts.GridColumnStyles.AddRange(New DataGridColumnStyle() {dc1, tb2, tb3})
        grd_CompTypeDisplay.TableStyles.Add(gts)
    End Sub

    Private Sub LoadCompTypes()
        'Load all Compararison Types intho the grid if:
        ' A) Input SchemaOperator is nothing
        'Load all Comparison Types where the:
        ' A) Number of inputs matches needed
        ' B) ValueTypes match needed
        '
        ' NOTE:  Comparison Types that are already implemented will be checked

        _dtComp.Rows.Clear()

        If Not _currentVF Is Nothing Then
            Dim dr As DataRow

            'Set up all types into combo boxes
            _dtComp.DefaultView.AllowNew = False
            _dt.DefaultView.AllowNew = False

            For Each ct As cComparisonType In _schema.ComparisonTypes
                ' Only comparison types needing exactly as many values as there are token rows are
                ' listed. Example: 2 rows list only types needing 2 values. Types needing 0 values
                ' are never listed.
                If ct.NumValuesNeeded = _dt.Rows.Count AndAlso ct.NumValuesNeeded > 0 Then
                    dr = _dtComp.NewRow

                    If Not _currentVF.ImplementsComparisonTypes Is Nothing Then
                        'Check if this type is implemeted in the schema operator
                        Dim nIndex As Integer = Array.IndexOf(_currentVF.ImplementsComparisonTypes, ct.ComparisonTypeName)

                        If nIndex >= 0 Then
                            'Found in existing schema operator
                            dr("Checkbox") = True
                            ' The display name is read at the same index as the matched type name,
                            ' which relies on the two arrays being kept parallel.
                            dr("DisplayName") = _currentVF.ComparisonTypesDisplayName(nIndex)
                        Else
                            'Not found - add to grid as blank
                            dr("Checkbox") = False
                            dr("DisplayName") = String.Empty
                        End If
                    Else
                        'No existing schema operator - all types not checked
                        dr("Checkbox") = False
                        dr("DisplayName") = String.Empty
                    End If

                    dr("ComparisonTypeName") = ct.ComparisonTypeName
                    _dtComp.Rows.Add(dr)
                End If
            Next
        End If

        ' The hint label replaces the empty grid when no comparison type matches, or when no
        ' function is current.
        If _dtComp.Rows.Count = 0 Then
            lbl_AppliesToCompTypesEmpty.Visible = True
        Else
            lbl_AppliesToCompTypesEmpty.Visible = False
        End If
    End Sub

#End Region

End Class
