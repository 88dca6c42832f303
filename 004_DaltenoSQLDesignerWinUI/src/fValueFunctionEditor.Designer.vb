<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fValueFunctionEditor
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents tb_ToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents txt_DisplayName As System.Windows.Forms.TextBox
    Friend WithEvents lbl_DisplayName As System.Windows.Forms.Label
    Friend WithEvents tb_Divider As System.Windows.Forms.ToolBarButton
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents lbl_Saving As System.Windows.Forms.Label
    Friend WithEvents btn_Save As System.Windows.Forms.ToolBarButton
    Friend WithEvents lst_FunctionList As System.Windows.Forms.ListBox
    Friend WithEvents grp_Function As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_FunctionName As System.Windows.Forms.Label
    Friend WithEvents iml_ButtonBar As System.Windows.Forms.ImageList
    Friend WithEvents grd_ScriptTokens As System.Windows.Forms.DataGrid
    Friend WithEvents txt_FunctionName As System.Windows.Forms.TextBox
    Friend WithEvents btn_NewFunction As System.Windows.Forms.ToolBarButton
    Friend WithEvents btn_DeleteFunction As System.Windows.Forms.ToolBarButton
    Friend WithEvents btn_CopyFunction As System.Windows.Forms.ToolBarButton
    Friend WithEvents clb_AppliesToDataTypes As System.Windows.Forms.CheckedListBox
    Friend WithEvents lbl_TextDesc As System.Windows.Forms.Label
    Friend WithEvents lbl_AppliesToCompTypesEmpty As System.Windows.Forms.Label
    Friend WithEvents lbl_NumTokens As System.Windows.Forms.Label
    Friend WithEvents nud_NumTokens As System.Windows.Forms.NumericUpDown
    Friend WithEvents grd_CompTypeDisplay As System.Windows.Forms.DataGrid
    Friend WithEvents grp_Tokens As System.Windows.Forms.GroupBox
    Friend WithEvents grp_DataTypes As System.Windows.Forms.GroupBox
    Friend WithEvents grp_CompTypes As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fValueFunctionEditor))
        Me.lst_FunctionList = New System.Windows.Forms.ListBox
        Me.tb_ToolBar = New System.Windows.Forms.ToolBar
        Me.btn_NewFunction = New System.Windows.Forms.ToolBarButton
        Me.btn_DeleteFunction = New System.Windows.Forms.ToolBarButton
        Me.btn_CopyFunction = New System.Windows.Forms.ToolBarButton
        Me.tb_Divider = New System.Windows.Forms.ToolBarButton
        Me.btn_Save = New System.Windows.Forms.ToolBarButton
        Me.iml_ButtonBar = New System.Windows.Forms.ImageList(Me.components)
        Me.grp_Function = New System.Windows.Forms.GroupBox
        Me.lbl_AppliesToCompTypesEmpty = New System.Windows.Forms.Label
        Me.grd_CompTypeDisplay = New System.Windows.Forms.DataGrid
        Me.nud_NumTokens = New System.Windows.Forms.NumericUpDown
        Me.lbl_TextDesc = New System.Windows.Forms.Label
        Me.grd_ScriptTokens = New System.Windows.Forms.DataGrid
        Me.clb_AppliesToDataTypes = New System.Windows.Forms.CheckedListBox
        Me.txt_FunctionName = New System.Windows.Forms.TextBox
        Me.lbl_FunctionName = New System.Windows.Forms.Label
        Me.txt_DisplayName = New System.Windows.Forms.TextBox
        Me.lbl_DisplayName = New System.Windows.Forms.Label
        Me.lbl_NumTokens = New System.Windows.Forms.Label
        Me.btn_OK = New System.Windows.Forms.Button
        Me.lbl_Saving = New System.Windows.Forms.Label
        Me.grp_Tokens = New System.Windows.Forms.GroupBox
        Me.grp_DataTypes = New System.Windows.Forms.GroupBox
        Me.grp_CompTypes = New System.Windows.Forms.GroupBox
        Me.grp_Function.SuspendLayout()
        CType(Me.grd_CompTypeDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_NumTokens, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grd_ScriptTokens, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp_Tokens.SuspendLayout()
        Me.grp_DataTypes.SuspendLayout()
        Me.grp_CompTypes.SuspendLayout()
        Me.SuspendLayout()
        '
        'lst_FunctionList
        '
        Me.lst_FunctionList.DisplayMember = "DisplayMember"
        Me.lst_FunctionList.Dock = System.Windows.Forms.DockStyle.Left
        Me.lst_FunctionList.IntegralHeight = False
        Me.lst_FunctionList.Location = New System.Drawing.Point(4, 28)
        Me.lst_FunctionList.Name = "lst_FunctionList"
        Me.lst_FunctionList.Size = New System.Drawing.Size(176, 432)
        Me.lst_FunctionList.TabIndex = 1
        Me.lst_FunctionList.ValueMember = "ValueMember"
        '
        'tb_ToolBar
        '
        Me.tb_ToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btn_NewFunction, Me.btn_DeleteFunction, Me.btn_CopyFunction, Me.tb_Divider, Me.btn_Save})
        Me.tb_ToolBar.ButtonSize = New System.Drawing.Size(70, 24)
        Me.tb_ToolBar.Divider = False
        Me.tb_ToolBar.DropDownArrows = True
        Me.tb_ToolBar.ImageList = Me.iml_ButtonBar
        Me.tb_ToolBar.Location = New System.Drawing.Point(4, 0)
        Me.tb_ToolBar.Name = "tb_ToolBar"
        Me.tb_ToolBar.ShowToolTips = True
        Me.tb_ToolBar.Size = New System.Drawing.Size(530, 28)
        Me.tb_ToolBar.TabIndex = 0
        Me.tb_ToolBar.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        Me.tb_ToolBar.Wrappable = False
        '
        'btn_NewFunction
        '
        Me.btn_NewFunction.ImageIndex = 0
        Me.btn_NewFunction.Text = "New"
        '
        'btn_DeleteFunction
        '
        Me.btn_DeleteFunction.ImageIndex = 1
        Me.btn_DeleteFunction.Text = "Delete"
        '
        'btn_CopyFunction
        '
        Me.btn_CopyFunction.ImageIndex = 2
        Me.btn_CopyFunction.Text = "Copy"
        '
        'tb_Divider
        '
        Me.tb_Divider.Enabled = False
        Me.tb_Divider.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btn_Save
        '
        Me.btn_Save.ImageIndex = 3
        Me.btn_Save.Text = "Save All"
        Me.btn_Save.Visible = False
        '
        'iml_ButtonBar
        '
        Me.iml_ButtonBar.ImageSize = New System.Drawing.Size(16, 16)
        Me.iml_ButtonBar.ImageStream = CType(resources.GetObject("iml_ButtonBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml_ButtonBar.TransparentColor = System.Drawing.Color.Transparent
        '
        'grp_Function
        '
        Me.grp_Function.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grp_Function.Controls.Add(Me.grp_CompTypes)
        Me.grp_Function.Controls.Add(Me.grp_DataTypes)
        Me.grp_Function.Controls.Add(Me.grp_Tokens)
        Me.grp_Function.Controls.Add(Me.nud_NumTokens)
        Me.grp_Function.Controls.Add(Me.txt_FunctionName)
        Me.grp_Function.Controls.Add(Me.lbl_FunctionName)
        Me.grp_Function.Controls.Add(Me.txt_DisplayName)
        Me.grp_Function.Controls.Add(Me.lbl_DisplayName)
        Me.grp_Function.Controls.Add(Me.lbl_NumTokens)
        Me.grp_Function.Enabled = False
        Me.grp_Function.Location = New System.Drawing.Point(180, 28)
        Me.grp_Function.Name = "grp_Function"
        Me.grp_Function.Size = New System.Drawing.Size(356, 404)
        Me.grp_Function.TabIndex = 2
        Me.grp_Function.TabStop = False
        Me.grp_Function.Text = "Value Function Properties"
        '
        'lbl_AppliesToCompTypesEmpty
        '
        Me.lbl_AppliesToCompTypesEmpty.Location = New System.Drawing.Point(84, 72)
        Me.lbl_AppliesToCompTypesEmpty.Name = "lbl_AppliesToCompTypesEmpty"
        Me.lbl_AppliesToCompTypesEmpty.Size = New System.Drawing.Size(176, 64)
        Me.lbl_AppliesToCompTypesEmpty.TabIndex = 16
        Me.lbl_AppliesToCompTypesEmpty.Text = "Enter required tokens or scripts above to view applicable Comparison Types."
        Me.lbl_AppliesToCompTypesEmpty.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_AppliesToCompTypesEmpty.Visible = False
        '
        'grd_CompTypeDisplay
        '
        Me.grd_CompTypeDisplay.AllowNavigation = False
        Me.grd_CompTypeDisplay.AllowSorting = False
        Me.grd_CompTypeDisplay.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grd_CompTypeDisplay.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grd_CompTypeDisplay.CaptionVisible = False
        Me.grd_CompTypeDisplay.DataMember = ""
        Me.grd_CompTypeDisplay.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grd_CompTypeDisplay.Location = New System.Drawing.Point(4, 64)
        Me.grd_CompTypeDisplay.Name = "grd_CompTypeDisplay"
        Me.grd_CompTypeDisplay.RowHeadersVisible = False
        Me.grd_CompTypeDisplay.Size = New System.Drawing.Size(336, 96)
        Me.grd_CompTypeDisplay.TabIndex = 0
        '
        'nud_NumTokens
        '
        Me.nud_NumTokens.Location = New System.Drawing.Point(308, 68)
        Me.nud_NumTokens.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nud_NumTokens.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nud_NumTokens.Name = "nud_NumTokens"
        Me.nud_NumTokens.Size = New System.Drawing.Size(41, 20)
        Me.nud_NumTokens.TabIndex = 2
        Me.nud_NumTokens.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lbl_TextDesc
        '
        Me.lbl_TextDesc.Location = New System.Drawing.Point(4, 24)
        Me.lbl_TextDesc.Name = "lbl_TextDesc"
        Me.lbl_TextDesc.Size = New System.Drawing.Size(336, 32)
        Me.lbl_TextDesc.TabIndex = 15
        Me.lbl_TextDesc.Text = "Choose the comparison types to which this function can apply and the operator dis" & _
            "play name to be used in the Query Designer."
        Me.lbl_TextDesc.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'grd_ScriptTokens
        '
        Me.grd_ScriptTokens.AllowNavigation = False
        Me.grd_ScriptTokens.AllowSorting = False
        Me.grd_ScriptTokens.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grd_ScriptTokens.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.grd_ScriptTokens.CaptionVisible = False
        Me.grd_ScriptTokens.ColumnHeadersVisible = False
        Me.grd_ScriptTokens.DataMember = ""
        Me.grd_ScriptTokens.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grd_ScriptTokens.Location = New System.Drawing.Point(8, 20)
        Me.grd_ScriptTokens.Name = "grd_ScriptTokens"
        Me.grd_ScriptTokens.RowHeadersVisible = False
        Me.grd_ScriptTokens.Size = New System.Drawing.Size(156, 96)
        Me.grd_ScriptTokens.TabIndex = 0
        '
        'clb_AppliesToDataTypes
        '
        Me.clb_AppliesToDataTypes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.clb_AppliesToDataTypes.IntegralHeight = False
        Me.clb_AppliesToDataTypes.Location = New System.Drawing.Point(8, 20)
        Me.clb_AppliesToDataTypes.Name = "clb_AppliesToDataTypes"
        Me.clb_AppliesToDataTypes.Size = New System.Drawing.Size(156, 96)
        Me.clb_AppliesToDataTypes.TabIndex = 0
        '
        'txt_FunctionName
        '
        Me.txt_FunctionName.Location = New System.Drawing.Point(116, 20)
        Me.txt_FunctionName.Name = "txt_FunctionName"
        Me.txt_FunctionName.Size = New System.Drawing.Size(232, 20)
        Me.txt_FunctionName.TabIndex = 0
        Me.txt_FunctionName.Text = ""
        '
        'lbl_FunctionName
        '
        Me.lbl_FunctionName.Location = New System.Drawing.Point(8, 24)
        Me.lbl_FunctionName.Name = "lbl_FunctionName"
        Me.lbl_FunctionName.Size = New System.Drawing.Size(100, 16)
        Me.lbl_FunctionName.TabIndex = 6
        Me.lbl_FunctionName.Text = "Function Name"
        '
        'txt_DisplayName
        '
        Me.txt_DisplayName.Location = New System.Drawing.Point(116, 44)
        Me.txt_DisplayName.Name = "txt_DisplayName"
        Me.txt_DisplayName.Size = New System.Drawing.Size(232, 20)
        Me.txt_DisplayName.TabIndex = 1
        Me.txt_DisplayName.Text = ""
        '
        'lbl_DisplayName
        '
        Me.lbl_DisplayName.Location = New System.Drawing.Point(8, 48)
        Me.lbl_DisplayName.Name = "lbl_DisplayName"
        Me.lbl_DisplayName.Size = New System.Drawing.Size(100, 16)
        Me.lbl_DisplayName.TabIndex = 7
        Me.lbl_DisplayName.Text = "Display Name"
        '
        'lbl_NumTokens
        '
        Me.lbl_NumTokens.Location = New System.Drawing.Point(8, 72)
        Me.lbl_NumTokens.Name = "lbl_NumTokens"
        Me.lbl_NumTokens.Size = New System.Drawing.Size(296, 16)
        Me.lbl_NumTokens.TabIndex = 7
        Me.lbl_NumTokens.Text = "Number of Tokens or Scripts employed by this Function"
        '
        'btn_OK
        '
        Me.btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_OK.Location = New System.Drawing.Point(428, 436)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(108, 24)
        Me.btn_OK.TabIndex = 3
        Me.btn_OK.Text = "Close"
        '
        'lbl_Saving
        '
        Me.lbl_Saving.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_Saving.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Saving.Location = New System.Drawing.Point(180, 28)
        Me.lbl_Saving.Name = "lbl_Saving"
        Me.lbl_Saving.Size = New System.Drawing.Size(356, 404)
        Me.lbl_Saving.TabIndex = 6
        Me.lbl_Saving.Text = "Saving changes..."
        Me.lbl_Saving.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_Saving.Visible = False
        '
        'grp_Tokens
        '
        Me.grp_Tokens.Controls.Add(Me.grd_ScriptTokens)
        Me.grp_Tokens.Location = New System.Drawing.Point(4, 100)
        Me.grp_Tokens.Name = "grp_Tokens"
        Me.grp_Tokens.Size = New System.Drawing.Size(170, 120)
        Me.grp_Tokens.TabIndex = 3
        Me.grp_Tokens.TabStop = False
        Me.grp_Tokens.Text = "Tokens or Scripts"
        '
        'grp_DataTypes
        '
        Me.grp_DataTypes.Controls.Add(Me.clb_AppliesToDataTypes)
        Me.grp_DataTypes.Location = New System.Drawing.Point(176, 100)
        Me.grp_DataTypes.Name = "grp_DataTypes"
        Me.grp_DataTypes.Size = New System.Drawing.Size(172, 120)
        Me.grp_DataTypes.TabIndex = 4
        Me.grp_DataTypes.TabStop = False
        Me.grp_DataTypes.Text = "Applies to Data Types:"
        '
        'grp_CompTypes
        '
        Me.grp_CompTypes.Controls.Add(Me.lbl_AppliesToCompTypesEmpty)
        Me.grp_CompTypes.Controls.Add(Me.lbl_TextDesc)
        Me.grp_CompTypes.Controls.Add(Me.grd_CompTypeDisplay)
        Me.grp_CompTypes.Location = New System.Drawing.Point(4, 232)
        Me.grp_CompTypes.Name = "grp_CompTypes"
        Me.grp_CompTypes.Size = New System.Drawing.Size(346, 168)
        Me.grp_CompTypes.TabIndex = 5
        Me.grp_CompTypes.TabStop = False
        Me.grp_CompTypes.Text = "Applicable Comparison Types"
        '
        'fValueFunctionEditor
        '
        Me.AcceptButton = Me.btn_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(538, 464)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.grp_Function)
        Me.Controls.Add(Me.lst_FunctionList)
        Me.Controls.Add(Me.tb_ToolBar)
        Me.Controls.Add(Me.lbl_Saving)
        Me.DockPadding.Bottom = 4
        Me.DockPadding.Left = 4
        Me.DockPadding.Right = 4
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fValueFunctionEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Value Function Definition"
        Me.grp_Function.ResumeLayout(False)
        CType(Me.grd_CompTypeDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_NumTokens, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grd_ScriptTokens, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp_Tokens.ResumeLayout(False)
        Me.grp_DataTypes.ResumeLayout(False)
        Me.grp_CompTypes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
