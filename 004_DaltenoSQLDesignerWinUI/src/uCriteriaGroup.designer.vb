Partial Class uCriteriaGroup
    Inherits uGroupBase

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cm_GroupBehavior = New System.Windows.Forms.ContextMenu
        Me.cm_GroupBehavior_All = New System.Windows.Forms.MenuItem
        Me.cm_GroupBehavior_Any = New System.Windows.Forms.MenuItem
        Me.cm_Group_seperator = New System.Windows.Forms.MenuItem
        Me.cm_GroupBehavior_NotAll = New System.Windows.Forms.MenuItem
        Me.cm_GroupBehavior_NotAny = New System.Windows.Forms.MenuItem
        Me.pnl_Pad.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnl_Banner.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_Pad
        '
        Me.pnl_Pad.Name = "pnl_Pad"
        '
        'pic_GroupClose
        '
        Me.pic_GroupClose.Name = "pic_GroupClose"
        '
        'lnk_BannerText
        '
        Me.lnk_BannerText.Name = "lnk_BannerText"
        Me.lnk_BannerText.Size = New System.Drawing.Size(362, 15)
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(362, 0)
        Me.Panel2.Name = "Panel2"
        '
        'pic_Pad
        '
        Me.pic_Pad.Location = New System.Drawing.Point(0, 6)
        Me.pic_Pad.Name = "pic_Pad"
        Me.pic_Pad.Size = New System.Drawing.Size(17, 14)
        '
        'pnl_Indent
        '
        Me.pnl_Indent.Name = "pnl_Indent"
        '
        'pnlRowContainer
        '
        Me.pnlRowContainer.Name = "pnlRowContainer"
        Me.pnlRowContainer.Size = New System.Drawing.Size(362, 22)
        '
        'pnl_Banner
        '
        Me.pnl_Banner.DockPadding.Top = 1
        Me.pnl_Banner.Name = "pnl_Banner"
        Me.pnl_Banner.Size = New System.Drawing.Size(381, 16)
        '
        'Panel1
        '
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(381, 15)
        '
        'cm_GroupBehavior
        '
        Me.cm_GroupBehavior.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cm_GroupBehavior_All, Me.cm_GroupBehavior_Any, Me.cm_Group_seperator, Me.cm_GroupBehavior_NotAll, Me.cm_GroupBehavior_NotAny})
        '
        'cm_GroupBehavior_All
        '
        Me.cm_GroupBehavior_All.Index = 0
        Me.cm_GroupBehavior_All.Text = "all of the following"
        '
        'cm_GroupBehavior_Any
        '
        Me.cm_GroupBehavior_Any.Index = 1
        Me.cm_GroupBehavior_Any.Text = "any of the following"
        '
        'cm_Group_seperator
        '
        Me.cm_Group_seperator.Index = 2
        Me.cm_Group_seperator.Text = "-"
        '
        'cm_GroupBehavior_NotAll
        '
        Me.cm_GroupBehavior_NotAll.Index = 3
        Me.cm_GroupBehavior_NotAll.Text = "all of the following do not"
        '
        'cm_GroupBehavior_NotAny
        '
        Me.cm_GroupBehavior_NotAny.Index = 4
        Me.cm_GroupBehavior_NotAny.Text = "any of the following do not"
        '
        'uCriteriaGroup
        '
        Me.Name = "uCriteriaGroup"
        Me.Size = New System.Drawing.Size(400, 38)
        Me.pnl_Pad.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnl_Banner.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cm_GroupBehavior As System.Windows.Forms.ContextMenu
    Friend WithEvents cm_GroupBehavior_All As System.Windows.Forms.MenuItem
    Friend WithEvents cm_GroupBehavior_Any As System.Windows.Forms.MenuItem
    Friend WithEvents cm_Group_seperator As System.Windows.Forms.MenuItem
    Friend WithEvents cm_GroupBehavior_NotAll As System.Windows.Forms.MenuItem
    Friend WithEvents cm_GroupBehavior_NotAny As System.Windows.Forms.MenuItem

End Class
