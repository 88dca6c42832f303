' Lets the user pick how a field's value is edited and set that editor's validation, mask,
' list-source and custom-control properties on a cValueEditorData. The caller assigns Value, which
' records the editor type, checks the matching radio button and then calls GetProperties to fill
' every tab from the stored property elements. Checking a radio button rebuilds the visible
' property tab pages through SetupEditorPanels and SetPropertyTabStates. Both read _editorType and
' _editorData, so those fields must be set before any radio is checked. OK runs SaveProperties,
' which writes each control back into _editorData, and then hides the form so the caller can read
' Value.
#Region "Imports statements"
Imports Dalteno.SQLDesigner.WinUI.CommonUI
Imports Dalteno.SQLDesigner.Engine.Schema
Imports Dalteno.SQLDesigner.Engine.Common

#End Region 'Imports statements

''' <summary>
''' Modal editor for one cValueEditorData; the edited object is handed in and read back through the
''' Value property.
''' </summary>
Public Class fValueEditorSelect

    ''' <summary>
    ''' Object that GetProperties reads from and SaveProperties writes to; Value returns it.
    ''' </summary>
    Private _editorData As cValueEditorData
    ''' <summary>
    ''' Holds the object assigned through Value; the setter makes _editorData the same value.
    ''' </summary>
    Private _realEditorData As cValueEditorData
    ''' <summary>
    ''' Editor currently chosen on the form; SetupEditorAttributes and SetupEditorPanels set it,
    ''' SetPropertyTabStates reads it, and SaveProperties stores it as ValueEditorType.
    ''' </summary>
    Private _editorType As ValueEditorTypes
    ''' <summary>
    ''' Value data type of the field as it stood when GetProperties finished, recorded before any
    ''' later list-source edits.
    ''' </summary>
    Private _origValueDataType As ValueDataTypes

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        rad_Editor_Auto.Tag = ValueEditorTypes.AutoSelect
        ' Each editor radio carries its enum value in Tag, so the shared
        ' EditorSelect_CheckedChanged handler can cast the Tag back to a ValueEditorTypes value
        ' instead of testing which control raised the event.
        rad_Editor_PlainText.Tag = ValueEditorTypes.PlainText
        rad_Editor_Date.Tag = ValueEditorTypes.DateEdit
        rad_Editor_Time.Tag = ValueEditorTypes.TimeEdit
        rad_Editor_DateTime.Tag = ValueEditorTypes.DateTimeEdit
        rad_Editor_Combo.Tag = ValueEditorTypes.ComboEdit
        rad_Editor_Custom.Tag = ValueEditorTypes.CustomEdit

    End Sub

    Public Overrides Property Value() As Object
        Get
            Return _editorData
        End Get
        Set(ByVal Value As Object)
            ' CType throws if the assigned object is not a cValueEditorData, so nothing below runs
            ' and the form stays unfilled.
            _realEditorData = CType(Value, cValueEditorData)
            _editorData = _realEditorData
            _editorType = _editorData.ValueEditorType
            ' Runs after _editorData is set, because checking a radio fires
            ' EditorSelect_CheckedChanged, and that path reads _editorData.Field when it builds
            ' the tab pages.
            SetupEditorAttributes(_editorType)
            ' Fills the tabs only after the editor type is applied, so GetProperties writes the
            ' same _editorType back into the data.
            GetProperties()
        End Set
    End Property

    ''' <summary>
    ''' Checks the appropriate Editor radio button for the given editor enum
    ''' value.
    ''' </summary>
    ''' <param name="SelectedEditor">The selected editor to adjust</param>
    ''' <remarks></remarks>
    Private Sub SetupEditorAttributes(ByVal SelectedEditor As ValueEditorTypes)
        ' Set before the radio is checked; the CheckedChanged handler that this triggers then sets
        ' it again through SetupEditorPanels. A value that matches no Case leaves every radio as
        ' it was.
        _editorType = SelectedEditor
        Select Case SelectedEditor
            Case ValueEditorTypes.AutoSelect
                rad_Editor_Auto.Checked = True
            Case ValueEditorTypes.PlainText
                rad_Editor_PlainText.Checked = True
            Case ValueEditorTypes.DateEdit
                rad_Editor_Date.Checked = True
            Case ValueEditorTypes.TimeEdit
                rad_Editor_Time.Checked = True
            Case ValueEditorTypes.DateTimeEdit
                rad_Editor_DateTime.Checked = True
            Case ValueEditorTypes.ComboEdit
                rad_Editor_Combo.Checked = True
            Case ValueEditorTypes.CustomEdit
                rad_Editor_Custom.Checked = True
        End Select
    End Sub

#Region "Tab State Adjust - All tabs"
    ''' <summary>
    ''' Sets the various states for the List properties tab
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetListTabStates()
        ' The combo editor always shows a predefined source. Every other editor shows predefined
        ' unless the field's value data is UserSupplied.
        If rad_Editor_Combo.Checked Then
            rad_SourcePredefined.Checked = True
        Else
            rad_SourcePredefined.Checked = _editorData.Field.ValueData.ValueDataType <> ValueDataTypes.UserSupplied
        End If
        ' The two source radios are kept opposite, so exactly one of them is checked.
        rad_SourceUserdefined.Checked = Not rad_SourcePredefined.Checked
        If rad_SourcePredefined.Checked Then
            ' Uses the enum's integer value as an index into the array that GetEnumNames returns,
            ' to show the name of the current data type.
            txt_DataSourceInfo.Text = GetEnumNames(GetType(ValueDataTypes))(CType(_editorData.Field.ValueData.ValueDataType, Integer))
            lbl_DataSourceInfo.Visible = True
            txt_DataSourceInfo.Visible = True
        Else
            lbl_DataSourceInfo.Visible = False
            txt_DataSourceInfo.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Sets the visibility of the property tab pages based on the requirements
    ''' of the selected editor.
    ''' </summary>
    ''' <param name="FieldProp">Field Properties tab</param>
    ''' <param name="MaskProp">Mask tab</param>
    ''' <param name="ValProp">Validation tab</param>
    ''' <param name="ListProp">List property tab</param>
    ''' <remarks></remarks>
    Private Sub SetPropertyTabStates(ByVal FieldProp As Boolean, ByVal MaskProp As Boolean, ByVal ValProp As Boolean, ByVal ListProp As Boolean)
        ' Short overload for the built-in editors; it passes False, so the custom control name
        ' pickers are hidden.
        SetPropertyTabStates(FieldProp, MaskProp, ValProp, ListProp, False)
    End Sub

    ''' <summary>
    ''' Sets the visibility of the property tab pages based on the requirements
    ''' of the selected editor.
    ''' </summary>
    ''' <param name="FieldProp">Field Properties tab</param>
    ''' <param name="MaskProp">Mask tab</param>
    ''' <param name="ValProp">Validation tab</param>
    ''' <param name="ListProp">List property tab</param>
    ''' <param name="CustomControl">True if the Custom control name properties should be enabled. Default is false.</param>
    ''' <remarks></remarks>
    Private Sub SetPropertyTabStates(ByVal FieldProp As Boolean, ByVal MaskProp As Boolean, ByVal ValProp As Boolean, ByVal ListProp As Boolean, ByVal CustomControl As Boolean)
        tab_Properties.SuspendLayout()
        ' Clearing first means every call rebuilds the page set from scratch, always in the order
        ' Field, Mask, Validation, List.
        tab_Properties.TabPages.Clear()
        If FieldProp Then
            If Not tab_Properties.Contains(tp_FieldProperties) Then
                tab_Properties.TabPages.Add(tp_FieldProperties)
            End If
        End If
        If MaskProp Then
            If Not tab_Properties.Contains(tp_Mask) Then
                tab_Properties.TabPages.Add(tp_Mask)
            End If
        End If
        If ValProp Then
            If Not tab_Properties.Contains(tp_Validation) Then
                tab_Properties.TabPages.Add(tp_Validation)
            End If
        End If
        If ListProp Then
            If Not tab_Properties.Contains(tp_List) Then
                tab_Properties.TabPages.Add(tp_List)
                ' The list page's source radios and info box are refreshed every time the page is
                ' added, so they match the field's current value data type.
                SetListTabStates()
            End If
        End If
        ' Hides the whole tab control when no page was requested. SetupEditorPanels may still add
        ' the Boolean values page after this call.
        tab_Properties.Visible = FieldProp Or MaskProp Or ValProp Or ListProp
        lbl_fieldProp_SingleControlName.Visible = CustomControl
        cbo_FP_SingleControlName.Visible = CustomControl
        lbl_fieldProp_ListControlName.Visible = CustomControl
        cbo_FP_ListControlName.Visible = CustomControl

        ' Relies on _editorType having been set by the caller before this method runs. The
        ' character-count, case and regex checks appear only for PlainText, CustomEdit and
        ' ComboEdit. The date and time editors keep only the greater-than and less-than range
        ' checks.
        Dim val As Boolean = ((_editorType = ValueEditorTypes.PlainText) OrElse (_editorType = ValueEditorTypes.CustomEdit)) OrElse _
                             (_editorType = ValueEditorTypes.ComboEdit)
        ckb_Val_MaxChars.Visible = val
        ckb_Val_MinChars.Visible = val
        ckb_Val_ConvertTo.Visible = val
        ckb_Val_Regex.Visible = val
        txt_Val_MaxCharsValue.Visible = val
        txt_Val_MinCharsValue.Visible = val
        rad_Val_LowerCase.Visible = val
        rad_Val_UpperCase.Visible = val
        cbo_Val_Regex.Visible = val
        btn_RegexEditor.Visible = val
        tab_Properties.ResumeLayout()
    End Sub
#End Region

    ''' <summary>
    ''' Based on the selected editor type, the appropriate panels are set 
    ''' visible, the property tabs are set visible or invisible as required.
    ''' </summary>
    ''' <param name="editorType"></param>
    ''' <remarks></remarks>
    Private Sub SetupEditorPanels(ByVal editorType As ValueEditorTypes)
        ' Each case stores the chosen type in _editorType before calling SetPropertyTabStates,
        ' because that method reads the field to decide which validation controls to show.
        Select Case editorType
            Case ValueEditorTypes.AutoSelect
                _editorType = ValueEditorTypes.AutoSelect
                SetPropertyTabStates(False, False, False, True)
                ' Appended after SetPropertyTabStates has rebuilt the pages, so the Boolean
                ' display page comes last. It is added for any field type.
                tab_Properties.TabPages.Add(tp_BooleanValues)
            Case ValueEditorTypes.PlainText
                _editorType = ValueEditorTypes.PlainText
                SetPropertyTabStates(False, True, True, True)
            Case ValueEditorTypes.DateEdit
                _editorType = ValueEditorTypes.DateEdit
                SetPropertyTabStates(False, False, True, True)
            Case ValueEditorTypes.TimeEdit
                _editorType = ValueEditorTypes.TimeEdit
                SetPropertyTabStates(False, False, True, True)
            Case ValueEditorTypes.DateTimeEdit
                _editorType = ValueEditorTypes.DateTimeEdit
                SetPropertyTabStates(False, False, True, True)
            Case ValueEditorTypes.ComboEdit
                _editorType = ValueEditorTypes.ComboEdit
                ' Switching to the combo editor turns a UserSupplied source into StaticOptionList
                ' directly on the field's ValueData. This happens before the list page is built,
                ' so the page shows the predefined source. Cancel in this form does not undo it.
                If _editorData.Field.ValueData.ValueDataType = ValueDataTypes.UserSupplied Then
                    _editorData.Field.ValueData.ValueDataType = ValueDataTypes.StaticOptionList
                End If
                SetPropertyTabStates(False, False, False, True)
            Case ValueEditorTypes.CustomEdit
                _editorType = ValueEditorTypes.CustomEdit
                ' The custom editor is the only one that shows the Field Properties page and the
                ' custom control name pickers.
                SetPropertyTabStates(True, True, True, True, True)
        End Select
    End Sub

    ' *********************************************************************************************
    ' START: "Editor Type" tab functions
    ' *********************************************************************************************
    ''' <summary>
    ''' Handles selection of a new Editor type, controls the state of the
    ''' editor type radio buttons.
    ''' </summary>
    ''' <param name="sender">The radio button object</param>
    ''' <param name="e">System.EventArgs containing adta for the event</param>
    ''' <remarks></remarks>
    Private Sub EditorSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles rad_Editor_Custom.CheckedChanged, rad_Editor_PlainText.CheckedChanged, _
                    rad_Editor_Auto.CheckedChanged, rad_Editor_Combo.CheckedChanged, _
                    rad_Editor_Date.CheckedChanged, rad_Editor_DateTime.CheckedChanged, _
                    rad_Editor_Time.CheckedChanged
        ' CheckedChanged fires both for the radio being unchecked and for the one being checked.
        ' Acting only on the checked one means the panels are rebuilt once per selection.
        If CType(sender, RadioButton).Checked Then
            SetupEditorPanels(CType(CType(sender, RadioButton).Tag, ValueEditorTypes))
        End If
    End Sub

    ' *********************************************************************************************
    ' END: "Editor Type" tab functions
    ' *********************************************************************************************

    ' *********************************************************************************************
    ' START: OK/Cancel button functions
    ' *********************************************************************************************
    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        ' SaveProperties is skipped, so the tab contents are not written back. Changes already
        ' made directly to the field's ValueData stay in place.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Try
            ' If SaveProperties throws, the message is shown and the dialog stays open. Elements
            ' written before the failure keep their new values. For example, a MinChars text of
            ' "abc" becomes "0abc" and CInt throws.
            SaveProperties()
        Catch excp As Exception
            MsgBox("There was an error saving properties for this field.  The content of one of the elements was invalid.", vbInformation)
            Exit Sub
        End Try
        Me.DialogResult = DialogResult.OK
        ' Hidden rather than closed, so the caller can still read Value after ShowDialog returns.
        Me.Hide()
    End Sub

    ' *********************************************************************************************
    ' END: OK/Cancel button functions
    ' *********************************************************************************************
    'Saves current form content to the editordata.
    Public Sub SaveProperties()
        ' Every validation element is stored as text. An empty string means the option is off, and
        ' GetProperties reads an empty string back as an unchecked box.
        If ckb_Val_OnlyGT.Checked Then
            _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "GTValue").PropValue = Trim(txt_Val_GTValue.Text)
        Else
            _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "GTValue").PropValue = String.Empty
        End If
        If ckb_Val_OnlyLT.Checked Then
            _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "LTValue").PropValue = Trim(txt_Val_LTValue.Text)
        Else
            _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "LTValue").PropValue = String.Empty
        End If
        If ckb_Val_MinChars.Checked Then
            ' Prefixing "0" lets an empty box convert to 0. For example, "" becomes "0" and then
            ' 0, and "12" becomes "012" and then the stored text "12". Non-digit text or a value
            ' beyond Integer range makes CInt throw, which btn_OK_Click catches.
            _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "MinChars").PropValue = CStr(CInt("0" & txt_Val_MinCharsValue.Text))
        Else
            _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "MinChars").PropValue = String.Empty
        End If
        If ckb_Val_MaxChars.Checked Then
            _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "MaxChars").PropValue = CStr(CInt("0" & txt_Val_MaxCharsValue.Text))
        Else
            _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "MaxChars").PropValue = String.Empty
        End If
        If ckb_Val_ConvertTo.Checked Then
            ' Any state other than Upper checked is saved as "Lower".
            If rad_Val_UpperCase.Checked Then
                _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "Case").PropValue = "Upper"
            Else
                _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "Case").PropValue = "Lower"
            End If
        Else
            _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "Case").PropValue = String.Empty
        End If
        If ckb_Val_Regex.Checked Then
            ' A SelectedIndex below zero means the user typed a pattern instead of picking one, so
            ' the typed text is stored. Otherwise the stored text is the selected item's pattern
            ' Value, not its display text.
            If cbo_Val_Regex.SelectedIndex < 0 Then
                _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "Regex").PropValue = Trim(cbo_Val_Regex.Text)
            Else
                _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "Regex").PropValue = CType(cbo_Val_Regex.SelectedItem, StringTriplet).Value
            End If
        Else
            _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "Regex").PropValue = String.Empty
        End If

        'Retrieve the mask attribute
        _editorData.PropElement(cValueEditorData.PropElementType.MaskProp, "").PropValue = Trim(txt_MaskMask.Text)

        'Retrieve the current field properties
        _editorData.PropElement(cValueEditorData.PropElementType.FieldProp, "Props").PropValue = Trim(txt_FieldProperties.Text)
        ' The custom control names are saved even when their pickers are hidden for the current
        ' editor.
        _editorData.PropElement(cValueEditorData.PropElementType.FieldProp, "ListControl").PropValue = Trim(cbo_FP_ListControlName.Text)
        _editorData.PropElement(cValueEditorData.PropElementType.FieldProp, "SingleControl").PropValue = Trim(cbo_FP_SingleControlName.Text)

        If (_editorData.Field.FieldDataType = fieldDataTypes.BooleanType AndAlso _
            _editorType = ValueEditorTypes.AutoSelect) Then
            'If the field is boolean AND the editor type selected is "Auto Select", add the 
            ' boolean true/false values
            If txt_TrueDisp.Text = "True" Then txt_TrueDisp.Text = String.Empty
            ' Text left at the default "True" or "False" is stored as empty, and GetProperties
            ' shows the default again when the stored value is empty. For example, leaving "True"
            ' unchanged saves "", and the next load shows "True".
            If txt_FalseDisp.Text = "False" Then txt_FalseDisp.Text = String.Empty
            _editorData.PropElement(cValueEditorData.PropElementType.FieldProp, "TrueDisp").PropValue = txt_TrueDisp.Text
            _editorData.PropElement(cValueEditorData.PropElementType.FieldProp, "FalseDisp").PropValue = txt_FalseDisp.Text
        Else
            'clear properties if the field is not Boolean AND editor not autoselect
            _editorData.PropElement(cValueEditorData.PropElementType.FieldProp, "TrueDisp").PropValue = ""
            ' Any other combination clears the Boolean display text, so stale values do not remain
            ' after a change of editor or field type.
            _editorData.PropElement(cValueEditorData.PropElementType.FieldProp, "FalseDisp").PropValue = ""
        End If

        'Set the editor type
        _editorData.ValueEditorType = _editorType
        'Done.
    End Sub

#Region "Tab Load Properties - All tabs"
    ' *********************************************************************************************
    ' START: Field Properties tab functions
    ' *********************************************************************************************

    ''' <summary>
    ''' Sets the form properties based on the properties contained in the
    ''' referenced cValueEditorData object.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetProperties()
        'Load validation
        txt_Val_GTValue.Text = _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "GTValue").PropValue
        ' Setting Checked also fires ckb_Val_OnlyGT_CheckedChanged, which enables or disables the
        ' matching input to match. The same applies to each checkbox below.
        ckb_Val_OnlyGT.Checked = txt_Val_GTValue.Text.Length > 0

        txt_Val_LTValue.Text = _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "LTValue").PropValue
        ckb_Val_OnlyLT.Checked = txt_Val_LTValue.Text.Length > 0

        txt_Val_MinCharsValue.Text = _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "MinChars").PropValue
        ckb_Val_MinChars.Checked = txt_Val_MinCharsValue.Text.Length > 0

        txt_Val_MaxCharsValue.Text = _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "MaxChars").PropValue
        ckb_Val_MaxChars.Checked = txt_Val_MaxCharsValue.Text.Length > 0

        txt_Val_MaxCharsValue.Text = _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "MaxChars").PropValue
        ckb_Val_MaxChars.Checked = txt_Val_MaxCharsValue.Text.Length > 0

        Dim upperLower As String = _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "Case").PropValue
        ' Any non-empty value turns the case conversion on. Only "upper", in any letter case,
        ' selects upper case; every other value selects lower.
        If Len(upperLower) > 0 Then
            ckb_Val_ConvertTo.Checked = True
            If LCase(upperLower) = "upper" Then
                rad_Val_UpperCase.Checked = True
            Else
                rad_Val_LowerCase.Checked = True
            End If
        Else
            ckb_Val_ConvertTo.Checked = False
        End If
        'Check for RegEx dothings
        If Not (_editorData.Field.Table.Schema.GlobalSettingsLoaded()) Then
            ' Me.Close is called, but this method continues and loads the remaining tabs.
            MsgBox("Unable to load Global Settings. Some advanced functionality may not be available.", MsgBoxStyle.Exclamation)
            Me.Close()
        Else
            LoadRegexCombo()
        End If

        ' The stored pattern is set as text first. The loop below then selects the list entry
        ' whose Value equals it. If none matches, SelectedIndex stays -1, and SaveProperties
        ' stores the typed text again.
        cbo_Val_Regex.Text = _editorData.PropElement(cValueEditorData.PropElementType.ValidationProp, "Regex").PropValue
        ckb_Val_Regex.Checked = cbo_Val_Regex.Text.Length > 0

        Dim i As Integer
        ' Index i in cSchema.RegEx matches the combo index because LoadRegexCombo adds the items
        ' in the same order.
        For i = 0 To cSchema.RegEx.Count - 1 Step 1
            If cSchema.RegEx(i).Value = cbo_Val_Regex.Text Then
                cbo_Val_Regex.SelectedIndex = i
                Exit For
            End If
        Next

        'Load Mask information
        txt_MaskMask.Text = _editorData.PropElement(cValueEditorData.PropElementType.MaskProp, "").PropValue

        'Load Field proerties
        txt_FieldProperties.Text = _editorData.PropElement(cValueEditorData.PropElementType.FieldProp, "Props").PropValue

        If (cSchema.AvailableListEditors Is Nothing OrElse _
            cSchema.AvailableListEditors.Length = 0) Then
            ' With no editors offered, the combo becomes a plain text box, so a name can still be
            ' typed.
            cbo_FP_ListControlName.DropDownStyle = ComboBoxStyle.Simple
        Else

            ' A leading empty entry lets the user clear the selection. Items are appended without
            ' clearing, so each call to GetProperties adds them again.
            cbo_FP_ListControlName.Items.Add("")
            cbo_FP_ListControlName.Items.AddRange(cSchema.AvailableListEditors)
        End If
        If (cSchema.AvailableSingleEditors Is Nothing OrElse _
            cSchema.AvailableSingleEditors.Length = 0) Then
            cbo_FP_SingleControlName.DropDownStyle = ComboBoxStyle.Simple
        Else

            cbo_FP_SingleControlName.Items.Add("")
            cbo_FP_SingleControlName.Items.AddRange(cSchema.AvailableSingleEditors)
        End If

        ' Set after the item lists are filled, so a stored name that matches an item shows as that
        ' item.
        cbo_FP_ListControlName.Text = _editorData.PropElement(cValueEditorData.PropElementType.FieldProp, "ListControl").PropValue
        cbo_FP_SingleControlName.Text = _editorData.PropElement(cValueEditorData.PropElementType.FieldProp, "SingleControl").PropValue
        ' An empty stored Boolean display value shows the default "True" or "False", mirroring
        ' what SaveProperties stores as empty.
        If (_editorData.Field.FieldDataType = fieldDataTypes.BooleanType) Then
            'Inject the boolean true/false values
            If _editorData.PropElement(cValueEditorData.PropElementType.FieldProp, "TrueDisp").PropValue = String.Empty Then
                txt_TrueDisp.Text = "True"
            Else
                txt_TrueDisp.Text = _editorData.PropElement(cValueEditorData.PropElementType.FieldProp, "TrueDisp").PropValue
            End If
            If _editorData.PropElement(cValueEditorData.PropElementType.FieldProp, "FalseDisp").PropValue = String.Empty Then
                txt_FalseDisp.Text = "False"
            Else
                txt_FalseDisp.Text = _editorData.PropElement(cValueEditorData.PropElementType.FieldProp, "FalseDisp").PropValue
            End If
        End If
        ' Writes back the type that the Value setter took from this same data, so the stored
        ' editor type is unchanged by loading.
        _editorData.ValueEditorType = _editorType
        _origValueDataType = _editorData.Field.ValueData.ValueDataType
        'Done.
    End Sub
#End Region

#Region "Mask Property Tab Functions"
    ' *********************************************************************************************
    ' START: Mask Properties tab functions
    ' *********************************************************************************************
    Private Sub rad_MaskGroupChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rad_MaskNumbers.CheckedChanged, _
        rad_MaskPhone.CheckedChanged, rad_MaskAddress.CheckedChanged, rad_MaskMisc.CheckedChanged
        ' The list is cleared on every group change and refilled with that group's presets, and
        ' the first entry is selected.
        cbo_Mask.Items.Clear()
        Dim val As String = CType(sender, RadioButton).Name
        Select Case val
            Case "rad_MaskAddress"
                cbo_Mask.Items.Add(New ListBoxMember("#####-####", "USA Zip Code"))
                cbo_Mask.Items.Add(New ListBoxMember("####", "Australia Post Code"))
                cbo_Mask.SelectedIndex = 0
            Case "rad_MaskPhone"
                cbo_Mask.Items.Add(New ListBoxMember("+### (####) ########", "International Phone"))
                cbo_Mask.Items.Add(New ListBoxMember("(###) ###-####", "USA Domestic Phone"))
                cbo_Mask.Items.Add(New ListBoxMember("(####) ####-####", "Australia Domestic Phone"))
                cbo_Mask.SelectedIndex = 0
            Case "rad_MaskNumbers"
                cbo_Mask.Items.Add(New ListBoxMember("###-##-####", "USA Social Security Number"))
                cbo_Mask.Items.Add(New ListBoxMember("####-####-####-####", "Credit Card Number"))
                cbo_Mask.SelectedIndex = 0
            Case "rad_MaskMisc"
                ' This entry has an empty mask. Its display text only explains the mask symbols,
                ' so picking it clears the mask box.
                cbo_Mask.Items.Add(New ListBoxMember("", "#=Number, &=Letter, !=Either"))
                cbo_Mask.SelectedIndex = 0
        End Select
    End Sub

    Private Sub cbo_Mask_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        cbo_Mask.SelectedIndexChanged
        ' Only a selection the user makes in the focused combo copies the preset into the mask
        ' box. Selecting index 0 from code in rad_MaskGroupChanged leaves the loaded mask
        ' untouched.
        If cbo_Mask.Focused Then
            txt_MaskMask.Text = CStr(CType(cbo_Mask.SelectedItem, ListBoxMember).ValueMember)
        End If
    End Sub

    ' *********************************************************************************************
    ' END: Mask Properties tab functions
    ' *********************************************************************************************
#End Region

#Region "Validation Property Tab Functions"
    ' *********************************************************************************************
    ' START: Validation Properties tab functions
    ' *********************************************************************************************
    Private Sub ckb_Val_OnlyGT_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ckb_Val_MinChars.CheckedChanged, ckb_Val_OnlyGT.CheckedChanged, ckb_Val_MaxChars.CheckedChanged, _
            ckb_Val_OnlyLT.CheckedChanged, ckb_Val_ConvertTo.CheckedChanged, ckb_Val_Regex.CheckedChanged
        ' One handler serves all the validation checkboxes and dispatches on the control's Name.
        ' Renaming a checkbox in the designer stops its case from matching, with no error raised.
        Dim senderName As String = CType(sender, CheckBox).Name
        Select Case senderName
            Case "ckb_Val_OnlyGT"
                txt_Val_GTValue.Enabled = ckb_Val_OnlyGT.Checked
            Case "ckb_Val_OnlyLT"
                txt_Val_LTValue.Enabled = ckb_Val_OnlyLT.Checked
            Case "ckb_Val_MinChars"
                txt_Val_MinCharsValue.Enabled = ckb_Val_MinChars.Checked
            Case "ckb_Val_MaxChars"
                txt_Val_MaxCharsValue.Enabled = ckb_Val_MaxChars.Checked
            Case "ckb_Val_ConvertTo"
                rad_Val_UpperCase.Enabled = ckb_Val_ConvertTo.Checked
                rad_Val_LowerCase.Enabled = ckb_Val_ConvertTo.Checked
            Case "ckb_Val_Regex"
                cbo_Val_Regex.Enabled = ckb_Val_Regex.Checked
                btn_RegexEditor.Enabled = ckb_Val_Regex.Checked
        End Select
    End Sub
    ' *********************************************************************************************
    ' END: Validation Properties tab functions
    ' *********************************************************************************************

#End Region

#Region "Data Source Tab Functions"
    ' *********************************************************************************************
    ' START: Data Source tab functions
    ' *********************************************************************************************
    Private Sub btn_EditListSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btn_EditListSource.Click
        ' The data's editor type is set to the current selection only while the value data editor
        ' is open, then restored at the end, so the stored type changes only when SaveProperties
        ' runs.
        Dim restoreEditor As ValueEditorTypes = _editorData.ValueEditorType
        _editorData.ValueEditorType = _editorType

        Dim vde As New fValueDataEditor
        ' The value data editor works on the field's own ValueData. Whatever it changes stays on
        ' the field, whichever button closes it.
        vde.Value = _editorData.Field.ValueData
        vde.ShowDialog(Me)
        ' The list page is refreshed after the editor closes so it shows the possibly changed
        ' source type, and that page is brought to the front.
        SetListTabStates()
        tab_Properties.SelectedTab = tp_List
        _editorData.ValueEditorType = restoreEditor
    End Sub
    ' *********************************************************************************************
    ' END: Data Source tab functions
    ' *********************************************************************************************
#End Region


    Private Sub LoadRegexCombo()
        ' The combo is cleared and refilled only when patterns exist. With none, any earlier items
        ' are left in place.
        If cSchema.RegEx.Count > 0 Then
            cbo_Val_Regex.Items.Clear()
            Dim i As Integer
            For i = 0 To cSchema.RegEx.Count - 1 Step 1
                cbo_Val_Regex.Items.Add(cSchema.RegEx(i))
            Next
        End If
    End Sub

    Private Sub btn_RegexEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btn_RegexEditor.Click
        If cSchema.GlobalSettingsChangesAllowed Then
            ' The regex editor works against the field's schema. The combo is reloaded after it
            ' closes, so newly added patterns appear at once.
            Dim frg As New fRegexEditor(_editorData.Field.Table.Schema)
            frg.ShowDialog(Me)
            frg.Dispose()
            frg = Nothing
            LoadRegexCombo()
        Else
            MessageBox.Show("Sorry, you do not have permission to edit global settings", "Not Permitted", _
            MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End If
    End Sub

End Class
