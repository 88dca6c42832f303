Imports System.ComponentModel
Imports Dalteno.SQLDesigner.Engine.Common
Imports Dalteno.SQLDesigner.Engine

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fNewExpField
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents grp_Field As System.Windows.Forms.GroupBox
	Friend WithEvents lbl_ColumnName As System.Windows.Forms.Label
	Friend WithEvents txt_ColumnName As System.Windows.Forms.TextBox
	Friend WithEvents lbl_DisplayName As System.Windows.Forms.Label
	Friend WithEvents txt_DisplayName As System.Windows.Forms.TextBox
	Friend WithEvents cbo_DataType As System.Windows.Forms.ComboBox
	Friend WithEvents lbl_DataType As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents txt_Expression As System.Windows.Forms.TextBox
	Friend WithEvents btn_OK As System.Windows.Forms.Button
	Friend WithEvents btn_Cancel As System.Windows.Forms.Button
	Friend WithEvents lbl_Table As System.Windows.Forms.Label
	Friend WithEvents cbo_Table As System.Windows.Forms.ComboBox
	Friend WithEvents ckb_AvailableInSelect As System.Windows.Forms.CheckBox
	Friend WithEvents ckb_AvailableInCriteria As System.Windows.Forms.CheckBox

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fNewExpField))
		Me.lbl_ColumnName = New System.Windows.Forms.Label()
		Me.txt_ColumnName = New System.Windows.Forms.TextBox()
		Me.grp_Field = New System.Windows.Forms.GroupBox()
		Me.ckb_AvailableInSelect = New System.Windows.Forms.CheckBox()
		Me.txt_Expression = New System.Windows.Forms.TextBox()
		Me.cbo_DataType = New System.Windows.Forms.ComboBox()
		Me.lbl_DisplayName = New System.Windows.Forms.Label()
		Me.txt_DisplayName = New System.Windows.Forms.TextBox()
		Me.lbl_DataType = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.lbl_Table = New System.Windows.Forms.Label()
		Me.cbo_Table = New System.Windows.Forms.ComboBox()
		Me.ckb_AvailableInCriteria = New System.Windows.Forms.CheckBox()
		Me.btn_OK = New System.Windows.Forms.Button()
		Me.btn_Cancel = New System.Windows.Forms.Button()
		Me.grp_Field.SuspendLayout()
		Me.SuspendLayout()
		'
		'lbl_ColumnName
		'
		Me.lbl_ColumnName.Location = New System.Drawing.Point(12, 44)
		Me.lbl_ColumnName.Name = "lbl_ColumnName"
		Me.lbl_ColumnName.Size = New System.Drawing.Size(100, 16)
		Me.lbl_ColumnName.TabIndex = 8
		Me.lbl_ColumnName.Text = "Field Name"
		'
		'txt_ColumnName
		'
		Me.txt_ColumnName.Location = New System.Drawing.Point(116, 40)
		Me.txt_ColumnName.Name = "txt_ColumnName"
		Me.txt_ColumnName.Size = New System.Drawing.Size(179, 20)
		Me.txt_ColumnName.TabIndex = 1
		Me.txt_ColumnName.Text = ""
		'
		'grp_Field
		'
		Me.grp_Field.Controls.Add(Me.ckb_AvailableInSelect)
		Me.grp_Field.Controls.Add(Me.txt_Expression)
		Me.grp_Field.Controls.Add(Me.cbo_DataType)
		Me.grp_Field.Controls.Add(Me.lbl_ColumnName)
		Me.grp_Field.Controls.Add(Me.txt_ColumnName)
		Me.grp_Field.Controls.Add(Me.lbl_DisplayName)
		Me.grp_Field.Controls.Add(Me.txt_DisplayName)
		Me.grp_Field.Controls.Add(Me.lbl_DataType)
		Me.grp_Field.Controls.Add(Me.Label1)
		Me.grp_Field.Controls.Add(Me.lbl_Table)
		Me.grp_Field.Controls.Add(Me.cbo_Table)
		Me.grp_Field.Controls.Add(Me.ckb_AvailableInCriteria)
		Me.grp_Field.Dock = System.Windows.Forms.DockStyle.Fill
		Me.grp_Field.Location = New System.Drawing.Point(4, 4)
		Me.grp_Field.Name = "grp_Field"
		Me.grp_Field.Size = New System.Drawing.Size(388, 261)
		Me.grp_Field.TabIndex = 0
		Me.grp_Field.TabStop = False
		'
		'ckb_AvailableInSelect
		'
		Me.ckb_AvailableInSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ckb_AvailableInSelect.Checked = True
		Me.ckb_AvailableInSelect.CheckState = System.Windows.Forms.CheckState.Checked
		Me.ckb_AvailableInSelect.Location = New System.Drawing.Point(116, 116)
		Me.ckb_AvailableInSelect.Name = "ckb_AvailableInSelect"
		Me.ckb_AvailableInSelect.Size = New System.Drawing.Size(260, 20)
		Me.ckb_AvailableInSelect.TabIndex = 4
		Me.ckb_AvailableInSelect.Text = "Available in Return Set Field Lists"
		'
		'txt_Expression
		'
		Me.txt_Expression.AcceptsReturn = True
		Me.txt_Expression.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txt_Expression.Location = New System.Drawing.Point(116, 160)
		Me.txt_Expression.Multiline = True
		Me.txt_Expression.Name = "txt_Expression"
		Me.txt_Expression.Size = New System.Drawing.Size(264, 92)
		Me.txt_Expression.TabIndex = 6
		Me.txt_Expression.Text = ""
		'
		'cbo_DataType
		'
		Me.cbo_DataType.Location = New System.Drawing.Point(116, 88)
		Me.cbo_DataType.Name = "cbo_DataType"
		Me.cbo_DataType.Size = New System.Drawing.Size(180, 21)
		Me.cbo_DataType.TabIndex = 3
		'
		'lbl_DisplayName
		'
		Me.lbl_DisplayName.Location = New System.Drawing.Point(12, 68)
		Me.lbl_DisplayName.Name = "lbl_DisplayName"
		Me.lbl_DisplayName.Size = New System.Drawing.Size(100, 16)
		Me.lbl_DisplayName.TabIndex = 9
		Me.lbl_DisplayName.Text = "Display Name"
		'
		'txt_DisplayName
		'
		Me.txt_DisplayName.Location = New System.Drawing.Point(116, 64)
		Me.txt_DisplayName.Name = "txt_DisplayName"
		Me.txt_DisplayName.Size = New System.Drawing.Size(179, 20)
		Me.txt_DisplayName.TabIndex = 2
		Me.txt_DisplayName.Text = ""
		'
		'lbl_DataType
		'
		Me.lbl_DataType.Location = New System.Drawing.Point(12, 92)
		Me.lbl_DataType.Name = "lbl_DataType"
		Me.lbl_DataType.Size = New System.Drawing.Size(100, 16)
		Me.lbl_DataType.TabIndex = 10
		Me.lbl_DataType.Text = "Field Data Type"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(12, 164)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(100, 16)
		Me.Label1.TabIndex = 11
		Me.Label1.Text = "Expression"
		'
		'lbl_Table
		'
		Me.lbl_Table.Location = New System.Drawing.Point(12, 20)
		Me.lbl_Table.Name = "lbl_Table"
		Me.lbl_Table.Size = New System.Drawing.Size(100, 16)
		Me.lbl_Table.TabIndex = 7
		Me.lbl_Table.Text = "Table:"
		'
		'cbo_Table
		'
		Me.cbo_Table.Location = New System.Drawing.Point(116, 16)
		Me.cbo_Table.Name = "cbo_Table"
		Me.cbo_Table.Size = New System.Drawing.Size(180, 21)
		Me.cbo_Table.TabIndex = 0
		'
		'ckb_AvailableInCriteria
		'
		Me.ckb_AvailableInCriteria.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ckb_AvailableInCriteria.Checked = True
		Me.ckb_AvailableInCriteria.CheckState = System.Windows.Forms.CheckState.Checked
		Me.ckb_AvailableInCriteria.Location = New System.Drawing.Point(116, 136)
		Me.ckb_AvailableInCriteria.Name = "ckb_AvailableInCriteria"
		Me.ckb_AvailableInCriteria.Size = New System.Drawing.Size(260, 20)
		Me.ckb_AvailableInCriteria.TabIndex = 5
		Me.ckb_AvailableInCriteria.Text = "Available in Criteria Field Lists"
		'
		'btn_OK
		'
		Me.btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btn_OK.Location = New System.Drawing.Point(232, 272)
		Me.btn_OK.Name = "btn_OK"
		Me.btn_OK.Size = New System.Drawing.Size(75, 28)
		Me.btn_OK.TabIndex = 1
		Me.btn_OK.Text = "OK"
		'
		'btn_Cancel
		'
		Me.btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btn_Cancel.Location = New System.Drawing.Point(316, 272)
		Me.btn_Cancel.Name = "btn_Cancel"
		Me.btn_Cancel.Size = New System.Drawing.Size(75, 28)
		Me.btn_Cancel.TabIndex = 2
		Me.btn_Cancel.Text = "Cancel"
		'
		'fNewExpField
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(396, 310)
		Me.Controls.Add(Me.btn_OK)
		Me.Controls.Add(Me.grp_Field)
		Me.Controls.Add(Me.btn_Cancel)
		Me.DockPadding.Bottom = 45
		Me.DockPadding.Left = 4
		Me.DockPadding.Right = 4
		Me.DockPadding.Top = 4
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "fNewExpField"
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Add New Field"
		Me.grp_Field.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
End Class
