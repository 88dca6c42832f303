Partial Class uGroupBase
    Inherits System.Windows.Forms.UserControl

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

    Friend WithEvents pnl_GroupThickTopBorder As System.Windows.Forms.Panel
    Protected Friend WithEvents pnl_Banner As System.Windows.Forms.Panel
    Protected Friend WithEvents pnl_Indent As System.Windows.Forms.Panel
    Protected Friend WithEvents pnl_Pad As System.Windows.Forms.Panel
    Protected Friend WithEvents lnk_BannerText As System.Windows.Forms.LinkLabel
    Protected Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Protected Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Protected Friend WithEvents pic_GroupClose As uPicBox
    Protected Friend WithEvents pic_Pad As uPicBox
    Protected Friend WithEvents pnlRowContainer As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uGroupBase))
        Me.pnl_Indent = New System.Windows.Forms.Panel()
        Me.pnl_Banner = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lnk_BannerText = New System.Windows.Forms.LinkLabel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.pic_GroupClose = New Dalteno.SQLDesigner.WinUI.uPicBox()
        Me.pnl_Pad = New System.Windows.Forms.Panel()
        Me.pic_Pad = New Dalteno.SQLDesigner.WinUI.uPicBox()
        Me.pnlRowContainer = New System.Windows.Forms.Panel()
        Me.pnl_GroupThickTopBorder = New System.Windows.Forms.Panel()
        Me.pnl_Banner.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnl_Pad.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_Indent
        '
        Me.pnl_Indent.BackColor = System.Drawing.SystemColors.Control
        Me.pnl_Indent.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Indent.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Indent.Name = "pnl_Indent"
        Me.pnl_Indent.Size = New System.Drawing.Size(19, 38)
        Me.pnl_Indent.TabIndex = 1
        '
        'pnl_Banner
        '
        Me.pnl_Banner.BackColor = System.Drawing.Color.Black
        Me.pnl_Banner.Controls.Add(Me.Panel1)
        Me.pnl_Banner.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Banner.Location = New System.Drawing.Point(19, 0)
        Me.pnl_Banner.Name = "pnl_Banner"
        Me.pnl_Banner.Padding = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.pnl_Banner.Size = New System.Drawing.Size(525, 16)
        Me.pnl_Banner.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FloralWhite
        Me.Panel1.Controls.Add(Me.lnk_BannerText)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 1)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(525, 15)
        Me.Panel1.TabIndex = 0
        '
        'lnk_BannerText
        '
        Me.lnk_BannerText.BackColor = System.Drawing.Color.FloralWhite
        Me.lnk_BannerText.Dock = System.Windows.Forms.DockStyle.Top
        Me.lnk_BannerText.LinkArea = New System.Windows.Forms.LinkArea(21, 3)
        Me.lnk_BannerText.Location = New System.Drawing.Point(0, 0)
        Me.lnk_BannerText.Name = "lnk_BannerText"
        Me.lnk_BannerText.Size = New System.Drawing.Size(506, 15)
        Me.lnk_BannerText.TabIndex = 0
        Me.lnk_BannerText.TabStop = True
        Me.lnk_BannerText.Text = "Choose records where {0} of the following apply"
        Me.lnk_BannerText.UseCompatibleTextRendering = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.pic_GroupClose)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(506, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(19, 15)
        Me.Panel2.TabIndex = 0
        '
        'pic_GroupClose
        '
        Me.pic_GroupClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pic_GroupClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pic_GroupClose.BackgroundImage = CType(resources.GetObject("pic_GroupClose.BackgroundImage"), System.Drawing.Image)
        Me.pic_GroupClose.Location = New System.Drawing.Point(3, 0)
        Me.pic_GroupClose.MaxSize = New System.Drawing.Size(0, 0)
        Me.pic_GroupClose.Name = "pic_GroupClose"
        Me.pic_GroupClose.Size = New System.Drawing.Size(14, 14)
        Me.pic_GroupClose.TabIndex = 1
        '
        'pnl_Pad
        '
        Me.pnl_Pad.Controls.Add(Me.pic_Pad)
        Me.pnl_Pad.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Pad.Location = New System.Drawing.Point(19, 16)
        Me.pnl_Pad.Name = "pnl_Pad"
        Me.pnl_Pad.Padding = New System.Windows.Forms.Padding(2, 0, 3, 5)
        Me.pnl_Pad.Size = New System.Drawing.Size(19, 22)
        Me.pnl_Pad.TabIndex = 5
        '
        'pic_Pad
        '
        Me.pic_Pad.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pic_Pad.BackgroundImage = CType(resources.GetObject("pic_Pad.BackgroundImage"), System.Drawing.Image)
        Me.pic_Pad.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pic_Pad.Location = New System.Drawing.Point(2, 3)
        Me.pic_Pad.MaxSize = New System.Drawing.Size(14, 14)
        Me.pic_Pad.Name = "pic_Pad"
        Me.pic_Pad.Size = New System.Drawing.Size(14, 14)
        Me.pic_Pad.TabIndex = 0
        '
        'pnlRowContainer
        '
        Me.pnlRowContainer.BackColor = System.Drawing.Color.Transparent
        Me.pnlRowContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRowContainer.Location = New System.Drawing.Point(38, 16)
        Me.pnlRowContainer.Name = "pnlRowContainer"
        Me.pnlRowContainer.Size = New System.Drawing.Size(506, 22)
        Me.pnlRowContainer.TabIndex = 0
        '
        'pnl_GroupThickTopBorder
        '
        Me.pnl_GroupThickTopBorder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_GroupThickTopBorder.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_GroupThickTopBorder.Location = New System.Drawing.Point(38, 16)
        Me.pnl_GroupThickTopBorder.Name = "pnl_GroupThickTopBorder"
        Me.pnl_GroupThickTopBorder.Size = New System.Drawing.Size(506, 2)
        Me.pnl_GroupThickTopBorder.TabIndex = 7
        Me.pnl_GroupThickTopBorder.Visible = False
        '
        'uGroupBase
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.pnlRowContainer)
        Me.Controls.Add(Me.pnl_Pad)
        Me.Controls.Add(Me.pnl_Banner)
        Me.Controls.Add(Me.pnl_Indent)
        Me.Controls.Add(Me.pnl_GroupThickTopBorder)
        Me.Name = "uGroupBase"
        Me.Size = New System.Drawing.Size(544, 38)
        Me.pnl_Banner.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnl_Pad.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
