Partial Class uReturnGroup
    Inherits Dalteno.SQLDesigner.WinUI.uGroupBase

    Friend WithEvents cm_Sort As Dalteno.SQLDesigner.WinUI.CommonUI.ContextMenuEx
    Friend WithEvents pnl_RGCommandArea As System.Windows.Forms.Panel
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cm_GroupBehavior As System.Windows.Forms.ContextMenu
    Friend WithEvents lnk_TopN As System.Windows.Forms.LinkLabel
    Friend WithEvents txt_topN As System.Windows.Forms.TextBox
    Friend WithEvents mnu_GroupBehaviour_All As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_GroupBehaviour_Distinct As System.Windows.Forms.MenuItem
    Friend WithEvents lbl_Limit As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cm_GroupBehavior = New System.Windows.Forms.ContextMenu
        Me.mnu_GroupBehaviour_All = New System.Windows.Forms.MenuItem
        Me.mnu_GroupBehaviour_Distinct = New System.Windows.Forms.MenuItem
        Me.lnk_TopN = New System.Windows.Forms.LinkLabel
        Me.lbl_Limit = New System.Windows.Forms.Label
        Me.txt_topN = New System.Windows.Forms.TextBox
        Me.pnl_RGCommandArea = New System.Windows.Forms.Panel
        Me.pnl_Banner.SuspendLayout()
        Me.pnl_Pad.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_Banner
        '
        Me.pnl_Banner.Size = New System.Drawing.Size(824, 16)
        '
        'lnk_BannerText
        '
        Me.lnk_BannerText.AutoSize = True
        Me.lnk_BannerText.Dock = System.Windows.Forms.DockStyle.Left
        Me.lnk_BannerText.LinkArea = New System.Windows.Forms.LinkArea(7, 3)
        Me.lnk_BannerText.Size = New System.Drawing.Size(67, 17)
        Me.lnk_BannerText.Text = "Return {0} ..."
        Me.lnk_BannerText.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnl_RGCommandArea)
        Me.Panel1.Controls.Add(Me.lbl_Limit)
        Me.Panel1.Controls.Add(Me.lnk_TopN)
        Me.Panel1.Controls.Add(Me.txt_topN)
        Me.Panel1.Size = New System.Drawing.Size(824, 15)
        Me.Panel1.Controls.SetChildIndex(Me.lnk_BannerText, 0)
        Me.Panel1.Controls.SetChildIndex(Me.Panel2, 0)
        Me.Panel1.Controls.SetChildIndex(Me.txt_topN, 0)
        Me.Panel1.Controls.SetChildIndex(Me.lnk_TopN, 0)
        Me.Panel1.Controls.SetChildIndex(Me.lbl_Limit, 0)
        Me.Panel1.Controls.SetChildIndex(Me.pnl_RGCommandArea, 0)
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(805, 0)
        Me.Panel2.Visible = False
        '
        'pnlRowContainer
        '
        Me.pnlRowContainer.Size = New System.Drawing.Size(805, 22)
        '
        'cm_GroupBehavior
        '
        Me.cm_GroupBehavior.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_GroupBehaviour_All, Me.mnu_GroupBehaviour_Distinct})
        '
        'mnu_GroupBehaviour_All
        '
        Me.mnu_GroupBehaviour_All.Index = 0
        Me.mnu_GroupBehaviour_All.Text = "All Rows"
        '
        'mnu_GroupBehaviour_Distinct
        '
        Me.mnu_GroupBehaviour_Distinct.Index = 1
        Me.mnu_GroupBehaviour_Distinct.Text = "Excluding Duplicate Rows"
        '
        'lnk_TopN
        '
        Me.lnk_TopN.AutoSize = True
        Me.lnk_TopN.BackColor = System.Drawing.Color.FloralWhite
        Me.lnk_TopN.Dock = System.Windows.Forms.DockStyle.Right
        Me.lnk_TopN.Location = New System.Drawing.Point(739, 0)
        Me.lnk_TopN.Name = "lnk_TopN"
        Me.lnk_TopN.Size = New System.Drawing.Size(18, 13)
        Me.lnk_TopN.TabIndex = 1
        Me.lnk_TopN.TabStop = True
        Me.lnk_TopN.Text = "All"
        '
        'lbl_Limit
        '
        Me.lbl_Limit.BackColor = System.Drawing.Color.FloralWhite
        Me.lbl_Limit.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbl_Limit.Location = New System.Drawing.Point(643, 0)
        Me.lbl_Limit.Name = "lbl_Limit"
        Me.lbl_Limit.Size = New System.Drawing.Size(96, 15)
        Me.lbl_Limit.TabIndex = 2
        Me.lbl_Limit.Text = "Limit # of rows to"
        '
        'txt_topN
        '
        Me.txt_topN.Dock = System.Windows.Forms.DockStyle.Right
        Me.txt_topN.Location = New System.Drawing.Point(757, 0)
        Me.txt_topN.MaxLength = 12
        Me.txt_topN.Name = "txt_topN"
        Me.txt_topN.Size = New System.Drawing.Size(48, 20)
        Me.txt_topN.TabIndex = 3
        Me.txt_topN.Visible = False
        '
        'pnl_RGCommandArea
        '
        Me.pnl_RGCommandArea.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnl_RGCommandArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_RGCommandArea.Location = New System.Drawing.Point(67, 0)
        Me.pnl_RGCommandArea.Name = "pnl_RGCommandArea"
        Me.pnl_RGCommandArea.Padding = New System.Windows.Forms.Padding(8, 0, 0, 0)
        Me.pnl_RGCommandArea.Size = New System.Drawing.Size(576, 15)
        Me.pnl_RGCommandArea.TabIndex = 4
        '
        'uReturnGroup
        '
        Me.Name = "uReturnGroup"
        Me.Size = New System.Drawing.Size(843, 38)
        Me.pnl_Banner.ResumeLayout(False)
        Me.pnl_Pad.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
