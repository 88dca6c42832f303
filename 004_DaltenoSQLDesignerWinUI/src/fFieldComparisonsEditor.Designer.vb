Partial Class fFieldComparisonsEditor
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

    Friend WithEvents lbl_FieldInfo As System.Windows.Forms.Label
    Friend WithEvents grp As System.Windows.Forms.GroupBox
    Friend WithEvents lst_ComparisonTypes As System.Windows.Forms.CheckedListBox
    Friend WithEvents btn_Reset As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fFieldComparisonsEditor))
        Me.lbl_FieldInfo = New System.Windows.Forms.Label()
        Me.grp = New System.Windows.Forms.GroupBox()
        Me.lst_ComparisonTypes = New System.Windows.Forms.CheckedListBox()
        Me.btn_Reset = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.grp.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_FieldInfo
        '
        Me.lbl_FieldInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl_FieldInfo.Location = New System.Drawing.Point(4, 0)
        Me.lbl_FieldInfo.Name = "lbl_FieldInfo"
        Me.lbl_FieldInfo.Size = New System.Drawing.Size(244, 32)
        Me.lbl_FieldInfo.TabIndex = 0
        Me.lbl_FieldInfo.Text = "Choose the comparison types that you want made available for this field."
        Me.lbl_FieldInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grp
        '
        Me.grp.Controls.Add(Me.lst_ComparisonTypes)
        Me.grp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp.Location = New System.Drawing.Point(4, 32)
        Me.grp.Name = "grp"
        Me.grp.Size = New System.Drawing.Size(244, 241)
        Me.grp.TabIndex = 2
        Me.grp.TabStop = False
        Me.grp.Text = "Field Name"
        '
        'lst_ComparisonTypes
        '
        Me.lst_ComparisonTypes.CheckOnClick = True
        Me.lst_ComparisonTypes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lst_ComparisonTypes.IntegralHeight = False
        Me.lst_ComparisonTypes.Location = New System.Drawing.Point(3, 16)
        Me.lst_ComparisonTypes.Name = "lst_ComparisonTypes"
        Me.lst_ComparisonTypes.Size = New System.Drawing.Size(238, 222)
        Me.lst_ComparisonTypes.TabIndex = 0
        '
        'btn_Reset
        '
        Me.btn_Reset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Reset.Location = New System.Drawing.Point(168, 284)
        Me.btn_Reset.Name = "btn_Reset"
        Me.btn_Reset.Size = New System.Drawing.Size(75, 28)
        Me.btn_Reset.TabIndex = 3
        Me.btn_Reset.Text = "Defaults"
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btn_Cancel.Location = New System.Drawing.Point(88, 284)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(75, 28)
        Me.btn_Cancel.TabIndex = 4
        Me.btn_Cancel.Text = "Cancel"
        '
        'btn_OK
        '
        Me.btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_OK.Location = New System.Drawing.Point(8, 284)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 28)
        Me.btn_OK.TabIndex = 5
        Me.btn_OK.Text = "OK"
        '
        'fFieldComparisonsEditor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(252, 318)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_Reset)
        Me.Controls.Add(Me.grp)
        Me.Controls.Add(Me.lbl_FieldInfo)
        Me.DockPadding.Bottom = 45
        Me.DockPadding.Left = 4
        Me.DockPadding.Right = 4
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(256, 240)
        Me.Name = "fFieldComparisonsEditor"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Available Field Comparisons"
        Me.grp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
