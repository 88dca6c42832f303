Partial Class fUserPromptSetup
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lbl_Prompt As System.Windows.Forms.Label
    Friend WithEvents grp As System.Windows.Forms.GroupBox
    Friend WithEvents txt_Prompt As System.Windows.Forms.TextBox
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fUserPromptSetup))
        Me.lbl_Prompt = New System.Windows.Forms.Label()
        Me.grp = New System.Windows.Forms.GroupBox()
        Me.txt_Prompt = New System.Windows.Forms.TextBox()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.grp.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_Prompt
        '
        Me.lbl_Prompt.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl_Prompt.Location = New System.Drawing.Point(3, 16)
        Me.lbl_Prompt.Name = "lbl_Prompt"
        Me.lbl_Prompt.Size = New System.Drawing.Size(408, 44)
        Me.lbl_Prompt.TabIndex = 1
        Me.lbl_Prompt.Text = "The user will be prompted to enter all values for this condition line. Please supp" & _
            "ly the 'Prompt Text' that will request user input at query run time:"
        Me.lbl_Prompt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'grp
        '
        Me.grp.Controls.Add(Me.txt_Prompt)
        Me.grp.Controls.Add(Me.lbl_Prompt)
        Me.grp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp.Location = New System.Drawing.Point(5, 0)
        Me.grp.Name = "grp"
        Me.grp.Size = New System.Drawing.Size(414, 86)
        Me.grp.TabIndex = 0
        Me.grp.TabStop = False
        '
        'txt_Prompt
        '
        Me.txt_Prompt.Dock = System.Windows.Forms.DockStyle.Top
        Me.txt_Prompt.Location = New System.Drawing.Point(3, 60)
        Me.txt_Prompt.Name = "txt_Prompt"
        Me.txt_Prompt.Size = New System.Drawing.Size(408, 20)
        Me.txt_Prompt.TabIndex = 0
        Me.txt_Prompt.Text = ""
        '
        'btn_Cancel
        '
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(344, 96)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(75, 24)
        Me.btn_Cancel.TabIndex = 2
        Me.btn_Cancel.Text = "Cancel"
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(260, 96)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 24)
        Me.btn_OK.TabIndex = 1
        Me.btn_OK.Text = "OK"
        '
        'fUserPromptSetup
        '
        Me.AcceptButton = Me.btn_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btn_Cancel
        Me.ClientSize = New System.Drawing.Size(424, 126)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.grp)
        Me.DockPadding.Bottom = 40
        Me.DockPadding.Left = 5
        Me.DockPadding.Right = 5
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fUserPromptSetup"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "User Prompt"
        Me.grp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
