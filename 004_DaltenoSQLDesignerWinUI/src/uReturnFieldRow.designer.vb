Partial Class uReturnFieldRow
    Inherits Dalteno.SQLDesigner.WinUI.uRowBase

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lnk_Field As System.Windows.Forms.LinkLabel
    Friend WithEvents lnk_Sort As System.Windows.Forms.LinkLabel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents pnl_Drag As System.Windows.Forms.Panel
    Friend WithEvents cmRowMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents cmRowMenu_DeleteRow As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lnk_Field = New System.Windows.Forms.LinkLabel()
        Me.lnk_Sort = New System.Windows.Forms.LinkLabel()
        Me.pnl_Drag = New System.Windows.Forms.Panel()
        Me.cmRowMenu = New System.Windows.Forms.ContextMenu()
        Me.cmRowMenu_DeleteRow = New System.Windows.Forms.MenuItem()
        Me.pnlRow.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCommand
        '
        Me.pnlCommand.Name = "pnlCommand"
        Me.pnlCommand.Size = New System.Drawing.Size(19, 16)
        '
        'pnlRow
        '
        Me.pnlRow.Controls.Add(Me.pnl_Drag)
        Me.pnlRow.Controls.Add(Me.lnk_Sort)
        Me.pnlRow.Controls.Add(Me.lnk_Field)
        Me.pnlRow.DockPadding.Top = 2
        Me.pnlRow.Name = "pnlRow"
        Me.pnlRow.Size = New System.Drawing.Size(488, 18)
        Me.pnlRow.Controls.SetChildIndex(Me.pnlCommand, 0)
        Me.pnlRow.Controls.SetChildIndex(Me.lnk_Field, 0)
        Me.pnlRow.Controls.SetChildIndex(Me.lnk_Sort, 0)
        Me.pnlRow.Controls.SetChildIndex(Me.pnl_Drag, 0)
        '
        'lnk_Field
        '
        Me.lnk_Field.AutoSize = True
        Me.lnk_Field.Dock = System.Windows.Forms.DockStyle.Left
        Me.lnk_Field.Location = New System.Drawing.Point(19, 2)
        Me.lnk_Field.Name = "lnk_Field"
        Me.lnk_Field.Size = New System.Drawing.Size(66, 16)
        Me.lnk_Field.TabIndex = 1
        Me.lnk_Field.TabStop = True
        Me.lnk_Field.Text = "Select Field "
        '
        'lnk_Sort
        '
        Me.lnk_Sort.AutoSize = True
        Me.lnk_Sort.Dock = System.Windows.Forms.DockStyle.Left
        Me.lnk_Sort.Location = New System.Drawing.Point(85, 2)
        Me.lnk_Sort.Name = "lnk_Sort"
        Me.lnk_Sort.Size = New System.Drawing.Size(58, 16)
        Me.lnk_Sort.TabIndex = 2
        Me.lnk_Sort.TabStop = True
        Me.lnk_Sort.Text = "Not Sorted"
        '
        'pnl_Drag
        '
        Me.pnl_Drag.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnl_Drag.BackColor = System.Drawing.Color.Black
        Me.pnl_Drag.Cursor = System.Windows.Forms.Cursors.HSplit
        Me.pnl_Drag.Location = New System.Drawing.Point(464, 8)
        Me.pnl_Drag.Name = "pnl_Drag"
        Me.pnl_Drag.Size = New System.Drawing.Size(16, 3)
        Me.pnl_Drag.TabIndex = 3
        '
        'cmRowMenu
        '
        Me.cmRowMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmRowMenu_DeleteRow})
        '
        'cmRowMenu_DeleteRow
        '
        Me.cmRowMenu_DeleteRow.Index = 0
        Me.cmRowMenu_DeleteRow.Text = "Delete Row"
        '
        'uReturnFieldRow
        '
        Me.Name = "uReturnFieldRow"
        Me.Size = New System.Drawing.Size(488, 18)
        Me.pnlRow.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub

End Class
