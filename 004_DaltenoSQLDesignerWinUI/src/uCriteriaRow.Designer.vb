Partial Class uCriteriaRow
    Inherits uRowBase

#Region "Windows Form Designer generated code "
    'This call is required by the Windows Form Designer.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lnk_Field As System.Windows.Forms.LinkLabel
    Friend WithEvents lnk_Operator As System.Windows.Forms.LinkLabel
    Friend WithEvents mnuRowItem As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuRowItem_AddGroup As System.Windows.Forms.MenuItem
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents mnuRowItem_DeleteRow As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRowItem_Remove As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lnk_Field = New System.Windows.Forms.LinkLabel()
        Me.lnk_Operator = New System.Windows.Forms.LinkLabel()
        Me.mnuRowItem = New System.Windows.Forms.ContextMenu()
        Me.mnuRowItem_AddGroup = New System.Windows.Forms.MenuItem()
        Me.mnuRowItem_DeleteRow = New System.Windows.Forms.MenuItem()
        Me.mnuRowItem_Remove = New System.Windows.Forms.MenuItem()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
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
        Me.pnlRow.Controls.Add(Me.lnk_Operator)
        Me.pnlRow.Controls.Add(Me.lnk_Field)
        Me.pnlRow.DockPadding.Top = 2
        Me.pnlRow.Name = "pnlRow"
        Me.pnlRow.Size = New System.Drawing.Size(488, 18)
        Me.pnlRow.Controls.SetChildIndex(Me.pnlCommand, 0)
        Me.pnlRow.Controls.SetChildIndex(Me.lnk_Field, 0)
        Me.pnlRow.Controls.SetChildIndex(Me.lnk_Operator, 0)
        '
        'lnk_Field
        '
        Me.lnk_Field.AutoSize = True
        Me.lnk_Field.BackColor = System.Drawing.Color.Transparent
        Me.lnk_Field.Dock = System.Windows.Forms.DockStyle.Left
        Me.lnk_Field.Location = New System.Drawing.Point(19, 2)
        Me.lnk_Field.Name = "lnk_Field"
        Me.lnk_Field.Size = New System.Drawing.Size(63, 16)
        Me.lnk_Field.TabIndex = 1
        Me.lnk_Field.TabStop = True
        Me.lnk_Field.Text = "Select Field"
        '
        'lnk_Operator
        '
        Me.lnk_Operator.AutoSize = True
        Me.lnk_Operator.BackColor = System.Drawing.Color.Transparent
        Me.lnk_Operator.Dock = System.Windows.Forms.DockStyle.Left
        Me.lnk_Operator.Location = New System.Drawing.Point(82, 2)
        Me.lnk_Operator.Name = "lnk_Operator"
        Me.lnk_Operator.Size = New System.Drawing.Size(83, 16)
        Me.lnk_Operator.TabIndex = 2
        Me.lnk_Operator.TabStop = True
        Me.lnk_Operator.Text = "Select Operator"
        '
        'mnuRowItem
        '
        Me.mnuRowItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRowItem_AddGroup, Me.mnuRowItem_DeleteRow, Me.mnuRowItem_Remove})
        '
        'mnuRowItem_AddGroup
        '
        Me.mnuRowItem_AddGroup.Index = 0
        Me.mnuRowItem_AddGroup.Text = "Place in New Group"
        '
        'mnuRowItem_DeleteRow
        '
        Me.mnuRowItem_DeleteRow.Index = 1
        Me.mnuRowItem_DeleteRow.Text = "Delete Row"
        '
        'mnuRowItem_Remove
        '
        Me.mnuRowItem_Remove.Index = 2
        Me.mnuRowItem_Remove.Text = "Remove From Group"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(40, 8)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(64, 16)
        Me.LinkLabel1.TabIndex = 1
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "LinkLabel1"
        '
        'uCriteriaRow
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Name = "uCriteriaRow"
        Me.Size = New System.Drawing.Size(488, 18)
        Me.pnlRow.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

End Class
