Partial Class fViewSQL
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
    Friend WithEvents txt_SQL As System.Windows.Forms.TextBox
    Friend WithEvents btn_Close As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fViewSQL))
        Me.txt_SQL = New System.Windows.Forms.TextBox
        Me.btn_Close = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txt_SQL
        '
        Me.txt_SQL.AcceptsReturn = True
        Me.txt_SQL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txt_SQL.Location = New System.Drawing.Point(4, 4)
        Me.txt_SQL.Multiline = True
        Me.txt_SQL.Name = "txt_SQL"
        Me.txt_SQL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_SQL.Size = New System.Drawing.Size(434, 166)
        Me.txt_SQL.TabIndex = 0
        Me.txt_SQL.Text = ""
        '
        'btn_Close
        '
        Me.btn_Close.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btn_Close.Location = New System.Drawing.Point(183, 182)
        Me.btn_Close.Name = "btn_Close"
        Me.btn_Close.TabIndex = 1
        Me.btn_Close.Text = "Close"
        '
        'fViewSQL
        '
        Me.AcceptButton = Me.btn_Close
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(442, 216)
        Me.Controls.Add(Me.btn_Close)
        Me.Controls.Add(Me.txt_SQL)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(230, 170)
        Me.Name = "fViewSQL"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SQL"
        Me.ResumeLayout(False)

    End Sub

End Class
