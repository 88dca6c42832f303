<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSchemaProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fSchemaProperties))
        Me.grp_SchemaProperties = New System.Windows.Forms.GroupBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.rad_Alias_UseDisplay = New System.Windows.Forms.RadioButton
        Me.rad_Alias_UseActual = New System.Windows.Forms.RadioButton
        Me.pnl_ListTypeGroup = New System.Windows.Forms.Panel
        Me.rad_FieldsCascade = New System.Windows.Forms.RadioButton
        Me.rad_FlatList = New System.Windows.Forms.RadioButton
        Me.rad_GroupList = New System.Windows.Forms.RadioButton
        Me.btn_Cancel = New System.Windows.Forms.Button
        Me.btn_OK = New System.Windows.Forms.Button
        Me.txt_SchemaName = New System.Windows.Forms.TextBox
        Me.lbl_SchemaName = New System.Windows.Forms.Label
        Me.txt_SchemaGUID = New System.Windows.Forms.TextBox
        Me.lbl_SchemaGUID = New System.Windows.Forms.Label
        Me.txt_SchemaVersion = New System.Windows.Forms.TextBox
        Me.lbl_SchemaVersion = New System.Windows.Forms.Label
        Me.lbl_SchemaFieldType = New System.Windows.Forms.Label
        Me.lbl_DefaultFieldAlias = New System.Windows.Forms.Label
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.chk_SchemaForceUnicode = New System.Windows.Forms.CheckBox
        Me.grp_SchemaProperties.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnl_ListTypeGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'grp_SchemaProperties
        '
        Me.grp_SchemaProperties.Controls.Add(Me.chk_SchemaForceUnicode)
        Me.grp_SchemaProperties.Controls.Add(Me.Panel1)
        Me.grp_SchemaProperties.Controls.Add(Me.pnl_ListTypeGroup)
        Me.grp_SchemaProperties.Controls.Add(Me.btn_Cancel)
        Me.grp_SchemaProperties.Controls.Add(Me.btn_OK)
        Me.grp_SchemaProperties.Controls.Add(Me.txt_SchemaName)
        Me.grp_SchemaProperties.Controls.Add(Me.lbl_SchemaName)
        Me.grp_SchemaProperties.Controls.Add(Me.txt_SchemaGUID)
        Me.grp_SchemaProperties.Controls.Add(Me.lbl_SchemaGUID)
        Me.grp_SchemaProperties.Controls.Add(Me.txt_SchemaVersion)
        Me.grp_SchemaProperties.Controls.Add(Me.lbl_SchemaVersion)
        Me.grp_SchemaProperties.Controls.Add(Me.lbl_SchemaFieldType)
        Me.grp_SchemaProperties.Controls.Add(Me.lbl_DefaultFieldAlias)
        Me.grp_SchemaProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_SchemaProperties.Location = New System.Drawing.Point(4, 2)
        Me.grp_SchemaProperties.Name = "grp_SchemaProperties"
        Me.grp_SchemaProperties.Size = New System.Drawing.Size(428, 278)
        Me.grp_SchemaProperties.TabIndex = 0
        Me.grp_SchemaProperties.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rad_Alias_UseDisplay)
        Me.Panel1.Controls.Add(Me.rad_Alias_UseActual)
        Me.Panel1.Location = New System.Drawing.Point(140, 156)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(280, 48)
        Me.Panel1.TabIndex = 4
        '
        'rad_Alias_UseDisplay
        '
        Me.rad_Alias_UseDisplay.Location = New System.Drawing.Point(4, 24)
        Me.rad_Alias_UseDisplay.Name = "rad_Alias_UseDisplay"
        Me.rad_Alias_UseDisplay.Size = New System.Drawing.Size(152, 16)
        Me.rad_Alias_UseDisplay.TabIndex = 1
        Me.rad_Alias_UseDisplay.Text = "Use Display Names"
        '
        'rad_Alias_UseActual
        '
        Me.rad_Alias_UseActual.Checked = True
        Me.rad_Alias_UseActual.Location = New System.Drawing.Point(4, 4)
        Me.rad_Alias_UseActual.Name = "rad_Alias_UseActual"
        Me.rad_Alias_UseActual.Size = New System.Drawing.Size(116, 16)
        Me.rad_Alias_UseActual.TabIndex = 0
        Me.rad_Alias_UseActual.TabStop = True
        Me.rad_Alias_UseActual.Text = "Use Actual Names"
        '
        'pnl_ListTypeGroup
        '
        Me.pnl_ListTypeGroup.Controls.Add(Me.rad_FieldsCascade)
        Me.pnl_ListTypeGroup.Controls.Add(Me.rad_FlatList)
        Me.pnl_ListTypeGroup.Controls.Add(Me.rad_GroupList)
        Me.pnl_ListTypeGroup.Location = New System.Drawing.Point(140, 92)
        Me.pnl_ListTypeGroup.Name = "pnl_ListTypeGroup"
        Me.pnl_ListTypeGroup.Size = New System.Drawing.Size(252, 60)
        Me.pnl_ListTypeGroup.TabIndex = 3
        '
        'rad_FieldsCascade
        '
        Me.rad_FieldsCascade.Checked = True
        Me.rad_FieldsCascade.Location = New System.Drawing.Point(4, 0)
        Me.rad_FieldsCascade.Name = "rad_FieldsCascade"
        Me.rad_FieldsCascade.Size = New System.Drawing.Size(104, 24)
        Me.rad_FieldsCascade.TabIndex = 0
        Me.rad_FieldsCascade.TabStop = True
        Me.rad_FieldsCascade.Text = "Cascading List"
        '
        'rad_FlatList
        '
        Me.rad_FlatList.Location = New System.Drawing.Point(4, 20)
        Me.rad_FlatList.Name = "rad_FlatList"
        Me.rad_FlatList.Size = New System.Drawing.Size(124, 20)
        Me.rad_FlatList.TabIndex = 1
        Me.rad_FlatList.Text = "Flat List of Tables"
        '
        'rad_GroupList
        '
        Me.rad_GroupList.Location = New System.Drawing.Point(4, 40)
        Me.rad_GroupList.Name = "rad_GroupList"
        Me.rad_GroupList.Size = New System.Drawing.Size(124, 20)
        Me.rad_GroupList.TabIndex = 1
        Me.rad_GroupList.Text = "Display In Groups"
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Cancel.Location = New System.Drawing.Point(340, 248)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.btn_Cancel.TabIndex = 6
        Me.btn_Cancel.Text = "Cancel"
        '
        'btn_OK
        '
        Me.btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_OK.Location = New System.Drawing.Point(252, 248)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 23)
        Me.btn_OK.TabIndex = 5
        Me.btn_OK.Text = "OK"
        '
        'txt_SchemaName
        '
        Me.txt_SchemaName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_SchemaName.Location = New System.Drawing.Point(144, 20)
        Me.txt_SchemaName.Name = "txt_SchemaName"
        Me.txt_SchemaName.Size = New System.Drawing.Size(276, 20)
        Me.txt_SchemaName.TabIndex = 0
        '
        'lbl_SchemaName
        '
        Me.lbl_SchemaName.Location = New System.Drawing.Point(12, 24)
        Me.lbl_SchemaName.Name = "lbl_SchemaName"
        Me.lbl_SchemaName.Size = New System.Drawing.Size(128, 16)
        Me.lbl_SchemaName.TabIndex = 7
        Me.lbl_SchemaName.Text = "Schema Name"
        '
        'txt_SchemaGUID
        '
        Me.txt_SchemaGUID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_SchemaGUID.Location = New System.Drawing.Point(144, 44)
        Me.txt_SchemaGUID.Name = "txt_SchemaGUID"
        Me.txt_SchemaGUID.Size = New System.Drawing.Size(276, 20)
        Me.txt_SchemaGUID.TabIndex = 1
        '
        'lbl_SchemaGUID
        '
        Me.lbl_SchemaGUID.Location = New System.Drawing.Point(12, 48)
        Me.lbl_SchemaGUID.Name = "lbl_SchemaGUID"
        Me.lbl_SchemaGUID.Size = New System.Drawing.Size(128, 16)
        Me.lbl_SchemaGUID.TabIndex = 8
        Me.lbl_SchemaGUID.Text = "Schema GUID"
        '
        'txt_SchemaVersion
        '
        Me.txt_SchemaVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_SchemaVersion.Location = New System.Drawing.Point(144, 68)
        Me.txt_SchemaVersion.Name = "txt_SchemaVersion"
        Me.txt_SchemaVersion.Size = New System.Drawing.Size(64, 20)
        Me.txt_SchemaVersion.TabIndex = 2
        '
        'lbl_SchemaVersion
        '
        Me.lbl_SchemaVersion.Location = New System.Drawing.Point(12, 72)
        Me.lbl_SchemaVersion.Name = "lbl_SchemaVersion"
        Me.lbl_SchemaVersion.Size = New System.Drawing.Size(128, 16)
        Me.lbl_SchemaVersion.TabIndex = 9
        Me.lbl_SchemaVersion.Text = "Schema Version"
        '
        'lbl_SchemaFieldType
        '
        Me.lbl_SchemaFieldType.Location = New System.Drawing.Point(12, 96)
        Me.lbl_SchemaFieldType.Name = "lbl_SchemaFieldType"
        Me.lbl_SchemaFieldType.Size = New System.Drawing.Size(128, 16)
        Me.lbl_SchemaFieldType.TabIndex = 10
        Me.lbl_SchemaFieldType.Text = "Schema Field List"
        '
        'lbl_DefaultFieldAlias
        '
        Me.lbl_DefaultFieldAlias.Location = New System.Drawing.Point(12, 160)
        Me.lbl_DefaultFieldAlias.Name = "lbl_DefaultFieldAlias"
        Me.lbl_DefaultFieldAlias.Size = New System.Drawing.Size(128, 44)
        Me.lbl_DefaultFieldAlias.TabIndex = 11
        Me.lbl_DefaultFieldAlias.Text = "Default Alias Names       (for columns and tables in return set)"
        Me.tt.SetToolTip(Me.lbl_DefaultFieldAlias, "If a column does not have an alias defined, this value will be applied to the colu" & _
                "mn for return set names.")
        '
        'chk_SchemaForceUnicode
        '
        Me.chk_SchemaForceUnicode.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chk_SchemaForceUnicode.Location = New System.Drawing.Point(12, 212)
        Me.chk_SchemaForceUnicode.Name = "chk_SchemaForceUnicode"
        Me.chk_SchemaForceUnicode.Size = New System.Drawing.Size(145, 36)
        Me.chk_SchemaForceUnicode.TabIndex = 12
        Me.chk_SchemaForceUnicode.Text = "All string fields should be unicode strings"
        Me.chk_SchemaForceUnicode.UseVisualStyleBackColor = True
        '
        'fSchemaProperties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(436, 284)
        Me.Controls.Add(Me.grp_SchemaProperties)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fSchemaProperties"
        Me.Padding = New System.Windows.Forms.Padding(4, 2, 4, 4)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Schema Properties"
        Me.grp_SchemaProperties.ResumeLayout(False)
        Me.grp_SchemaProperties.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.pnl_ListTypeGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grp_SchemaProperties As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_SchemaName As System.Windows.Forms.Label
    Friend WithEvents txt_SchemaName As System.Windows.Forms.TextBox
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents txt_SchemaGUID As System.Windows.Forms.TextBox
    Friend WithEvents lbl_SchemaGUID As System.Windows.Forms.Label
    Friend WithEvents txt_SchemaVersion As System.Windows.Forms.TextBox
    Friend WithEvents lbl_SchemaVersion As System.Windows.Forms.Label
    Friend WithEvents lbl_SchemaFieldType As System.Windows.Forms.Label
    Friend WithEvents rad_FieldsCascade As System.Windows.Forms.RadioButton
    Friend WithEvents rad_FlatList As System.Windows.Forms.RadioButton
    Friend WithEvents rad_Alias_UseActual As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_DefaultFieldAlias As System.Windows.Forms.Label
    Friend WithEvents rad_Alias_UseDisplay As System.Windows.Forms.RadioButton
    Friend WithEvents pnl_ListTypeGroup As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rad_GroupList As System.Windows.Forms.RadioButton
    Friend WithEvents chk_SchemaForceUnicode As System.Windows.Forms.CheckBox
    Friend WithEvents tt As System.Windows.Forms.ToolTip
End Class
