' Edits the comparison types in a schema's ComparisonTypes collection through a dialog: a list
' filtered by the Schema and Global toolbar buttons, plus a properties panel for the selected
' type. Each list item wraps a cComparisonType, and _currentCT and _PreviousIndex track the one
' the panel shows. UpdateEntryData copies panel edits back into that object before any selection
' change, toolbar action or close. The Tag properties of the list and the checked list act as
' guards, so their change handlers ignore events the code raises itself. Storage is written only
' through SaveGlobalSettings, on OK, the Save button or a confirmed close.
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.Engine.Query
Imports Dalteno.SQLDesigner.Engine.Common

Public Class fComparisonType

    Private _schema As cSchema
    ''' <summary>
    ''' Captions for the AppliesTo checked list. Position c is cast to fieldDataTypes, so this order
    ''' must follow that enum's values 0 to 5.
    ''' </summary>
    Private _compTypeDisplay(5) As String
    Private _currentCT As cComparisonType
    ''' <summary>
    ''' True while the entry had no display name when shown. Typing an operator name then also fills
    ''' the display name and the list caption.
    ''' </summary>
    Private _CopyName As Boolean
    ''' <summary>
    ''' List index of the entry shown in the panel, or -1 when none. UpdateEntryData rewrites the
    ''' item at this index.
    ''' </summary>
    Private _PreviousIndex As Integer = -1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Load reads _schema and these button states, so this constructor must run before the form is
    ''' shown. Ignore means neither OK nor Cancel was clicked, and the Closing handler then asks
    ''' about saving.
    ''' </summary>
    Public Sub New(ByVal Schema As cSchema, ByVal IncludeSchemaTypes As Boolean, ByVal IncludeGlobalTypes As Boolean)
        Me.New()
        _schema = Schema
        btn_Schema.Pushed = IncludeSchemaTypes
        btn_Global.Pushed = IncludeGlobalTypes
        Me.DialogResult = DialogResult.Ignore
    End Sub

    Private Sub fComparisonType_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim c As Integer

        _compTypeDisplay(0) = "All Types"
        _compTypeDisplay(1) = "Char/String Types"
        _compTypeDisplay(2) = "Integer Types"
        _compTypeDisplay(3) = "Floating Point Types"
        _compTypeDisplay(4) = "Boolean Types"
        _compTypeDisplay(5) = "DateTime Types"

        clb_AppliesTo.CheckOnClick = True
        For c = 0 To 5
            clb_AppliesTo.Items.Add(_compTypeDisplay(c), False)
        Next

        ' Only a warning: the list is still loaded, without global types.
        If Not _schema.GlobalSettingsLoaded Then
            MsgBox("Unable to load Global Settings. Comparison Type entries will not include any globally defined types.", MsgBoxStyle.Exclamation)
        End If

        LoadListBox()
    End Sub

#Region "Data Entry Routines"
    Private Sub SetUIfields(ByVal ComparisonType As cComparisonType)
        If txt_OperatorName.Text <> ComparisonType.ComparisonTypeName Then txt_OperatorName.Text = ComparisonType.ComparisonTypeName
        If txt_DisplayName.Text <> ComparisonType.DisplayName Then txt_DisplayName.Text = ComparisonType.DisplayName
        ' The copy-name behaviour starts only for entries whose display name is empty.
        _CopyName = (txt_DisplayName.TextLength = 0)
        If txt_SQLTemplate.Text <> ComparisonType.SQLTemplate Then txt_SQLTemplate.Text = ComparisonType.SQLTemplate
        If txt_DisplayTemplate.Text <> ComparisonType.DisplayTemplate Then txt_DisplayTemplate.Text = ComparisonType.DisplayTemplate


        ' A non-Nothing Tag stops clb_AppliesTo_ItemCheck from cascading while stored values are
        ' loaded into the boxes.
        clb_AppliesTo.Tag = 1
        Dim c As Integer
        For c = 0 To 5
            If clb_AppliesTo.GetItemChecked(c) <> ComparisonType.AppliesTo(CType(c, fieldDataTypes)) Then
                ' A type that applies to NotSpecified is shown with every box checked.
                clb_AppliesTo.SetItemChecked(c, ComparisonType.AppliesTo(CType(c, fieldDataTypes)) Or ComparisonType.AppliesTo(fieldDataTypes.NotSpecified))
            End If
        Next
        clb_AppliesTo.Tag = Nothing

        If ckb_Global.Checked <> ComparisonType.IsGlobal Then ckb_Global.Checked = ComparisonType.IsGlobal
    End Sub

    ''' <summary>
    ''' Writes only the properties that differ from the form, so unchanged values are never
    ''' reassigned.
    ''' </summary>
    Private Sub GetUIfields(ByVal ComparisonType As cComparisonType)
        If txt_OperatorName.Text <> ComparisonType.ComparisonTypeName Then ComparisonType.ComparisonTypeName = txt_OperatorName.Text
        If txt_DisplayName.Text <> ComparisonType.DisplayName Then ComparisonType.DisplayName = txt_DisplayName.Text
        If txt_DisplayTemplate.Text <> ComparisonType.DisplayTemplate Then ComparisonType.DisplayTemplate = txt_DisplayTemplate.Text
        If txt_SQLTemplate.Text <> ComparisonType.SQLTemplate Then ComparisonType.SQLTemplate = txt_SQLTemplate.Text
        If ckb_Global.Checked <> ComparisonType.IsGlobal Then ComparisonType.IsGlobal = ckb_Global.Checked

        Dim c As Integer
        For c = 0 To 5
            If clb_AppliesTo.GetItemChecked(c) <> ComparisonType.AppliesTo(CType(c, fieldDataTypes)) Then
                ' With All Types (index 0) checked, every category is set True. Unchecked
                ' categories are written only when they differ from the stored value.
                ComparisonType.AppliesTo(CType(c, fieldDataTypes)) = clb_AppliesTo.GetItemChecked(c) Or clb_AppliesTo.GetItemChecked(0)
            End If
        Next
    End Sub

    Private Sub ClearUIfields()
        _CopyName = False
        txt_OperatorName.Text = String.Empty
        txt_DisplayName.Text = String.Empty
        txt_DisplayTemplate.Text = String.Empty
        txt_SQLTemplate.Text = String.Empty
        ' Resets the Global checkbox to match the current filter buttons, so the form is ready for
        ' an empty or new entry.
        SetGlobalCheckedDefault()

        Dim c As Integer
        For c = 0 To 5
            clb_AppliesTo.SetItemChecked(c, False)
        Next
    End Sub

    Private Sub lst_OperatorList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_OperatorList.SelectedIndexChanged
        If lst_OperatorList.Tag Is Nothing Then
            ' Passes True when the selection moved to another index, so UpdateEntryData does not
            ' force the old index back into selection.
            UpdateEntryData(_PreviousIndex <> lst_OperatorList.SelectedIndex)
            If lst_OperatorList.SelectedIndex >= 0 Then
                If Not _currentCT Is Nothing Then
                    ' An entry whose Global flag was just edited so that it no longer matches the
                    ' active filters is dropped from the list.
                    If (_currentCT.IsGlobal And Not btn_Global.Pushed) Or _
                        ((Not _currentCT.IsGlobal) And Not btn_Schema.Pushed) Then
                        If _PreviousIndex >= 0 Then lst_OperatorList.Items.RemoveAt(_PreviousIndex)
                    End If
                End If

                If lst_OperatorList.SelectedIndex >= 0 Then
                    _currentCT = CType(CType(lst_OperatorList.Items.Item(lst_OperatorList.SelectedIndex), CommonUI.ListBoxMember).ValueMember, cComparisonType)
                    ' Global types are editable only when the schema allows global changes;
                    ' schema-level types always are.
                    If (cSchema.GlobalSettingsChangesAllowed AndAlso _currentCT.IsGlobal) OrElse Not _currentCT.IsGlobal Then
                        grp_Operator.Enabled = True
                        grp_Operator.Text = "Comparison Operator Properties"
                    Else
                        grp_Operator.Enabled = False
                        grp_Operator.Text = "Global Definitions are Read Only"
                    End If

                    SetUIfields(_currentCT)
                    txt_OperatorName.Focus()
                    txt_OperatorName.SelectAll()
                Else
                    grp_Operator.Enabled = False
                    _currentCT = Nothing
                    ClearUIfields()
                End If
            Else
                grp_Operator.Enabled = False
                _currentCT = Nothing
                ClearUIfields()
            End If

            ' Records the new position so the next change can write edits back to the right item.
            _PreviousIndex = lst_OperatorList.SelectedIndex
        End If
    End Sub

    Private Sub tb_ToolBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tb_ToolBar.ButtonClick
        ' Saves pending panel edits before any toolbar action changes the list.
        UpdateEntryData(False)

        If e.Button.Equals(btn_NewOperator) Then 'New
            ' New types are global only when the Global filter alone is on, which keeps the new
            ' entry visible under the current filter.
            Dim NewCompType As New cComparisonType(btn_Global.Pushed AndAlso Not btn_Schema.Pushed, "New Comparison", _schema.ComparisonTypes)
            _schema.ComparisonTypes.Add(NewCompType)
            lst_OperatorList.Items.Add(New CommonUI.ListBoxMember(NewCompType, NewCompType.ComparisonTypeName))
            ' Selecting the new item raises SelectedIndexChanged, which loads it into the panel.
            lst_OperatorList.SelectedIndex = lst_OperatorList.Items.Count - 1
            txt_OperatorName.Focus()
            txt_OperatorName.SelectAll()
        ElseIf e.Button.Equals(btn_DeleteOperator) Then 'Delete
            If lst_OperatorList.SelectedIndex >= 0 Then
                _schema.ComparisonTypes.Remove(CType(CType(lst_OperatorList.SelectedItem, CommonUI.ListBoxMember).ValueMember, cComparisonType))
                ' Cleared first so the list change does not write panel values into the removed
                ' object.
                _currentCT = Nothing
                lst_OperatorList.Items.RemoveAt(lst_OperatorList.SelectedIndex)
                LoadListBox()
            End If
        ElseIf e.Button.Equals(btn_CopyOperator) Then 'Copy
            Try
                ' Copies through the XML round trip, so the copy is a separate object added at the
                ' end of the collection. With no selection SelectedItem is Nothing, and the
                ' resulting exception lands in the Catch below.
                Dim XMLstring As String = CType(CType(lst_OperatorList.SelectedItem, CommonUI.ListBoxMember).ValueMember, cComparisonType).ToXML
                _schema.ComparisonTypes.Add(XMLstring)
                _schema.ComparisonTypes.Item(_schema.ComparisonTypes.Count - 1).ComparisonTypeName = "Copy of " & _schema.ComparisonTypes.Item(_schema.ComparisonTypes.Count - 1).ComparisonTypeName
                _schema.ComparisonTypes.Item(_schema.ComparisonTypes.Count - 1).DisplayName = "Copy of " & _schema.ComparisonTypes.Item(_schema.ComparisonTypes.Count - 1).DisplayName
                lst_OperatorList.Items.Add(New CommonUI.ListBoxMember(_schema.ComparisonTypes.Item(_schema.ComparisonTypes.Count - 1), _schema.ComparisonTypes.Item(_schema.ComparisonTypes.Count - 1).ComparisonTypeName))
                txt_OperatorName.Focus()
                txt_OperatorName.SelectAll()
            Catch ex As Exception
                MsgBox("Sorry, could not copy the Comparison Operator.", MsgBoxStyle.Exclamation)
            End Try
        ElseIf e.Button.Equals(btn_Schema) Or e.Button.Equals(btn_Global) Then
            ' Changing a filter button rebuilds the list from scratch.
            LoadListBox()

        ElseIf e.Button.Equals(btn_Save) Then
            SaveChanges()

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the collection under the current filters and leaves nothing selected,
    ''' with the panel cleared and disabled.
    ''' </summary>
    Private Sub LoadListBox()
        Dim cct As cComparisonType

        _currentCT = Nothing
        lst_OperatorList.Items.Clear()
        ClearUIfields()
        _PreviousIndex = -1


        If Not btn_Schema.Pushed AndAlso Not btn_Global.Pushed Then
            ' Tells the user that an empty list is caused by both filters being off.
            lbl_NoneSelected.Visible = True
        Else
            lbl_NoneSelected.Visible = False
        End If

        If _schema.ComparisonTypes.Count > 0 Then
            For Each cct In _schema.ComparisonTypes
                ' For example, with only Global pushed, schema-level types are skipped.
                If (btn_Global.Pushed And cct.IsGlobal) OrElse (btn_Schema.Pushed And Not cct.IsGlobal) Then _
                    lst_OperatorList.Items.Add(New CommonUI.ListBoxMember(cct, cct.ComparisonTypeName))
            Next
        End If

        grp_Operator.Enabled = False
        lst_OperatorList.SelectedIndex = -1

        SetGlobalCheckedDefault()
    End Sub

    ''' <summary>
    ''' With both filters on, the user chooses. With only Global on, new entries must be global.
    ''' Otherwise they are schema-level.
    ''' </summary>
    Private Sub SetGlobalCheckedDefault()
        If btn_Global.Pushed AndAlso btn_Schema.Pushed Then
            ckb_Global.Enabled = True
        ElseIf btn_Global.Pushed Then
            ckb_Global.Enabled = False
            ckb_Global.Checked = True
        Else
            ckb_Global.Enabled = False
            ckb_Global.Checked = False
        End If
    End Sub

#End Region

    Private Sub fComparisonType_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Saves pending panel edits before deciding whether to save.
        UpdateEntryData(False)
        If Me.DialogResult = DialogResult.Ignore Then
            ' Cancel is the default button and keeps the form open.
            Select Case MessageBox.Show("Do you want to save your changes ?", "Save Changes", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
                Case Windows.Forms.DialogResult.Yes
                    SaveChanges()
                Case Windows.Forms.DialogResult.Cancel
                    e.Cancel = True
            End Select
        End If
    End Sub

#Region "Schema Save Function"

    Private Sub SaveChanges()
        ' Writes only when global changes are allowed and the collection reports pending changes.
        If cSchema.GlobalSettingsChangesAllowed AndAlso _schema.ComparisonTypes.NeedsSave(True) Then
            Try
                Try
                    lbl_Saving.Visible = True
                    lbl_Saving.BringToFront()
                    btn_Cancel.Enabled = False
                    btn_OK.Enabled = False
                    ' Lets the Saving label paint before the blocking save call.
                    Application.DoEvents()

                    _schema.SaveGlobalSettings()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error Saving Global Settings", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Finally
                lbl_Saving.Visible = False
                btn_Cancel.Enabled = True
                btn_OK.Enabled = True
                Application.DoEvents()
            End Try
        End If
    End Sub

#End Region

    Private Sub txt_OperatorName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_OperatorName.TextChanged
        ' Reacts only to the user's typing, not to SetUIfields, because the box must have focus.
        If txt_OperatorName.Focused AndAlso _CopyName Then
            txt_DisplayName.Text = txt_OperatorName.Text
            ' Updates the caption in place so the list follows the name while typing.
            CType(lst_OperatorList.SelectedItem, CommonUI.ListBoxMember).DisplayMember = txt_OperatorName.Text
        End If
    End Sub

    Private Sub txt_OperatorName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_OperatorName.LostFocus
        UpdateEntryData(False)
    End Sub

    Private Sub txt_DisplayName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_DisplayName.TextChanged
        ' Once the user edits the display name, it no longer follows the operator name.
        If txt_DisplayName.Focused AndAlso _CopyName Then
            _CopyName = False
        End If
    End Sub

    ''' <summary>
    ''' Keeps All Types (index 0) consistent with categories 1 to 5. ItemCheck fires before the
    ''' change applies, so the clicked item's new state comes from e.NewValue.
    ''' </summary>
    Private Sub clb_AppliesTo_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles clb_AppliesTo.ItemCheck
        Dim c As Integer
        Dim allIndicaesDontMatch As Boolean

        If clb_AppliesTo.Tag Is Nothing Then
            ' Set during the cascade so the SetItemChecked calls below do not re-enter this logic.
            clb_AppliesTo.Tag = 1

            ' Toggling All Types sets every category to the same state.
            If e.Index = 0 Then
                'Force all to match...
                For c = 1 To 5
                    clb_AppliesTo.SetItemChecked(c, e.NewValue = CheckState.Checked)
                Next
            Else
                'Check to see if all non-base items match. 
                '(cache as allIndicatesDontMatch)
                '
                For c = 1 To 5
                    ' The clicked item is skipped because its stored state is still the old one.
                    If c <> e.Index Then
                        If clb_AppliesTo.GetItemChecked(c) <> (e.NewValue = CheckState.Checked) Then
                            allIndicaesDontMatch = True
                            Exit For
                        End If
                    End If
                Next

                '...and if now they match, set the base item according to the overall
                '   results of all other items.
                '
                If allIndicaesDontMatch Then
                    ' Example: items 1 to 4 are checked and the user checks 5, so all match and
                    ' All Types becomes checked. Unchecking any item clears All Types.
                    clb_AppliesTo.SetItemChecked(0, False)
                Else
                    clb_AppliesTo.SetItemChecked(0, e.NewValue = CheckState.Checked)
                End If
            End If

            clb_AppliesTo.Tag = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Copies the panel into _currentCT, then replaces its list item so the list shows the possibly
    ''' renamed caption.
    ''' </summary>
    Private Sub UpdateEntryData(ByVal LeavingEntry As Boolean)
        If Not _currentCT Is Nothing Then
            GetUIfields(_currentCT)
            If _PreviousIndex >= 0 Then
                ' Suppresses SelectedIndexChanged while the item is removed, reinserted and
                ' reselected.
                lst_OperatorList.Tag = _PreviousIndex
                lst_OperatorList.BeginUpdate()
                lst_OperatorList.Items.RemoveAt(_PreviousIndex)
                lst_OperatorList.Items.Insert(_PreviousIndex, New CommonUI.ListBoxMember(_currentCT, _currentCT.ComparisonTypeName))
                If Not LeavingEntry Then lst_OperatorList.SelectedIndex = _PreviousIndex
                lst_OperatorList.EndUpdate()
                lst_OperatorList.Tag = Nothing
            End If
        End If
    End Sub

    Private Sub clb_AppliesTo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles clb_AppliesTo.LostFocus
        ' Clears the highlight so no category stays selected after leaving the list.
        clb_AppliesTo.SelectedIndex = -1
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' Set before hiding so the Closing handler does not ask about saving again.
        Me.DialogResult = DialogResult.OK
        SaveChanges()
        Me.Hide()
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub
End Class
