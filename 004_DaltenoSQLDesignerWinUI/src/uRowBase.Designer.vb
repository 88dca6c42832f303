<Global.System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Partial Class uRowBase
    Inherits System.Windows.Forms.UserControl

    'Control overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Protected Friend WithEvents pnlCommand As System.Windows.Forms.Panel
    Private components As System.ComponentModel.IContainer
    '  NOTE: The following procedure is required by the Windows Form Designer
    '  It can be modified using the Windows Form Designer.  
    '  Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(uRowBase))
        Me.pnlCommand = New System.Windows.Forms.Panel
        Me.pic_Pad = New Dalteno.SQLDesigner.WinUI.uPicBox
        Me.pnlRow = New System.Windows.Forms.Panel
        Me.pnlCommand.SuspendLayout()
        Me.pnlRow.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCommand
        '
        Me.pnlCommand.BackColor = System.Drawing.Color.Transparent
        Me.pnlCommand.Controls.Add(Me.pic_Pad)
        Me.pnlCommand.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlCommand.Location = New System.Drawing.Point(0, 2)
        Me.pnlCommand.Name = "pnlCommand"
        Me.pnlCommand.Size = New System.Drawing.Size(19, 14)
        Me.pnlCommand.TabIndex = 0
        '
        'pic_Pad
        '
        Me.pic_Pad.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pic_Pad.BackgroundImage = CType(resources.GetObject("pic_Pad.BackgroundImage"), System.Drawing.Image)
        Me.pic_Pad.Location = New System.Drawing.Point(2, 1)
        Me.pic_Pad.Name = "pic_Pad"
        Me.pic_Pad.Size = New System.Drawing.Size(14, 14)
        Me.pic_Pad.TabIndex = 0
        '
        'pnlRow
        '
        Me.pnlRow.Controls.Add(Me.pnlCommand)
        Me.pnlRow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRow.DockPadding.Top = 2
        Me.pnlRow.Location = New System.Drawing.Point(0, 0)
        Me.pnlRow.Name = "pnlRow"
        Me.pnlRow.Size = New System.Drawing.Size(488, 16)
        Me.pnlRow.TabIndex = 4
        '
        'uRowBase
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.pnlRow)
        Me.Name = "uRowBase"
        Me.Size = New System.Drawing.Size(488, 16)
        Me.pnlCommand.ResumeLayout(False)
        Me.pnlRow.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected Friend WithEvents pnlRow As System.Windows.Forms.Panel
    Friend WithEvents pic_Pad As Dalteno.SQLDesigner.WinUI.uPicBox

End Class
