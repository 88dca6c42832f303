Partial Class fRelationships
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

    Friend WithEvents dg_Fields As System.Windows.Forms.DataGrid
    Friend WithEvents chk_AllParent As System.Windows.Forms.CheckBox
    Friend WithEvents chk_AllChild As System.Windows.Forms.CheckBox
    Friend WithEvents JoinPic As uJoin
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents chk_Mandatory As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.dg_Fields = New System.Windows.Forms.DataGrid
        Me.chk_AllParent = New System.Windows.Forms.CheckBox
        Me.chk_AllChild = New System.Windows.Forms.CheckBox
        Me.JoinPic = New Dalteno.SQLDesigner.WinUI.uJoin
        Me.btn_OK = New System.Windows.Forms.Button
        Me.btn_Cancel = New System.Windows.Forms.Button
        Me.chk_Mandatory = New System.Windows.Forms.CheckBox
        CType(Me.dg_Fields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dg_Fields
        '
        Me.dg_Fields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dg_Fields.CaptionVisible = False
        Me.dg_Fields.DataMember = ""
        Me.dg_Fields.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dg_Fields.Location = New System.Drawing.Point(8, 8)
        Me.dg_Fields.Name = "dg_Fields"
        Me.dg_Fields.PreferredColumnWidth = 20
        Me.dg_Fields.RowHeadersVisible = False
        Me.dg_Fields.RowHeaderWidth = 15
        Me.dg_Fields.Size = New System.Drawing.Size(432, 112)
        Me.dg_Fields.TabIndex = 0
        '
        'chk_AllParent
        '
        Me.chk_AllParent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chk_AllParent.Location = New System.Drawing.Point(56, 128)
        Me.chk_AllParent.Name = "chk_AllParent"
        Me.chk_AllParent.Size = New System.Drawing.Size(272, 16)
        Me.chk_AllParent.TabIndex = 1
        Me.chk_AllParent.Text = "All rows from {0}"
        '
        'chk_AllChild
        '
        Me.chk_AllChild.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chk_AllChild.Location = New System.Drawing.Point(56, 152)
        Me.chk_AllChild.Name = "chk_AllChild"
        Me.chk_AllChild.Size = New System.Drawing.Size(272, 16)
        Me.chk_AllChild.TabIndex = 1
        Me.chk_AllChild.Text = "All rows from {0}"
        '
        'JoinPic
        '
        Me.JoinPic.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.JoinPic.BackColor = System.Drawing.SystemColors.Control
        Me.JoinPic.EnableContextMenu = False
        Me.JoinPic.JoinType = Dalteno.SQLDesigner.Engine.Common.joinType.Inner
        Me.JoinPic.Location = New System.Drawing.Point(24, 136)
        Me.JoinPic.Name = "JoinPic"
        Me.JoinPic.Size = New System.Drawing.Size(16, 16)
        Me.JoinPic.TabIndex = 2
        '
        'btn_OK
        '
        Me.btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_OK.Location = New System.Drawing.Point(340, 128)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(96, 24)
        Me.btn_OK.TabIndex = 3
        Me.btn_OK.Text = "&OK"
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(340, 160)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(96, 24)
        Me.btn_Cancel.TabIndex = 3
        Me.btn_Cancel.Text = "&Cancel"
        '
        'chk_Mandatory
        '
        Me.chk_Mandatory.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chk_Mandatory.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chk_Mandatory.Checked = True
        Me.chk_Mandatory.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk_Mandatory.Location = New System.Drawing.Point(56, 176)
        Me.chk_Mandatory.Name = "chk_Mandatory"
        Me.chk_Mandatory.Size = New System.Drawing.Size(272, 48)
        Me.chk_Mandatory.TabIndex = 4
        Me.chk_Mandatory.Text = "Always include join in SQL statement, even if not required for return set or crit" & _
            "eria fields."
        Me.chk_Mandatory.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'fRelationships
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(448, 230)
        Me.Controls.Add(Me.chk_Mandatory)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.JoinPic)
        Me.Controls.Add(Me.chk_AllParent)
        Me.Controls.Add(Me.dg_Fields)
        Me.Controls.Add(Me.chk_AllChild)
        Me.Controls.Add(Me.btn_Cancel)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(456, 800)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(456, 200)
        Me.Name = "fRelationships"
        Me.Text = "Relationship Editor"
        CType(Me.dg_Fields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
