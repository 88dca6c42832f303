Imports System.ComponentModel

Partial Class uPromptValueEntry
    Inherits System.Windows.Forms.UserControl
#Region " Windows Form Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents pnl_ValuesArea As System.Windows.Forms.Panel
    Friend WithEvents lbl_GroupPrompt As System.Windows.Forms.Label
    Friend WithEvents pnl_Bottom As System.Windows.Forms.Panel
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnl_ValuesArea = New System.Windows.Forms.Panel
        Me.lbl_GroupPrompt = New System.Windows.Forms.Label
        Me.pnl_Bottom = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'pnl_ValuesArea
        '
        Me.pnl_ValuesArea.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_ValuesArea.Location = New System.Drawing.Point(0, 26)
        Me.pnl_ValuesArea.Name = "pnl_ValuesArea"
        Me.pnl_ValuesArea.Size = New System.Drawing.Size(548, 22)
        Me.pnl_ValuesArea.TabIndex = 1
        '
        'lbl_GroupPrompt
        '
        Me.lbl_GroupPrompt.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl_GroupPrompt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_GroupPrompt.Location = New System.Drawing.Point(0, 0)
        Me.lbl_GroupPrompt.Name = "lbl_GroupPrompt"
        Me.lbl_GroupPrompt.Size = New System.Drawing.Size(548, 26)
        Me.lbl_GroupPrompt.TabIndex = 0
        Me.lbl_GroupPrompt.Text = "Please supply..."
        Me.lbl_GroupPrompt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnl_Bottom
        '
        Me.pnl_Bottom.BackColor = System.Drawing.SystemColors.WindowFrame
        Me.pnl_Bottom.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Bottom.Location = New System.Drawing.Point(0, 48)
        Me.pnl_Bottom.Name = "pnl_Bottom"
        Me.pnl_Bottom.Size = New System.Drawing.Size(548, 2)
        Me.pnl_Bottom.TabIndex = 2
        '
        'uPromptValueEntry
        '
        Me.Controls.Add(Me.pnl_Bottom)
        Me.Controls.Add(Me.pnl_ValuesArea)
        Me.Controls.Add(Me.lbl_GroupPrompt)
        Me.Name = "uPromptValueEntry"
        Me.Size = New System.Drawing.Size(548, 52)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
