Partial Class fComparisonType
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

    Friend WithEvents lst_OperatorList As System.Windows.Forms.ListBox
    Friend WithEvents tb_ToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents btn_NewOperator As System.Windows.Forms.ToolBarButton
    Friend WithEvents btn_DeleteOperator As System.Windows.Forms.ToolBarButton
    Friend WithEvents grp_Operator As System.Windows.Forms.GroupBox
    Friend WithEvents txt_OperatorName As System.Windows.Forms.TextBox
    Friend WithEvents lbl_OperatorName As System.Windows.Forms.Label
    Friend WithEvents lbl_SQLTemplate As System.Windows.Forms.Label
    Friend WithEvents txt_SQLTemplate As System.Windows.Forms.TextBox
    Friend WithEvents lbl_ValuesFrom As System.Windows.Forms.Label
    Friend WithEvents clb_AppliesTo As System.Windows.Forms.CheckedListBox
    Friend WithEvents btn_CopyOperator As System.Windows.Forms.ToolBarButton
    Friend WithEvents iml_ButtonBar As System.Windows.Forms.ImageList
    Friend WithEvents ckb_Global As System.Windows.Forms.CheckBox
    Friend WithEvents txt_DisplayTemplate As System.Windows.Forms.TextBox
    Friend WithEvents lbl_DisplayTemplate As System.Windows.Forms.Label
    Friend WithEvents txt_DisplayName As System.Windows.Forms.TextBox
    Friend WithEvents lbl_DisplayName As System.Windows.Forms.Label
    Friend WithEvents btn_Schema As System.Windows.Forms.ToolBarButton
    Friend WithEvents btn_Global As System.Windows.Forms.ToolBarButton
    Friend WithEvents tb_Divider As System.Windows.Forms.ToolBarButton
    Friend WithEvents lbl_NoneSelected As System.Windows.Forms.Label
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents lbl_Saving As System.Windows.Forms.Label
    Friend WithEvents btn_Save As System.Windows.Forms.ToolBarButton
    Friend WithEvents tb_Divider2 As System.Windows.Forms.ToolBarButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fComparisonType))
        Me.lst_OperatorList = New System.Windows.Forms.ListBox
        Me.tb_ToolBar = New System.Windows.Forms.ToolBar
        Me.btn_NewOperator = New System.Windows.Forms.ToolBarButton
        Me.btn_DeleteOperator = New System.Windows.Forms.ToolBarButton
        Me.btn_CopyOperator = New System.Windows.Forms.ToolBarButton
        Me.tb_Divider = New System.Windows.Forms.ToolBarButton
        Me.btn_Schema = New System.Windows.Forms.ToolBarButton
        Me.btn_Global = New System.Windows.Forms.ToolBarButton
        Me.iml_ButtonBar = New System.Windows.Forms.ImageList(Me.components)
        Me.grp_Operator = New System.Windows.Forms.GroupBox
        Me.ckb_Global = New System.Windows.Forms.CheckBox
        Me.clb_AppliesTo = New System.Windows.Forms.CheckedListBox
        Me.txt_OperatorName = New System.Windows.Forms.TextBox
        Me.txt_DisplayTemplate = New System.Windows.Forms.TextBox
        Me.txt_SQLTemplate = New System.Windows.Forms.TextBox
        Me.lbl_OperatorName = New System.Windows.Forms.Label
        Me.lbl_DisplayTemplate = New System.Windows.Forms.Label
        Me.lbl_SQLTemplate = New System.Windows.Forms.Label
        Me.lbl_ValuesFrom = New System.Windows.Forms.Label
        Me.txt_DisplayName = New System.Windows.Forms.TextBox
        Me.lbl_DisplayName = New System.Windows.Forms.Label
        Me.lbl_NoneSelected = New System.Windows.Forms.Label
        Me.btn_Cancel = New System.Windows.Forms.Button
        Me.btn_OK = New System.Windows.Forms.Button
        Me.lbl_Saving = New System.Windows.Forms.Label
        Me.btn_Save = New System.Windows.Forms.ToolBarButton
        Me.tb_Divider2 = New System.Windows.Forms.ToolBarButton
        Me.grp_Operator.SuspendLayout()
        Me.SuspendLayout()
        '
        'lst_OperatorList
        '
        Me.lst_OperatorList.DisplayMember = "DisplayMember"
        Me.lst_OperatorList.Dock = System.Windows.Forms.DockStyle.Left
        Me.lst_OperatorList.IntegralHeight = False
        Me.lst_OperatorList.Location = New System.Drawing.Point(4, 28)
        Me.lst_OperatorList.Name = "lst_OperatorList"
        Me.lst_OperatorList.Size = New System.Drawing.Size(176, 280)
        Me.lst_OperatorList.TabIndex = 1
        Me.lst_OperatorList.ValueMember = "ValueMember"
        '
        'tb_ToolBar
        '
        Me.tb_ToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btn_NewOperator, Me.btn_DeleteOperator, Me.btn_CopyOperator, Me.tb_Divider, Me.btn_Schema, Me.btn_Global, Me.tb_Divider2, Me.btn_Save})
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
        'btn_NewOperator
        '
        Me.btn_NewOperator.ImageIndex = 0
        Me.btn_NewOperator.Text = "New"
        '
        'btn_DeleteOperator
        '
        Me.btn_DeleteOperator.ImageIndex = 1
        Me.btn_DeleteOperator.Text = "Delete"
        '
        'btn_CopyOperator
        '
        Me.btn_CopyOperator.ImageIndex = 2
        Me.btn_CopyOperator.Text = "Copy"
        '
        'tb_Divider
        '
        Me.tb_Divider.Enabled = False
        Me.tb_Divider.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btn_Schema
        '
        Me.btn_Schema.ImageIndex = 3
        Me.btn_Schema.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btn_Schema.Text = "Schema"
        '
        'btn_Global
        '
        Me.btn_Global.ImageIndex = 4
        Me.btn_Global.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.btn_Global.Text = "Global"
        '
        'iml_ButtonBar
        '
        Me.iml_ButtonBar.ImageSize = New System.Drawing.Size(16, 16)
        Me.iml_ButtonBar.ImageStream = CType(resources.GetObject("iml_ButtonBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.iml_ButtonBar.TransparentColor = System.Drawing.Color.Transparent
        '
        'grp_Operator
        '
        Me.grp_Operator.Controls.Add(Me.ckb_Global)
        Me.grp_Operator.Controls.Add(Me.clb_AppliesTo)
        Me.grp_Operator.Controls.Add(Me.txt_OperatorName)
        Me.grp_Operator.Controls.Add(Me.txt_DisplayTemplate)
        Me.grp_Operator.Controls.Add(Me.txt_SQLTemplate)
        Me.grp_Operator.Controls.Add(Me.lbl_OperatorName)
        Me.grp_Operator.Controls.Add(Me.lbl_DisplayTemplate)
        Me.grp_Operator.Controls.Add(Me.lbl_SQLTemplate)
        Me.grp_Operator.Controls.Add(Me.lbl_ValuesFrom)
        Me.grp_Operator.Controls.Add(Me.txt_DisplayName)
        Me.grp_Operator.Controls.Add(Me.lbl_DisplayName)
        Me.grp_Operator.Dock = System.Windows.Forms.DockStyle.Top
        Me.grp_Operator.Enabled = False
        Me.grp_Operator.Location = New System.Drawing.Point(180, 28)
        Me.grp_Operator.Name = "grp_Operator"
        Me.grp_Operator.Size = New System.Drawing.Size(354, 244)
        Me.grp_Operator.TabIndex = 2
        Me.grp_Operator.TabStop = False
        Me.grp_Operator.Text = "Operator Properties"
        '
        'ckb_Global
        '
        Me.ckb_Global.Location = New System.Drawing.Point(236, 18)
        Me.ckb_Global.Name = "ckb_Global"
        Me.ckb_Global.Size = New System.Drawing.Size(112, 24)
        Me.ckb_Global.TabIndex = 1
        Me.ckb_Global.Text = "Global Definition"
        '
        'clb_AppliesTo
        '
        Me.clb_AppliesTo.IntegralHeight = False
        Me.clb_AppliesTo.Location = New System.Drawing.Point(116, 136)
        Me.clb_AppliesTo.Name = "clb_AppliesTo"
        Me.clb_AppliesTo.Size = New System.Drawing.Size(232, 100)
        Me.clb_AppliesTo.TabIndex = 5
        '
        'txt_OperatorName
        '
        Me.txt_OperatorName.Location = New System.Drawing.Point(116, 20)
        Me.txt_OperatorName.Name = "txt_OperatorName"
        Me.txt_OperatorName.Size = New System.Drawing.Size(112, 20)
        Me.txt_OperatorName.TabIndex = 0
        Me.txt_OperatorName.Text = ""
        '
        'txt_DisplayTemplate
        '
        Me.txt_DisplayTemplate.Location = New System.Drawing.Point(116, 112)
        Me.txt_DisplayTemplate.Name = "txt_DisplayTemplate"
        Me.txt_DisplayTemplate.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_DisplayTemplate.Size = New System.Drawing.Size(232, 20)
        Me.txt_DisplayTemplate.TabIndex = 4
        Me.txt_DisplayTemplate.Text = ""
        '
        'txt_SQLTemplate
        '
        Me.txt_SQLTemplate.Location = New System.Drawing.Point(116, 68)
        Me.txt_SQLTemplate.Multiline = True
        Me.txt_SQLTemplate.Name = "txt_SQLTemplate"
        Me.txt_SQLTemplate.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_SQLTemplate.Size = New System.Drawing.Size(232, 40)
        Me.txt_SQLTemplate.TabIndex = 3
        Me.txt_SQLTemplate.Text = ""
        '
        'lbl_OperatorName
        '
        Me.lbl_OperatorName.Location = New System.Drawing.Point(4, 24)
        Me.lbl_OperatorName.Name = "lbl_OperatorName"
        Me.lbl_OperatorName.Size = New System.Drawing.Size(100, 16)
        Me.lbl_OperatorName.TabIndex = 6
        Me.lbl_OperatorName.Text = "Operator Name"
        '
        'lbl_DisplayTemplate
        '
        Me.lbl_DisplayTemplate.Location = New System.Drawing.Point(4, 112)
        Me.lbl_DisplayTemplate.Name = "lbl_DisplayTemplate"
        Me.lbl_DisplayTemplate.Size = New System.Drawing.Size(112, 20)
        Me.lbl_DisplayTemplate.TabIndex = 9
        Me.lbl_DisplayTemplate.Text = "Value Disp.Template"
        '
        'lbl_SQLTemplate
        '
        Me.lbl_SQLTemplate.Location = New System.Drawing.Point(4, 72)
        Me.lbl_SQLTemplate.Name = "lbl_SQLTemplate"
        Me.lbl_SQLTemplate.Size = New System.Drawing.Size(100, 16)
        Me.lbl_SQLTemplate.TabIndex = 8
        Me.lbl_SQLTemplate.Text = "SQL Template"
        '
        'lbl_ValuesFrom
        '
        Me.lbl_ValuesFrom.Location = New System.Drawing.Point(4, 140)
        Me.lbl_ValuesFrom.Name = "lbl_ValuesFrom"
        Me.lbl_ValuesFrom.Size = New System.Drawing.Size(108, 32)
        Me.lbl_ValuesFrom.TabIndex = 10
        Me.lbl_ValuesFrom.Text = "Operator Applies To"
        '
        'txt_DisplayName
        '
        Me.txt_DisplayName.Location = New System.Drawing.Point(116, 44)
        Me.txt_DisplayName.Name = "txt_DisplayName"
        Me.txt_DisplayName.Size = New System.Drawing.Size(232, 20)
        Me.txt_DisplayName.TabIndex = 2
        Me.txt_DisplayName.Text = ""
        '
        'lbl_DisplayName
        '
        Me.lbl_DisplayName.Location = New System.Drawing.Point(4, 48)
        Me.lbl_DisplayName.Name = "lbl_DisplayName"
        Me.lbl_DisplayName.Size = New System.Drawing.Size(100, 16)
        Me.lbl_DisplayName.TabIndex = 7
        Me.lbl_DisplayName.Text = "Display Name"
        '
        'lbl_NoneSelected
        '
        Me.lbl_NoneSelected.BackColor = System.Drawing.SystemColors.Window
        Me.lbl_NoneSelected.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_NoneSelected.Location = New System.Drawing.Point(12, 104)
        Me.lbl_NoneSelected.Name = "lbl_NoneSelected"
        Me.lbl_NoneSelected.Size = New System.Drawing.Size(160, 124)
        Me.lbl_NoneSelected.TabIndex = 5
        Me.lbl_NoneSelected.Text = "Press the 'Schema' and/or 'Global' tool bar buttons to display the desired list."
        Me.lbl_NoneSelected.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_NoneSelected.Visible = False
        '
        'btn_Cancel
        '
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(456, 280)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(76, 24)
        Me.btn_Cancel.TabIndex = 4
        Me.btn_Cancel.Text = "Cancel"
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(364, 280)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(76, 24)
        Me.btn_OK.TabIndex = 3
        Me.btn_OK.Text = "OK"
        '
        'lbl_Saving
        '
        Me.lbl_Saving.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Saving.Location = New System.Drawing.Point(180, 28)
        Me.lbl_Saving.Name = "lbl_Saving"
        Me.lbl_Saving.Size = New System.Drawing.Size(356, 248)
        Me.lbl_Saving.TabIndex = 6
        Me.lbl_Saving.Text = "Saving changes..."
        Me.lbl_Saving.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_Saving.Visible = False
        '
        'btn_Save
        '
        Me.btn_Save.ImageIndex = 5
        Me.btn_Save.Text = "Save"
        '
        'tb_Divider2
        '
        Me.tb_Divider2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'fComparisonType
        '
        Me.AcceptButton = Me.btn_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btn_Cancel
        Me.ClientSize = New System.Drawing.Size(538, 312)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.lbl_NoneSelected)
        Me.Controls.Add(Me.grp_Operator)
        Me.Controls.Add(Me.lst_OperatorList)
        Me.Controls.Add(Me.tb_ToolBar)
        Me.Controls.Add(Me.lbl_Saving)
        Me.DockPadding.Bottom = 4
        Me.DockPadding.Left = 4
        Me.DockPadding.Right = 4
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fComparisonType"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Comparison Operator Definition"
        Me.grp_Operator.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
