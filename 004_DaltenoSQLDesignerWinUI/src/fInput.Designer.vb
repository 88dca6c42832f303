Partial Class fInput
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

  Friend WithEvents grp_ConnectionString As System.Windows.Forms.GroupBox
  Friend WithEvents btn_OK As System.Windows.Forms.Button
  Friend WithEvents btn_Cancel As System.Windows.Forms.Button
  Friend WithEvents txt_Input As System.Windows.Forms.TextBox
  Friend WithEvents ckb_SaveSetting As System.Windows.Forms.CheckBox
  Friend WithEvents lbl_Input As System.Windows.Forms.LinkLabel
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fInput))
    Me.grp_ConnectionString = New System.Windows.Forms.GroupBox()
    Me.ckb_SaveSetting = New System.Windows.Forms.CheckBox()
    Me.btn_Cancel = New System.Windows.Forms.Button()
    Me.btn_OK = New System.Windows.Forms.Button()
    Me.txt_Input = New System.Windows.Forms.TextBox()
    Me.lbl_Input = New System.Windows.Forms.LinkLabel()
    Me.grp_ConnectionString.SuspendLayout()
    Me.SuspendLayout()
    '
    'grp_ConnectionString
    '
    Me.grp_ConnectionString.Controls.Add(Me.lbl_Input)
    Me.grp_ConnectionString.Controls.Add(Me.ckb_SaveSetting)
    Me.grp_ConnectionString.Controls.Add(Me.btn_Cancel)
    Me.grp_ConnectionString.Controls.Add(Me.btn_OK)
    Me.grp_ConnectionString.Controls.Add(Me.txt_Input)
    Me.grp_ConnectionString.Dock = System.Windows.Forms.DockStyle.Fill
    Me.grp_ConnectionString.Location = New System.Drawing.Point(4, 2)
    Me.grp_ConnectionString.Name = "grp_ConnectionString"
    Me.grp_ConnectionString.Size = New System.Drawing.Size(564, 136)
    Me.grp_ConnectionString.TabIndex = 0
    Me.grp_ConnectionString.TabStop = False
    '
    'ckb_SaveSetting
    '
    Me.ckb_SaveSetting.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.ckb_SaveSetting.Location = New System.Drawing.Point(120, 100)
    Me.ckb_SaveSetting.Name = "ckb_SaveSetting"
    Me.ckb_SaveSetting.Size = New System.Drawing.Size(248, 24)
    Me.ckb_SaveSetting.TabIndex = 4
    Me.ckb_SaveSetting.Text = "Save This Information in XML Settings File"
    Me.ckb_SaveSetting.Visible = False
    '
    'btn_Cancel
    '
    Me.btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btn_Cancel.Location = New System.Drawing.Point(476, 100)
    Me.btn_Cancel.Name = "btn_Cancel"
    Me.btn_Cancel.Size = New System.Drawing.Size(76, 28)
    Me.btn_Cancel.TabIndex = 3
    Me.btn_Cancel.Text = "Cancel"
    '
    'btn_OK
    '
    Me.btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btn_OK.Location = New System.Drawing.Point(384, 100)
    Me.btn_OK.Name = "btn_OK"
    Me.btn_OK.Size = New System.Drawing.Size(76, 28)
    Me.btn_OK.TabIndex = 2
    Me.btn_OK.Text = "OK"
    '
    'txt_Input
    '
    Me.txt_Input.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txt_Input.Location = New System.Drawing.Point(120, 28)
    Me.txt_Input.Multiline = True
    Me.txt_Input.Name = "txt_Input"
    Me.txt_Input.Size = New System.Drawing.Size(432, 64)
    Me.txt_Input.TabIndex = 1
    Me.txt_Input.Text = ""
    '
    'lbl_Input
    '
    Me.lbl_Input.LinkArea = New System.Windows.Forms.LinkArea(0, 0)
    Me.lbl_Input.Location = New System.Drawing.Point(8, 32)
    Me.lbl_Input.Name = "lbl_Input"
    Me.lbl_Input.Size = New System.Drawing.Size(108, 60)
    Me.lbl_Input.TabIndex = 5
    Me.lbl_Input.Text = "-"
    Me.lbl_Input.VisitedLinkColor = System.Drawing.Color.Blue
    '
    'fInput
    '
    Me.AcceptButton = Me.btn_OK
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.CancelButton = Me.btn_Cancel
    Me.ClientSize = New System.Drawing.Size(572, 142)
    Me.Controls.Add(Me.grp_ConnectionString)
    Me.DockPadding.Bottom = 4
    Me.DockPadding.Left = 4
    Me.DockPadding.Right = 4
    Me.DockPadding.Top = 2
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "fInput"
    Me.ShowInTaskbar = False
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "-"
    Me.grp_ConnectionString.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
