Partial Class fTextEdit
    Inherits fEditorBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents txt_Value As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txt_Value = New System.Windows.Forms.TextBox
        Me.btn_OK = New System.Windows.Forms.Button
        Me.btn_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txt_Value
        '
        Me.txt_Value.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.txt_Value.Location = New System.Drawing.Point(8, 8)
        Me.txt_Value.Multiline = True
        Me.txt_Value.Name = "txt_Value"
        Me.txt_Value.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_Value.Size = New System.Drawing.Size(464, 104)
        Me.txt_Value.TabIndex = 0
        Me.txt_Value.Text = ""
        '
        'btn_OK
        '
        Me.btn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btn_OK.Location = New System.Drawing.Point(312, 120)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(72, 24)
        Me.btn_OK.TabIndex = 1
        Me.btn_OK.Text = "&OK"
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Cancel.Location = New System.Drawing.Point(400, 120)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(72, 24)
        Me.btn_Cancel.TabIndex = 2
        Me.btn_Cancel.Text = "&Cancel"
        '
        'fTextEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btn_Cancel
        Me.ClientSize = New System.Drawing.Size(480, 150)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.txt_Value)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Name = "fTextEdit"
        Me.Text = "Text Editor"
        Me.ResumeLayout(False)

    End Sub

End Class
