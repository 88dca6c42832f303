<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fValueEditorSelect
    Inherits fEditorBase

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tp_Mask As System.Windows.Forms.TabPage
    Friend WithEvents tp_Validation As System.Windows.Forms.TabPage
    Friend WithEvents grp_EditorType As System.Windows.Forms.GroupBox
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents tp_FieldProperties As System.Windows.Forms.TabPage
    Friend WithEvents lbl_EntryMask As System.Windows.Forms.Label
    Friend WithEvents cbo_Mask As System.Windows.Forms.ComboBox
    Friend WithEvents rad_MaskNumbers As System.Windows.Forms.RadioButton
    Friend WithEvents rad_MaskPhone As System.Windows.Forms.RadioButton
    Friend WithEvents rad_MaskAddress As System.Windows.Forms.RadioButton
    Friend WithEvents rad_MaskMisc As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_Validation As System.Windows.Forms.Label
    Friend WithEvents rad_Val_LowerCase As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Val_UpperCase As System.Windows.Forms.RadioButton
    Friend WithEvents txt_Val_GTValue As System.Windows.Forms.TextBox
    Friend WithEvents ckb_Val_OnlyGT As System.Windows.Forms.CheckBox
    Friend WithEvents txt_Val_LTValue As System.Windows.Forms.TextBox
    Friend WithEvents ckb_Val_OnlyLT As System.Windows.Forms.CheckBox
    Friend WithEvents txt_Val_MaxCharsValue As System.Windows.Forms.TextBox
    Friend WithEvents ckb_Val_MaxChars As System.Windows.Forms.CheckBox
    Friend WithEvents txt_Val_MinCharsValue As System.Windows.Forms.TextBox
    Friend WithEvents ckb_Val_MinChars As System.Windows.Forms.CheckBox
    Friend WithEvents ckb_Val_ConvertTo As System.Windows.Forms.CheckBox
    Friend WithEvents cbo_Val_Regex As System.Windows.Forms.ComboBox
    Friend WithEvents ckb_Val_Regex As System.Windows.Forms.CheckBox

    Friend WithEvents txt_FieldProperties As System.Windows.Forms.TextBox
    Friend WithEvents lbl_FieldProp As System.Windows.Forms.Label
    Friend WithEvents lbl_FieldPropLabel As System.Windows.Forms.Label
    Friend WithEvents pnl_FieldProp_Standard As System.Windows.Forms.Panel
    Friend WithEvents pnl_Val_Standard As System.Windows.Forms.Panel
    Friend WithEvents tab_Properties As System.Windows.Forms.TabControl
    Friend WithEvents lbl_NoProperties As System.Windows.Forms.Label
    Friend WithEvents pnl_Properties As System.Windows.Forms.Panel
    Friend WithEvents txt_MaskMask As System.Windows.Forms.TextBox
    Friend WithEvents rad_Editor_Auto As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Editor_PlainText As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Editor_Date As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Editor_Time As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Editor_DateTime As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Editor_Combo As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Editor_Custom As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_fieldProp_SingleControlName As System.Windows.Forms.Label
    Friend WithEvents lbl_fieldProp_ListControlName As System.Windows.Forms.Label
    Friend WithEvents tp_List As System.Windows.Forms.TabPage
    Friend WithEvents lbl_ListDataInfo As System.Windows.Forms.Label
    Friend WithEvents rad_SourcePredefined As System.Windows.Forms.RadioButton
    Friend WithEvents rad_SourceUserdefined As System.Windows.Forms.RadioButton
    Friend WithEvents btn_EditListSource As System.Windows.Forms.Button
    Friend WithEvents lbl_DataSourceInfo As System.Windows.Forms.Label
    Friend WithEvents txt_DataSourceInfo As System.Windows.Forms.Label
    Friend WithEvents btn_RegexEditor As System.Windows.Forms.Button
    Friend WithEvents iml As System.Windows.Forms.ImageList
    Friend WithEvents cbo_FP_SingleControlName As System.Windows.Forms.ComboBox
    Friend WithEvents cbo_FP_ListControlName As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_ListData As System.Windows.Forms.Label
    Friend WithEvents tp_BooleanValues As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_TrueDisp As System.Windows.Forms.TextBox
    Friend WithEvents txt_FalseDisp As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ResourceManager As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fValueEditorSelect))
        Me.tab_Properties = New System.Windows.Forms.TabControl()
        Me.tp_FieldProperties = New System.Windows.Forms.TabPage()
        Me.pnl_FieldProp_Standard = New System.Windows.Forms.Panel()
        Me.cbo_FP_ListControlName = New System.Windows.Forms.ComboBox()
        Me.cbo_FP_SingleControlName = New System.Windows.Forms.ComboBox()
        Me.lbl_FieldProp = New System.Windows.Forms.Label()
        Me.txt_FieldProperties = New System.Windows.Forms.TextBox()
        Me.lbl_FieldPropLabel = New System.Windows.Forms.Label()
        Me.lbl_fieldProp_SingleControlName = New System.Windows.Forms.Label()
        Me.lbl_fieldProp_ListControlName = New System.Windows.Forms.Label()
        Me.tp_Mask = New System.Windows.Forms.TabPage()
        Me.txt_MaskMask = New System.Windows.Forms.TextBox()
        Me.rad_MaskNumbers = New System.Windows.Forms.RadioButton()
        Me.cbo_Mask = New System.Windows.Forms.ComboBox()
        Me.lbl_EntryMask = New System.Windows.Forms.Label()
        Me.rad_MaskPhone = New System.Windows.Forms.RadioButton()
        Me.rad_MaskAddress = New System.Windows.Forms.RadioButton()
        Me.rad_MaskMisc = New System.Windows.Forms.RadioButton()
        Me.tp_List = New System.Windows.Forms.TabPage()
        Me.lbl_ListData = New System.Windows.Forms.Label()
        Me.txt_DataSourceInfo = New System.Windows.Forms.Label()
        Me.btn_EditListSource = New System.Windows.Forms.Button()
        Me.rad_SourcePredefined = New System.Windows.Forms.RadioButton()
        Me.lbl_ListDataInfo = New System.Windows.Forms.Label()
        Me.rad_SourceUserdefined = New System.Windows.Forms.RadioButton()
        Me.lbl_DataSourceInfo = New System.Windows.Forms.Label()
        Me.tp_Validation = New System.Windows.Forms.TabPage()
        Me.pnl_Val_Standard = New System.Windows.Forms.Panel()
        Me.btn_RegexEditor = New System.Windows.Forms.Button()
        Me.iml = New System.Windows.Forms.ImageList(Me.components)
        Me.cbo_Val_Regex = New System.Windows.Forms.ComboBox()
        Me.ckb_Val_Regex = New System.Windows.Forms.CheckBox()
        Me.rad_Val_LowerCase = New System.Windows.Forms.RadioButton()
        Me.rad_Val_UpperCase = New System.Windows.Forms.RadioButton()
        Me.txt_Val_GTValue = New System.Windows.Forms.TextBox()
        Me.ckb_Val_OnlyGT = New System.Windows.Forms.CheckBox()
        Me.lbl_Validation = New System.Windows.Forms.Label()
        Me.txt_Val_LTValue = New System.Windows.Forms.TextBox()
        Me.ckb_Val_OnlyLT = New System.Windows.Forms.CheckBox()
        Me.txt_Val_MaxCharsValue = New System.Windows.Forms.TextBox()
        Me.ckb_Val_MaxChars = New System.Windows.Forms.CheckBox()
        Me.txt_Val_MinCharsValue = New System.Windows.Forms.TextBox()
        Me.ckb_Val_MinChars = New System.Windows.Forms.CheckBox()
        Me.ckb_Val_ConvertTo = New System.Windows.Forms.CheckBox()
        Me.tp_BooleanValues = New System.Windows.Forms.TabPage()
        Me.txt_FalseDisp = New System.Windows.Forms.TextBox()
        Me.txt_TrueDisp = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grp_EditorType = New System.Windows.Forms.GroupBox()
        Me.rad_Editor_Auto = New System.Windows.Forms.RadioButton()
        Me.rad_Editor_PlainText = New System.Windows.Forms.RadioButton()
        Me.rad_Editor_Date = New System.Windows.Forms.RadioButton()
        Me.rad_Editor_Time = New System.Windows.Forms.RadioButton()
        Me.rad_Editor_DateTime = New System.Windows.Forms.RadioButton()
        Me.rad_Editor_Combo = New System.Windows.Forms.RadioButton()
        Me.rad_Editor_Custom = New System.Windows.Forms.RadioButton()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.lbl_NoProperties = New System.Windows.Forms.Label()
        Me.pnl_Properties = New System.Windows.Forms.Panel()
        Me.tab_Properties.SuspendLayout()
        Me.tp_FieldProperties.SuspendLayout()
        Me.pnl_FieldProp_Standard.SuspendLayout()
        Me.tp_Mask.SuspendLayout()
        Me.tp_List.SuspendLayout()
        Me.tp_Validation.SuspendLayout()
        Me.pnl_Val_Standard.SuspendLayout()
        Me.tp_BooleanValues.SuspendLayout()
        Me.grp_EditorType.SuspendLayout()
        Me.pnl_Properties.SuspendLayout()
        Me.SuspendLayout()
        '
        'tab_Properties
        '
        Me.tab_Properties.Controls.Add(Me.tp_FieldProperties)
        Me.tab_Properties.Controls.Add(Me.tp_Mask)
        Me.tab_Properties.Controls.Add(Me.tp_List)
        Me.tab_Properties.Controls.Add(Me.tp_Validation)
        Me.tab_Properties.Controls.Add(Me.tp_BooleanValues)
        Me.tab_Properties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab_Properties.Location = New System.Drawing.Point(0, 0)
        Me.tab_Properties.Name = "tab_Properties"
        Me.tab_Properties.SelectedIndex = 0
        Me.tab_Properties.Size = New System.Drawing.Size(272, 210)
        Me.tab_Properties.TabIndex = 1
        '
        'tp_FieldProperties
        '
        Me.tp_FieldProperties.Controls.Add(Me.pnl_FieldProp_Standard)
        Me.tp_FieldProperties.DockPadding.All = 4
        Me.tp_FieldProperties.Location = New System.Drawing.Point(4, 22)
        Me.tp_FieldProperties.Name = "tp_FieldProperties"
        Me.tp_FieldProperties.Size = New System.Drawing.Size(264, 184)
        Me.tp_FieldProperties.TabIndex = 2
        Me.tp_FieldProperties.Text = "Field Properties"
        '
        'pnl_FieldProp_Standard
        '
        Me.pnl_FieldProp_Standard.Controls.Add(Me.cbo_FP_ListControlName)
        Me.pnl_FieldProp_Standard.Controls.Add(Me.cbo_FP_SingleControlName)
        Me.pnl_FieldProp_Standard.Controls.Add(Me.lbl_FieldProp)
        Me.pnl_FieldProp_Standard.Controls.Add(Me.txt_FieldProperties)
        Me.pnl_FieldProp_Standard.Controls.Add(Me.lbl_FieldPropLabel)
        Me.pnl_FieldProp_Standard.Controls.Add(Me.lbl_fieldProp_SingleControlName)
        Me.pnl_FieldProp_Standard.Controls.Add(Me.lbl_fieldProp_ListControlName)
        Me.pnl_FieldProp_Standard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_FieldProp_Standard.DockPadding.All = 4
        Me.pnl_FieldProp_Standard.Location = New System.Drawing.Point(4, 4)
        Me.pnl_FieldProp_Standard.Name = "pnl_FieldProp_Standard"
        Me.pnl_FieldProp_Standard.Size = New System.Drawing.Size(256, 176)
        Me.pnl_FieldProp_Standard.TabIndex = 3
        '
        'cbo_FP_ListControlName
        '
        Me.cbo_FP_ListControlName.Location = New System.Drawing.Point(4, 105)
        Me.cbo_FP_ListControlName.Name = "cbo_FP_ListControlName"
        Me.cbo_FP_ListControlName.Size = New System.Drawing.Size(244, 21)
        Me.cbo_FP_ListControlName.TabIndex = 4
        '
        'cbo_FP_SingleControlName
        '
        Me.cbo_FP_SingleControlName.Location = New System.Drawing.Point(4, 62)
        Me.cbo_FP_SingleControlName.Name = "cbo_FP_SingleControlName"
        Me.cbo_FP_SingleControlName.Size = New System.Drawing.Size(244, 21)
        Me.cbo_FP_SingleControlName.TabIndex = 3
        '
        'lbl_FieldProp
        '
        Me.lbl_FieldProp.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl_FieldProp.Location = New System.Drawing.Point(4, 4)
        Me.lbl_FieldProp.Name = "lbl_FieldProp"
        Me.lbl_FieldProp.Size = New System.Drawing.Size(248, 36)
        Me.lbl_FieldProp.TabIndex = 2
        Me.lbl_FieldProp.Text = "Enter any custom editor or special property information as required by the desire" & _
            "d editor."
        Me.lbl_FieldProp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txt_FieldProperties
        '
        Me.txt_FieldProperties.Location = New System.Drawing.Point(4, 148)
        Me.txt_FieldProperties.Name = "txt_FieldProperties"
        Me.txt_FieldProperties.Size = New System.Drawing.Size(244, 20)
        Me.txt_FieldProperties.TabIndex = 2
        Me.txt_FieldProperties.Text = ""
        '
        'lbl_FieldPropLabel
        '
        Me.lbl_FieldPropLabel.Location = New System.Drawing.Point(4, 132)
        Me.lbl_FieldPropLabel.Name = "lbl_FieldPropLabel"
        Me.lbl_FieldPropLabel.Size = New System.Drawing.Size(244, 16)
        Me.lbl_FieldPropLabel.TabIndex = 1
        Me.lbl_FieldPropLabel.Text = "Custom Properties:"
        '
        'lbl_fieldProp_SingleControlName
        '
        Me.lbl_fieldProp_SingleControlName.Location = New System.Drawing.Point(4, 44)
        Me.lbl_fieldProp_SingleControlName.Name = "lbl_fieldProp_SingleControlName"
        Me.lbl_fieldProp_SingleControlName.Size = New System.Drawing.Size(244, 16)
        Me.lbl_fieldProp_SingleControlName.TabIndex = 1
        Me.lbl_fieldProp_SingleControlName.Text = "Single Item Entry - Custom Control Name:"
        Me.lbl_fieldProp_SingleControlName.Visible = False
        '
        'lbl_fieldProp_ListControlName
        '
        Me.lbl_fieldProp_ListControlName.Location = New System.Drawing.Point(4, 88)
        Me.lbl_fieldProp_ListControlName.Name = "lbl_fieldProp_ListControlName"
        Me.lbl_fieldProp_ListControlName.Size = New System.Drawing.Size(244, 16)
        Me.lbl_fieldProp_ListControlName.TabIndex = 1
        Me.lbl_fieldProp_ListControlName.Text = "List Items Entry - Custom Control Name:"
        Me.lbl_fieldProp_ListControlName.Visible = False
        '
        'tp_Mask
        '
        Me.tp_Mask.Controls.Add(Me.txt_MaskMask)
        Me.tp_Mask.Controls.Add(Me.rad_MaskNumbers)
        Me.tp_Mask.Controls.Add(Me.cbo_Mask)
        Me.tp_Mask.Controls.Add(Me.lbl_EntryMask)
        Me.tp_Mask.Controls.Add(Me.rad_MaskPhone)
        Me.tp_Mask.Controls.Add(Me.rad_MaskAddress)
        Me.tp_Mask.Controls.Add(Me.rad_MaskMisc)
        Me.tp_Mask.Location = New System.Drawing.Point(4, 22)
        Me.tp_Mask.Name = "tp_Mask"
        Me.tp_Mask.Size = New System.Drawing.Size(264, 184)
        Me.tp_Mask.TabIndex = 0
        Me.tp_Mask.Text = "Entry Mask"
        '
        'txt_MaskMask
        '
        Me.txt_MaskMask.Location = New System.Drawing.Point(20, 156)
        Me.txt_MaskMask.Name = "txt_MaskMask"
        Me.txt_MaskMask.Size = New System.Drawing.Size(220, 20)
        Me.txt_MaskMask.TabIndex = 6
        Me.txt_MaskMask.Text = ""
        '
        'rad_MaskNumbers
        '
        Me.rad_MaskNumbers.Location = New System.Drawing.Point(56, 48)
        Me.rad_MaskNumbers.Name = "rad_MaskNumbers"
        Me.rad_MaskNumbers.Size = New System.Drawing.Size(160, 16)
        Me.rad_MaskNumbers.TabIndex = 0
        Me.rad_MaskNumbers.Text = "Number Masks"
        '
        'cbo_Mask
        '
        Me.cbo_Mask.Location = New System.Drawing.Point(20, 128)
        Me.cbo_Mask.Name = "cbo_Mask"
        Me.cbo_Mask.Size = New System.Drawing.Size(220, 21)
        Me.cbo_Mask.TabIndex = 4
        '
        'lbl_EntryMask
        '
        Me.lbl_EntryMask.Location = New System.Drawing.Point(12, 4)
        Me.lbl_EntryMask.Name = "lbl_EntryMask"
        Me.lbl_EntryMask.Size = New System.Drawing.Size(240, 36)
        Me.lbl_EntryMask.TabIndex = 5
        Me.lbl_EntryMask.Text = "Select the mask value to be used, or, type your own mask."
        Me.lbl_EntryMask.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rad_MaskPhone
        '
        Me.rad_MaskPhone.Location = New System.Drawing.Point(56, 68)
        Me.rad_MaskPhone.Name = "rad_MaskPhone"
        Me.rad_MaskPhone.Size = New System.Drawing.Size(160, 16)
        Me.rad_MaskPhone.TabIndex = 1
        Me.rad_MaskPhone.Text = "Telephone Masks"
        '
        'rad_MaskAddress
        '
        Me.rad_MaskAddress.Location = New System.Drawing.Point(56, 88)
        Me.rad_MaskAddress.Name = "rad_MaskAddress"
        Me.rad_MaskAddress.Size = New System.Drawing.Size(160, 16)
        Me.rad_MaskAddress.TabIndex = 2
        Me.rad_MaskAddress.Text = "Address Masks"
        '
        'rad_MaskMisc
        '
        Me.rad_MaskMisc.Location = New System.Drawing.Point(56, 108)
        Me.rad_MaskMisc.Name = "rad_MaskMisc"
        Me.rad_MaskMisc.Size = New System.Drawing.Size(160, 16)
        Me.rad_MaskMisc.TabIndex = 3
        Me.rad_MaskMisc.Text = "Miscellaneous Masks"
        '
        'tp_List
        '
        Me.tp_List.Controls.Add(Me.lbl_ListData)
        Me.tp_List.Controls.Add(Me.txt_DataSourceInfo)
        Me.tp_List.Controls.Add(Me.btn_EditListSource)
        Me.tp_List.Controls.Add(Me.rad_SourcePredefined)
        Me.tp_List.Controls.Add(Me.lbl_ListDataInfo)
        Me.tp_List.Controls.Add(Me.rad_SourceUserdefined)
        Me.tp_List.Controls.Add(Me.lbl_DataSourceInfo)
        Me.tp_List.Location = New System.Drawing.Point(4, 22)
        Me.tp_List.Name = "tp_List"
        Me.tp_List.Size = New System.Drawing.Size(264, 184)
        Me.tp_List.TabIndex = 3
        Me.tp_List.Text = "Data Source"
        '
        'lbl_ListData
        '
        Me.lbl_ListData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_ListData.Location = New System.Drawing.Point(4, 4)
        Me.lbl_ListData.Name = "lbl_ListData"
        Me.lbl_ListData.Size = New System.Drawing.Size(256, 28)
        Me.lbl_ListData.TabIndex = 4
        Me.lbl_ListData.Text = "Data Source defines the source and options for data that can be selected for this" & _
            " field."
        Me.lbl_ListData.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txt_DataSourceInfo
        '
        Me.txt_DataSourceInfo.Location = New System.Drawing.Point(108, 96)
        Me.txt_DataSourceInfo.Name = "txt_DataSourceInfo"
        Me.txt_DataSourceInfo.Size = New System.Drawing.Size(140, 44)
        Me.txt_DataSourceInfo.TabIndex = 3
        Me.txt_DataSourceInfo.Text = "-"
        Me.txt_DataSourceInfo.Visible = False
        '
        'btn_EditListSource
        '
        Me.btn_EditListSource.Location = New System.Drawing.Point(12, 152)
        Me.btn_EditListSource.Name = "btn_EditListSource"
        Me.btn_EditListSource.Size = New System.Drawing.Size(232, 23)
        Me.btn_EditListSource.TabIndex = 2
        Me.btn_EditListSource.Text = "Change These Settings"
        '
        'rad_SourcePredefined
        '
        Me.rad_SourcePredefined.Enabled = False
        Me.rad_SourcePredefined.Location = New System.Drawing.Point(108, 40)
        Me.rad_SourcePredefined.Name = "rad_SourcePredefined"
        Me.rad_SourcePredefined.Size = New System.Drawing.Size(140, 24)
        Me.rad_SourcePredefined.TabIndex = 1
        Me.rad_SourcePredefined.Text = "Predefined"
        '
        'lbl_ListDataInfo
        '
        Me.lbl_ListDataInfo.Location = New System.Drawing.Point(12, 40)
        Me.lbl_ListDataInfo.Name = "lbl_ListDataInfo"
        Me.lbl_ListDataInfo.Size = New System.Drawing.Size(84, 48)
        Me.lbl_ListDataInfo.TabIndex = 0
        Me.lbl_ListDataInfo.Text = "Criteria values for this field currently are:"
        '
        'rad_SourceUserdefined
        '
        Me.rad_SourceUserdefined.Enabled = False
        Me.rad_SourceUserdefined.Location = New System.Drawing.Point(108, 60)
        Me.rad_SourceUserdefined.Name = "rad_SourceUserdefined"
        Me.rad_SourceUserdefined.Size = New System.Drawing.Size(140, 24)
        Me.rad_SourceUserdefined.TabIndex = 1
        Me.rad_SourceUserdefined.Text = "Open (User Defined)"
        '
        'lbl_DataSourceInfo
        '
        Me.lbl_DataSourceInfo.Location = New System.Drawing.Point(12, 96)
        Me.lbl_DataSourceInfo.Name = "lbl_DataSourceInfo"
        Me.lbl_DataSourceInfo.Size = New System.Drawing.Size(84, 44)
        Me.lbl_DataSourceInfo.TabIndex = 0
        Me.lbl_DataSourceInfo.Text = "Predefined data is currently supplied from:"
        Me.lbl_DataSourceInfo.Visible = False
        '
        'tp_Validation
        '
        Me.tp_Validation.Controls.Add(Me.pnl_Val_Standard)
        Me.tp_Validation.DockPadding.All = 4
        Me.tp_Validation.Location = New System.Drawing.Point(4, 22)
        Me.tp_Validation.Name = "tp_Validation"
        Me.tp_Validation.Size = New System.Drawing.Size(264, 184)
        Me.tp_Validation.TabIndex = 1
        Me.tp_Validation.Text = "Validation"
        '
        'pnl_Val_Standard
        '
        Me.pnl_Val_Standard.Controls.Add(Me.btn_RegexEditor)
        Me.pnl_Val_Standard.Controls.Add(Me.cbo_Val_Regex)
        Me.pnl_Val_Standard.Controls.Add(Me.ckb_Val_Regex)
        Me.pnl_Val_Standard.Controls.Add(Me.rad_Val_LowerCase)
        Me.pnl_Val_Standard.Controls.Add(Me.rad_Val_UpperCase)
        Me.pnl_Val_Standard.Controls.Add(Me.txt_Val_GTValue)
        Me.pnl_Val_Standard.Controls.Add(Me.ckb_Val_OnlyGT)
        Me.pnl_Val_Standard.Controls.Add(Me.lbl_Validation)
        Me.pnl_Val_Standard.Controls.Add(Me.txt_Val_LTValue)
        Me.pnl_Val_Standard.Controls.Add(Me.ckb_Val_OnlyLT)
        Me.pnl_Val_Standard.Controls.Add(Me.txt_Val_MaxCharsValue)
        Me.pnl_Val_Standard.Controls.Add(Me.ckb_Val_MaxChars)
        Me.pnl_Val_Standard.Controls.Add(Me.txt_Val_MinCharsValue)
        Me.pnl_Val_Standard.Controls.Add(Me.ckb_Val_MinChars)
        Me.pnl_Val_Standard.Controls.Add(Me.ckb_Val_ConvertTo)
        Me.pnl_Val_Standard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Val_Standard.Location = New System.Drawing.Point(4, 4)
        Me.pnl_Val_Standard.Name = "pnl_Val_Standard"
        Me.pnl_Val_Standard.Size = New System.Drawing.Size(256, 176)
        Me.pnl_Val_Standard.TabIndex = 14
        '
        'btn_RegexEditor
        '
        Me.btn_RegexEditor.Enabled = False
        Me.btn_RegexEditor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_RegexEditor.ImageIndex = 0
        Me.btn_RegexEditor.ImageList = Me.iml
        Me.btn_RegexEditor.Location = New System.Drawing.Point(222, 142)
        Me.btn_RegexEditor.Name = "btn_RegexEditor"
        Me.btn_RegexEditor.Size = New System.Drawing.Size(24, 20)
        Me.btn_RegexEditor.TabIndex = 14
        Me.btn_RegexEditor.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'iml
        '
        Me.iml.ImageSize = New System.Drawing.Size(16, 16)
        Me.iml.ImageStream = CType(ResourceManager.GetObject("iml.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml.TransparentColor = System.Drawing.Color.Transparent
        '
        'cbo_Val_Regex
        '
        Me.cbo_Val_Regex.Enabled = False
        Me.cbo_Val_Regex.Location = New System.Drawing.Point(64, 140)
        Me.cbo_Val_Regex.Name = "cbo_Val_Regex"
        Me.cbo_Val_Regex.Size = New System.Drawing.Size(156, 21)
        Me.cbo_Val_Regex.TabIndex = 12
        Me.cbo_Val_Regex.Visible = False
        '
        'ckb_Val_Regex
        '
        Me.ckb_Val_Regex.Location = New System.Drawing.Point(4, 140)
        Me.ckb_Val_Regex.Name = "ckb_Val_Regex"
        Me.ckb_Val_Regex.Size = New System.Drawing.Size(60, 20)
        Me.ckb_Val_Regex.TabIndex = 11
        Me.ckb_Val_Regex.Text = "Regex:"
        Me.ckb_Val_Regex.Visible = False
        '
        'rad_Val_LowerCase
        '
        Me.rad_Val_LowerCase.Enabled = False
        Me.rad_Val_LowerCase.Location = New System.Drawing.Point(164, 120)
        Me.rad_Val_LowerCase.Name = "rad_Val_LowerCase"
        Me.rad_Val_LowerCase.Size = New System.Drawing.Size(86, 16)
        Me.rad_Val_LowerCase.TabIndex = 10
        Me.rad_Val_LowerCase.Text = "Lower Case"
        Me.rad_Val_LowerCase.Visible = False
        '
        'rad_Val_UpperCase
        '
        Me.rad_Val_UpperCase.Checked = True
        Me.rad_Val_UpperCase.Enabled = False
        Me.rad_Val_UpperCase.Location = New System.Drawing.Point(80, 120)
        Me.rad_Val_UpperCase.Name = "rad_Val_UpperCase"
        Me.rad_Val_UpperCase.Size = New System.Drawing.Size(84, 16)
        Me.rad_Val_UpperCase.TabIndex = 9
        Me.rad_Val_UpperCase.TabStop = True
        Me.rad_Val_UpperCase.Text = "Upper Case"
        Me.rad_Val_UpperCase.Visible = False
        '
        'txt_Val_GTValue
        '
        Me.txt_Val_GTValue.Enabled = False
        Me.txt_Val_GTValue.Location = New System.Drawing.Point(132, 24)
        Me.txt_Val_GTValue.Name = "txt_Val_GTValue"
        Me.txt_Val_GTValue.Size = New System.Drawing.Size(116, 20)
        Me.txt_Val_GTValue.TabIndex = 1
        Me.txt_Val_GTValue.Text = ""
        '
        'ckb_Val_OnlyGT
        '
        Me.ckb_Val_OnlyGT.Location = New System.Drawing.Point(4, 20)
        Me.ckb_Val_OnlyGT.Name = "ckb_Val_OnlyGT"
        Me.ckb_Val_OnlyGT.Size = New System.Drawing.Size(112, 20)
        Me.ckb_Val_OnlyGT.TabIndex = 0
        Me.ckb_Val_OnlyGT.Text = "Only values >="
        '
        'lbl_Validation
        '
        Me.lbl_Validation.Location = New System.Drawing.Point(8, 4)
        Me.lbl_Validation.Name = "lbl_Validation"
        Me.lbl_Validation.Size = New System.Drawing.Size(240, 16)
        Me.lbl_Validation.TabIndex = 13
        Me.lbl_Validation.Text = "User entries must match all selected:"
        Me.lbl_Validation.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Val_LTValue
        '
        Me.txt_Val_LTValue.Enabled = False
        Me.txt_Val_LTValue.Location = New System.Drawing.Point(132, 48)
        Me.txt_Val_LTValue.Name = "txt_Val_LTValue"
        Me.txt_Val_LTValue.Size = New System.Drawing.Size(116, 20)
        Me.txt_Val_LTValue.TabIndex = 3
        Me.txt_Val_LTValue.Text = ""
        '
        'ckb_Val_OnlyLT
        '
        Me.ckb_Val_OnlyLT.Location = New System.Drawing.Point(4, 44)
        Me.ckb_Val_OnlyLT.Name = "ckb_Val_OnlyLT"
        Me.ckb_Val_OnlyLT.Size = New System.Drawing.Size(112, 20)
        Me.ckb_Val_OnlyLT.TabIndex = 2
        Me.ckb_Val_OnlyLT.Text = "Only values <="
        '
        'txt_Val_MaxCharsValue
        '
        Me.txt_Val_MaxCharsValue.Enabled = False
        Me.txt_Val_MaxCharsValue.Location = New System.Drawing.Point(204, 96)
        Me.txt_Val_MaxCharsValue.Name = "txt_Val_MaxCharsValue"
        Me.txt_Val_MaxCharsValue.Size = New System.Drawing.Size(44, 20)
        Me.txt_Val_MaxCharsValue.TabIndex = 7
        Me.txt_Val_MaxCharsValue.Text = ""
        Me.txt_Val_MaxCharsValue.Visible = False
        '
        'ckb_Val_MaxChars
        '
        Me.ckb_Val_MaxChars.Location = New System.Drawing.Point(4, 92)
        Me.ckb_Val_MaxChars.Name = "ckb_Val_MaxChars"
        Me.ckb_Val_MaxChars.Size = New System.Drawing.Size(184, 20)
        Me.ckb_Val_MaxChars.TabIndex = 6
        Me.ckb_Val_MaxChars.Text = "Maximum number of characters"
        Me.ckb_Val_MaxChars.Visible = False
        '
        'txt_Val_MinCharsValue
        '
        Me.txt_Val_MinCharsValue.Enabled = False
        Me.txt_Val_MinCharsValue.Location = New System.Drawing.Point(204, 72)
        Me.txt_Val_MinCharsValue.Name = "txt_Val_MinCharsValue"
        Me.txt_Val_MinCharsValue.Size = New System.Drawing.Size(44, 20)
        Me.txt_Val_MinCharsValue.TabIndex = 5
        Me.txt_Val_MinCharsValue.Text = ""
        Me.txt_Val_MinCharsValue.Visible = False
        '
        'ckb_Val_MinChars
        '
        Me.ckb_Val_MinChars.Location = New System.Drawing.Point(4, 68)
        Me.ckb_Val_MinChars.Name = "ckb_Val_MinChars"
        Me.ckb_Val_MinChars.Size = New System.Drawing.Size(184, 20)
        Me.ckb_Val_MinChars.TabIndex = 4
        Me.ckb_Val_MinChars.Text = "Minimum number of characters"
        Me.ckb_Val_MinChars.Visible = False
        '
        'ckb_Val_ConvertTo
        '
        Me.ckb_Val_ConvertTo.Location = New System.Drawing.Point(4, 116)
        Me.ckb_Val_ConvertTo.Name = "ckb_Val_ConvertTo"
        Me.ckb_Val_ConvertTo.Size = New System.Drawing.Size(80, 20)
        Me.ckb_Val_ConvertTo.TabIndex = 8
        Me.ckb_Val_ConvertTo.Text = "Convert to"
        Me.ckb_Val_ConvertTo.Visible = False
        '
        'tp_BooleanValues
        '
        Me.tp_BooleanValues.Controls.Add(Me.txt_FalseDisp)
        Me.tp_BooleanValues.Controls.Add(Me.txt_TrueDisp)
        Me.tp_BooleanValues.Controls.Add(Me.Label2)
        Me.tp_BooleanValues.Controls.Add(Me.Label1)
        Me.tp_BooleanValues.Location = New System.Drawing.Point(4, 22)
        Me.tp_BooleanValues.Name = "tp_BooleanValues"
        Me.tp_BooleanValues.Size = New System.Drawing.Size(264, 184)
        Me.tp_BooleanValues.TabIndex = 4
        Me.tp_BooleanValues.Text = "Boolean Display Values"
        '
        'txt_FalseDisp
        '
        Me.txt_FalseDisp.Location = New System.Drawing.Point(116, 64)
        Me.txt_FalseDisp.Name = "txt_FalseDisp"
        Me.txt_FalseDisp.Size = New System.Drawing.Size(136, 20)
        Me.txt_FalseDisp.TabIndex = 3
        Me.txt_FalseDisp.Text = ""
        '
        'txt_TrueDisp
        '
        Me.txt_TrueDisp.Location = New System.Drawing.Point(116, 20)
        Me.txt_TrueDisp.Name = "txt_TrueDisp"
        Me.txt_TrueDisp.Size = New System.Drawing.Size(136, 20)
        Me.txt_TrueDisp.TabIndex = 2
        Me.txt_TrueDisp.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 23)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "False Display Value:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 23)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "True Display Value:"
        '
        'grp_EditorType
        '
        Me.grp_EditorType.Controls.Add(Me.rad_Editor_Auto)
        Me.grp_EditorType.Controls.Add(Me.rad_Editor_PlainText)
        Me.grp_EditorType.Controls.Add(Me.rad_Editor_Date)
        Me.grp_EditorType.Controls.Add(Me.rad_Editor_Time)
        Me.grp_EditorType.Controls.Add(Me.rad_Editor_DateTime)
        Me.grp_EditorType.Controls.Add(Me.rad_Editor_Combo)
        Me.grp_EditorType.Controls.Add(Me.rad_Editor_Custom)
        Me.grp_EditorType.Location = New System.Drawing.Point(4, 8)
        Me.grp_EditorType.Name = "grp_EditorType"
        Me.grp_EditorType.Size = New System.Drawing.Size(160, 168)
        Me.grp_EditorType.TabIndex = 0
        Me.grp_EditorType.TabStop = False
        Me.grp_EditorType.Text = "Select Editor Type"
        '
        'rad_Editor_Auto
        '
        Me.rad_Editor_Auto.Location = New System.Drawing.Point(8, 24)
        Me.rad_Editor_Auto.Name = "rad_Editor_Auto"
        Me.rad_Editor_Auto.Size = New System.Drawing.Size(144, 16)
        Me.rad_Editor_Auto.TabIndex = 0
        Me.rad_Editor_Auto.Text = "Auto Select"
        '
        'rad_Editor_PlainText
        '
        Me.rad_Editor_PlainText.Location = New System.Drawing.Point(8, 44)
        Me.rad_Editor_PlainText.Name = "rad_Editor_PlainText"
        Me.rad_Editor_PlainText.Size = New System.Drawing.Size(144, 16)
        Me.rad_Editor_PlainText.TabIndex = 1
        Me.rad_Editor_PlainText.Text = "Plain Text Editor"
        '
        'rad_Editor_Date
        '
        Me.rad_Editor_Date.Location = New System.Drawing.Point(8, 64)
        Me.rad_Editor_Date.Name = "rad_Editor_Date"
        Me.rad_Editor_Date.Size = New System.Drawing.Size(144, 16)
        Me.rad_Editor_Date.TabIndex = 2
        Me.rad_Editor_Date.Text = "Date Editor"
        '
        'rad_Editor_Time
        '
        Me.rad_Editor_Time.Location = New System.Drawing.Point(8, 84)
        Me.rad_Editor_Time.Name = "rad_Editor_Time"
        Me.rad_Editor_Time.Size = New System.Drawing.Size(144, 16)
        Me.rad_Editor_Time.TabIndex = 3
        Me.rad_Editor_Time.Text = "Time Editor"
        '
        'rad_Editor_DateTime
        '
        Me.rad_Editor_DateTime.Location = New System.Drawing.Point(8, 104)
        Me.rad_Editor_DateTime.Name = "rad_Editor_DateTime"
        Me.rad_Editor_DateTime.Size = New System.Drawing.Size(144, 16)
        Me.rad_Editor_DateTime.TabIndex = 4
        Me.rad_Editor_DateTime.Text = "Date/Time Editor"
        '
        'rad_Editor_Combo
        '
        Me.rad_Editor_Combo.Location = New System.Drawing.Point(8, 124)
        Me.rad_Editor_Combo.Name = "rad_Editor_Combo"
        Me.rad_Editor_Combo.Size = New System.Drawing.Size(148, 16)
        Me.rad_Editor_Combo.TabIndex = 5
        Me.rad_Editor_Combo.Text = "Combo (Choose frm list)"
        '
        'rad_Editor_Custom
        '
        Me.rad_Editor_Custom.Location = New System.Drawing.Point(8, 144)
        Me.rad_Editor_Custom.Name = "rad_Editor_Custom"
        Me.rad_Editor_Custom.Size = New System.Drawing.Size(144, 16)
        Me.rad_Editor_Custom.TabIndex = 6
        Me.rad_Editor_Custom.Text = "Custom Editor"
        '
        'btn_Cancel
        '
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(88, 184)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(64, 24)
        Me.btn_Cancel.TabIndex = 3
        Me.btn_Cancel.Text = "Cancel"
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(14, 184)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(64, 24)
        Me.btn_OK.TabIndex = 2
        Me.btn_OK.Text = "OK"
        '
        'lbl_NoProperties
        '
        Me.lbl_NoProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_NoProperties.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NoProperties.Location = New System.Drawing.Point(0, 0)
        Me.lbl_NoProperties.Name = "lbl_NoProperties"
        Me.lbl_NoProperties.Size = New System.Drawing.Size(272, 210)
        Me.lbl_NoProperties.TabIndex = 4
        Me.lbl_NoProperties.Text = "There are no properties available for the selected editor type"
        Me.lbl_NoProperties.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl_Properties
        '
        Me.pnl_Properties.Controls.Add(Me.tab_Properties)
        Me.pnl_Properties.Controls.Add(Me.lbl_NoProperties)
        Me.pnl_Properties.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnl_Properties.Location = New System.Drawing.Point(214, 4)
        Me.pnl_Properties.Name = "pnl_Properties"
        Me.pnl_Properties.Size = New System.Drawing.Size(272, 210)
        Me.pnl_Properties.TabIndex = 5
        '
        'fValueEditorSelect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(490, 218)
        Me.Controls.Add(Me.pnl_Properties)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.grp_EditorType)
        Me.DockPadding.All = 4
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fValueEditorSelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "fValueEditorSelect"
        Me.tab_Properties.ResumeLayout(False)
        Me.tp_FieldProperties.ResumeLayout(False)
        Me.pnl_FieldProp_Standard.ResumeLayout(False)
        Me.tp_Mask.ResumeLayout(False)
        Me.tp_List.ResumeLayout(False)
        Me.tp_Validation.ResumeLayout(False)
        Me.pnl_Val_Standard.ResumeLayout(False)
        Me.tp_BooleanValues.ResumeLayout(False)
        Me.grp_EditorType.ResumeLayout(False)
        Me.pnl_Properties.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
